Public Class clsCompacta

    ''' <summary>
    ''' Works in place and keeps the length: later items are trimmed and moved into empty slots, so
    ''' the empty items end up last.
    ''' </summary>
    Function CompactaArray(ByVal Ar() As String) As Array
        ' Pre:  Recibe un arrglo de Strings Ar
        ' Pos:  Devuelve el arreglo sin los elementos vacios en medio

        Dim i As Integer, j As Integer

        For i = 0 To UBound(Ar)
            If Ar(i).Trim = "" Then
                For j = i To UBound(Ar)
                    If Not Ar(j).Trim = "" Then
                        Ar(i) = Ar(j).Trim
                        Ar(j) = ""
                        Exit For
                    End If
                Next
            End If
        Next
        Return Ar
    End Function


End Class
