Partial Public Class FennoVikCLS 'Tiempos y Codigos de Tiempos
    ''' <summary>
    ''' clsTiempos keeps no state, so every method depends only on its arguments.
    ''' </summary>
    Public Tiempos As New clsTiempos
    Public Class clsTiempos
        ''' <summary>
        ''' Fields are read at fixed positions 1–2, 4–5 and 7–8, so times must be "HH:MM:SS". Val
        ''' turns a non-numeric field into 0.
        ''' </summary>
        Public Function Lapso(ByVal HoraInicial As String, ByVal HoraFinal As String) As Long
            On Error Resume Next
            Dim Lap As Long
            Dim HhF As Long
            Dim HhI As Long

            HhF = Val(Mid(HoraFinal, 1, 2)) * 3600 + Val(Mid(HoraFinal, 4, 2)) * 60 + Val(Mid(HoraFinal, 7, 2))
            HhI = Val(Mid(HoraInicial, 1, 2)) * 3600 + Val(Mid(HoraInicial, 4, 2)) * 60 + Val(Mid(HoraInicial, 7, 2))

            Lap = HhF - HhI
            ' An end time past midnight wraps: 23:59:00 to 00:01:00 gives 60 − 86340 + 86400 =
            ' 120.
            If Lap < 0 Then Lap = 86400 + Lap
            Return Lap
        End Function
        ''' <summary>
        ''' Builds the text right to left and pads each field by checking the total length (4 after
        ''' minutes, 7 after hours). For 3725 it gives ":05", then "02:05", then "01:02:05".
        ''' </summary>
        Public Function LapsoToHs(ByVal Segundos As Long) As String
            Dim Residuo As Long
            Dim R As String
            Residuo = Segundos Mod 60
            R = Trim(Str(Residuo))
            If Len(R) = 1 Then R = "0" & R
            R = ":" & R
            Segundos = Segundos - Residuo
            Residuo = Fix((Segundos Mod 3600) / 60)
            R = Trim(Str(Residuo)) & R
            If Len(R) = 4 Then R = "0" & R
            R = ":" & R
            Segundos = Segundos - Residuo * 60
            ' Seconds and minutes were already subtracted, so Segundos is an exact multiple of
            ' 3600 and the division needs no rounding.
            Residuo = Segundos / 3600
            R = Trim(Str(Residuo)) & R
            If Len(R) = 7 Then R = "0" & R
            Return R
        End Function

        ''' <summary>
        ''' Every non-digit becomes ":", so "01h30m05" gives 5405. The text must split into exactly
        ''' three parts: more raise error 13, and fewer leave P(2) out of range.
        ''' </summary>
        Public Function Horas2Seg(ByVal HH_MM_SS As String) As Long
            Dim P As Object
            Dim I As Integer
            Dim Q As String

            Q = Trim(HH_MM_SS)
            For I = 1 To Len(Q)
                If Not IsNumeric(Mid$(Q, I, 1)) Then
                    Mid$(Q, I, 1) = ":"
                End If
            Next I
            P = Split(Q, ":")
            If UBound(P) > 2 Then Error 13
            Return Val(P(0)) * 3600 + Val(P(1)) * 60 + Val(P(2))
        End Function
        ''' <summary>
        ''' Pads each field to two digits, and hours above 99 keep every digit; 3725 gives
        ''' "01:02:05".
        ''' </summary>
        Public Function Seg2Horas(ByVal Segundos As Long) As String
            Dim Horas As String
            Dim Minutos As String
            Dim Seconds As Long
            Seconds = Segundos Mod 3600
            Horas = LTrim(Str(Segundos \ 3600))
            If Len(Horas) = 1 Then
                Horas = "0" & Horas
            End If
            Horas = Horas & ":"
            Minutos = LTrim(Str(Seconds \ 60))
            If Len(Minutos) = 1 Then
                Minutos = "0" & Minutos
            End If
            Horas = Horas & Minutos & ":"
            Seconds = Seconds Mod 60
            Minutos = LTrim(Str(Seconds))
            If Len(Minutos) = 1 Then
                Minutos = "0" & Minutos
            End If
            Return Horas & Minutos
        End Function
        ''' <summary>
        ''' Only minutes are padded, so 125 gives "2:05".
        ''' </summary>
        Public Function Min2Horas(ByVal Minutos As Integer) As String
            Dim M As Integer
            Dim H As String
            M = Minutos Mod 60
            H = (Minutos \ 60).ToString
            Return H & ":" & M.ToString("00")
        End Function
        ''' <summary>
        ''' Inverse of Min2Horas. The separator must be present and both parts must convert with
        ''' CInt.
        ''' </summary>
        Public Function Horas2Min(ByVal HH_MM As String, Optional ByVal Separador As String = ":") As Integer
            Dim T() As String
            T = Split(HH_MM, Separador)
            Return (CInt(T(0)) * 60) + CInt(T(1))
        End Function
        ''' <summary>
        ''' Treats the digits as yyyyMMdd, left-padded with zeros or cut to the last 8, so 12345678
        ''' gives "78/56/1234".
        ''' </summary>
        Public Function FechaToString(ByVal Fecha As Integer) As String
            Dim FS As String
            Dim LS As Integer
            FS = Fecha.ToString
            LS = FS.Length
            If LS < 8 Then
                FS = New String("0"c, 8 - LS) + FS
            ElseIf LS > 8 Then
                FS = FS.Substring(LS - 8)
            End If
            Return FS.Substring(6) & "/" & FS.Substring(4, 2) & "/" & FS.Substring(0, 4)
        End Function
        ''' <summary>
        ''' Produces the yyyyMMdd integer that FechaToString reads.
        ''' </summary>
        Public Function FechaToInt(ByVal Fecha As DateTime) As Integer
            Dim F As String

            F = Fecha.ToString("yyyyMMdd")
            Return Val(F)
        End Function

        Public Function FechaToInt(ByVal Fecha As String, Optional ByVal Separador As String = "/") As Integer
            Dim F() As String
            Dim S As String

            F = Split(Fecha, Separador)
            ' Prefixing "00" and keeping two characters pads day and month, so "7" becomes "07".
            ' The year is copied as given.
            F(0) = "00" & F(0)
            F(0) = F(0).Substring(F(0).Length - 2)
            F(1) = "00" & F(1)
            F(1) = F(1).Substring(F(1).Length - 2)
            S = F(2) & F(1) & F(0)
            Return Val(S)
        End Function
    End Class 'Fechas...
End Class
