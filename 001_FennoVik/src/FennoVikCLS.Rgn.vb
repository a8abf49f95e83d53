Imports System.Globalization

Partial Public Class FennoVikCLS
    Public Rgn As New clsTransRegional
    Public Class clsTransRegional
        ''' <summary>
        ''' Decimal separator of the culture that is current when the instance is made; later
        ''' culture changes are not seen.
        ''' </summary>
        Dim LcSepDec As String

        Public Sub New()
            LcSepDec = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Sub
        Public ReadOnly Property SepDec() As String
            Get
                Return LcSepDec
            End Get
        End Property
        ''' <summary>
        ''' Every ',' and '.' becomes the current separator, so input must carry at most one of
        ''' them.
        ''' </summary>
        Public Function TransRegionalización(ByVal SN As String) As String
            SN = SN.Replace(",", LcSepDec)
            SN = SN.Replace(".", LcSepDec)
            Return SN
        End Function
        Function Bool(ByVal SN As String) As Boolean
            If SN = "" Then Return False
            SN = SN.Replace(",", LcSepDec)
            SN = SN.Replace(".", LcSepDec)
            ' Val always reads '.' as the decimal point, so the separator is put back to '.':
            ' "0,5" gives 0.5 and True, while "0,0" and non-numeric text give False.
            If Val(SN.Replace(LcSepDec, ".")) = 0 Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Int, Sng and Dbl return the string, which Visual Basic's implicit conversion turns into
        ''' the return type using the current culture, so "1,5" and "1.5" read alike.
        ''' </summary>
        Function Int(ByVal SN As String) As Integer
            SN = SN.Replace(",", LcSepDec)
            SN = SN.Replace(".", LcSepDec)
            Return SN
        End Function
        Function Sng(ByVal SN As String) As Single
            SN = SN.Replace(",", LcSepDec)
            SN = SN.Replace(".", LcSepDec)
            Return SN
        End Function
        Function Dbl(ByVal SN As String) As Double
            SN = SN.Replace(",", LcSepDec)
            SN = SN.Replace(".", LcSepDec)
            Return SN
        End Function
    End Class
End Class 'Codigos 
