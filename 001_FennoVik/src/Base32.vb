''' <summary>
''' Converts between Long values and text in the 32-symbol alphabet 0–9 then A–V, five bits per
''' symbol, most significant first. LngToB32 strips 5-bit groups from the low end and prepends their
''' symbols, while B32ToLng weights each symbol by a power of 32. Both go through the private
''' lookups between a value and its position in Regla.
''' </summary>
Public Class Base32
    Private Const Regla As String = "0123456789ABCDEFGHIJKLMNOPQRSTUV"
    ''' <summary>
    ''' Any symbol outside Regla reads as 0, the same as "0". Callers upper-case the symbol first.
    ''' </summary>
    Private Function Base32Deco(ByVal N As String) As Integer
        Dim X As Integer
        X = Regla.IndexOf(N)
        If X < 0 Then X = 0
        Return X
    End Function

    ''' <summary>
    ''' Values -31 to -1 wrap from the end, so -1 gives "V". Anything outside -31 to 31 gives an
    ''' empty string.
    ''' </summary>
    Private Function Base32Code(ByVal N As Integer) As String
        Dim Long_C As Boolean

        Long_C = N > Regla.Length - 1
        If Long_C Then
            Return ""
        ElseIf N >= 0 Then
            Return Regla.Substring(N, 1)
        Else
            Long_C = N < -(Regla.Length - 1)
            If Long_C Then
                Return ""
            End If
            N = Regla.Length + N
            Return Regla.Substring(N, 1)
        End If
    End Function
    ''' <summary>
    ''' Adding 32 first maps -32 to -1 onto "0" through "V", so any value from 0 up gives an empty
    ''' string.
    ''' </summary>
    Private Function Base32CodeN(ByVal N As Integer) As String
        Dim Long_C As Boolean

        N = 32 + N
        Long_C = N > Regla.Length - 1
        If Long_C Then
            Return ""
        ElseIf N >= 0 Then
            Return Regla.Substring(N, 1)
        Else
            Long_C = N < -(Regla.Length - 1)
            If Long_C Then
                Return ""
            End If
            N = Regla.Length + N
            Return Regla.Substring(N, 1)
        End If
    End Function
    ''' <summary>
    ''' The symbol at Ubic gets weight 32^X as X counts down, so "1V" gives 1×32 + 31 = 63.
    ''' </summary>
    Public Function B32ToLng(ByVal N As String) As Long
        Dim X As Integer
        Dim Lng As Long
        Dim LngT As Long
        Dim Ubic As Integer

        Lng = 0

        For X = N.Length - 1 To 0 Step -1
            LngT = 5 * X
            Ubic = N.Length - X - 1
            Lng = Lng + Base32Deco(N.Substring(Ubic, 1).ToUpper) * 2 ^ (LngT)
        Next
        Return Lng
    End Function

    '''<summary>
    '''Convierte un numero long a una cadena de caracteres codificados compatibles con los 
    '''nombres de archivos 
    '''ej: LngToB32(123456789) ==> "00000003LNJ8L"
    '''</summary>
    Public Function LngToB32(ByVal N As Long, Optional ByVal Len As Integer = -1) As String
        Dim Res As String
        Dim LngP As Long

        Res = ""
        ' Thirteen identical mask-and-shift steps always yield 13 symbols, each taken from the low
        ' five bits of what remains.
        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        LngP = N And 31
        Res = Base32Code(LngP) & Res
        N = N >> 5

        Return Res
    End Function
End Class 'Codigos 
