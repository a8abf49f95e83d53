''' <summary>
''' FennoVik's jobs on the input of the command line:
''' EjemploFV ARCHIVO.ini TEXTO CLAVE HH:MM:SS NUMERO LICENCIA
''' </summary>
Module EjemploFV

    Sub Main(ByVal Args() As String)
        ' Six arguments are needed: Args(4) must be numeric for Rgn and Base32, and Args(5) is the
        ' licence path.
        If Args.Length < 6 Then
            Console.WriteLine("Uso: EjemploFV ARCHIVO.ini TEXTO CLAVE HH:MM:SS NUMERO LICENCIA")
            Exit Sub
        End If
        Dim FV As New FennoVik.FennoVikCLS
        Dim Texto As String = Args(1), Clave As String = Args(2), Hora As String = Args(3)

        ' The INI path is made absolute against the current folder before the first write.
        FV.Ini.IniFile = IO.Path.GetFullPath(Args(0))
        FV.Ini.PutIni("Ejemplo", "Texto", Texto)
        ' Reading back a key just written and one never written shows the stored value next to the
        ' default.
        Console.WriteLine("INI: Texto={0}, Falta={1}", FV.Ini.GetIni("Ejemplo", "Texto", "?"), FV.Ini.GetIni("Ejemplo", "Falta", "(defecto)"))

        Dim C1 As String = FV.Cript.EnCrypt(Texto, Clave)
        ' The CByte argument picks the byte overload of EnCrypt, printed below as a shift of 5.
        Dim C2 As String = FV.Cript.EnCrypt(Texto, CByte(5))
        Console.WriteLine("Cript con clave: {0} -> {1}", C1, FV.Cript.UnCrypt(C1, Clave))
        Console.WriteLine("Cript con desplazamiento 5: {0} -> {1}", C2, FV.Cript.UnCrypt(C2, CByte(5)))

        With FV.Tiempos
            Dim Seg As Long = .Horas2Seg(Hora)
            Console.WriteLine("Tiempos: {0} = {1} s = {2}; lapso hasta 00:00:00 {3}", Hora, Seg, .Seg2Horas(Seg), .LapsoToHs(.Lapso(Hora, "00:00:00")))
            ' Seg \ 60 drops leftover seconds: 01:02:03 gives 3723 s and so 62 minutes.
            Console.WriteLine("Tiempos: {0} min = {1}; 02:05 = {2} min; hoy {3} = {4}", Seg \ 60, .Min2Horas(CInt(Seg \ 60)), .Horas2Min("02:05"), .FechaToInt(Today), .FechaToString(.FechaToInt(Today)))
        End With

        Console.WriteLine("Rgn: separador '{0}', {1} -> {2}", FV.Rgn.SepDec, Args(4), FV.Rgn.Dbl(Args(4)))
        Console.WriteLine("Rutas: {0}, {1}, {2}; nombre válido '{3}': {4}", FV.Rutas.CutPath(Args(0)), FV.Rutas.CutExt(Args(0)), FV.Rutas.GetExt(Args(0)), Texto, FV.Rutas.IsValidForFilename(Texto))

        Dim B32 As New FennoVik.Base32
        ' Val takes the leading number and ignores what follows, so "12abc" becomes 12.
        Dim N As Long = CLng(Val(Args(4)))
        Console.WriteLine("Base32: {0} -> {1} -> {2}", N, B32.LngToB32(N), B32.B32ToLng(B32.LngToB32(N)))

        Dim Lic As New FennoVik.ClassLic
        Lic.RutaLic = Args(5)
        Console.WriteLine("Licencia {0}: LicCaducada {1}, ErrArchivoLic {2}, Ultmensaje '{3}'", Args(5), Lic.LicCaducada, Lic.ErrArchivoLic, Lic.Ultmensaje)
    End Sub

End Module
