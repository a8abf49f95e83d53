Imports FennoVik

<TestFixture>
Public Class FennoVikTests

    ''' <summary>
    ''' NUnit makes one fixture instance for all its tests, so they share this FennoVikCLS.
    ''' </summary>
    Private FV As New FennoVikCLS

    <Test>
    Public Sub Ini_EscribeYLeeConDefectos()
        Dim Archivo As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName & ".ini")
        FV.Ini.IniFile = Archivo
        ' A missing file gives the default.
        Assert.That(FV.Ini.GetIni("S", "K", "def"), Iz.EqualTo("def"), "sin archivo")
        FV.Ini.PutIni("S", "K", "uno")
        FV.Ini.PutIni("S", "K2", "dos")
        FV.Ini.PutIni("Otra", "K", "tres")
        ' Rewriting K replaces its value in place: the file lists K before K2 and keeps the order
        ' in which sections were first written.
        FV.Ini.PutIni("S", "K", "cuatro")
        Assert.That(FV.Ini.GetIni("S", "K", "def"), Iz.EqualTo("cuatro"))
        Assert.That(FV.Ini.GetIni("S", "K2", "def"), Iz.EqualTo("dos"))
        Assert.That(FV.Ini.GetIni("Otra", "K", "def"), Iz.EqualTo("tres"))
        Assert.That(FV.Ini.GetIni("S", "Falta", "def"), Iz.EqualTo("def"))
        Assert.That(FV.Ini.GetIni("Falta", "K", "def"), Iz.EqualTo("def"))
        ' Lines carry no spaces around '=' and there are no blank lines between sections.
        Assert.That(IO.File.ReadAllLines(Archivo), Iz.EqualTo({"[S]", "K=cuatro", "K2=dos", "[Otra]", "K=tres"}))
        IO.File.Delete(Archivo)
    End Sub

    <Test>
    Public Sub Rutas_NombresYPartes()
        Assert.That(FV.Rutas.IsValidForFilename("datos.prg"), Iz.True)
        ' An asterisk or a double quote makes the name invalid.
        Assert.That(FV.Rutas.IsValidForFilename("da*tos"), Iz.False)
        Assert.That(FV.Rutas.IsValidForFilename("da""tos"), Iz.False)
        ' CutExt removes both the folder and the extension; GetPath returns the folder without the
        ' final '/'.
        Assert.That(FV.Rutas.CutExt("/a/b/datos.prg"), Iz.EqualTo("datos"))
        Assert.That(FV.Rutas.CutPath("/a/b/datos.prg"), Iz.EqualTo("datos.prg"))
        Assert.That(FV.Rutas.GetExt("/a/b/datos.prg"), Iz.EqualTo(".prg"))
        Assert.That(FV.Rutas.GetPath("/a/b/datos.prg"), Iz.EqualTo("/a/b"))
    End Sub

    <Test>
    Public Sub Cript_IdaYVueltaEnAmbasFormas()
        Dim T As String = "Señal 42, válvula (B)"
        Dim C As String = FV.Cript.EnCrypt(T, "clave")
        Assert.That(C, Iz.Not.EqualTo(T))
        Assert.That(FV.Cript.UnCrypt(C, "clave"), Iz.EqualTo(T))
        ' With an empty key the text comes back unchanged.
        Assert.That(FV.Cript.EnCrypt(T, ""), Iz.EqualTo(T))
        Dim C1 As String = FV.Cript.EnCrypt(T, CByte(1))
        Dim C2 As String = FV.Cript.EnCrypt(T, CByte(2))
        Assert.That(C1, Iz.Not.EqualTo(C2))
        Assert.That(FV.Cript.UnCrypt(C1, CByte(1)), Iz.EqualTo(T))
        Assert.That(FV.Cript.UnCrypt(C2, CByte(2)), Iz.EqualTo(T))
        ' AddSpaces pads on the right up to the given length.
        Assert.That(FV.Cript.AddSpaces("ab", 5), Iz.EqualTo("ab   "))
    End Sub

    <Test>
    Public Sub Tiempos_Conversiones()
        With FV.Tiempos
            ' The span crosses midnight: 3600 s up to 24:00:00 plus 3605 s after it make 7205.
            Assert.That(.Lapso("23:00:00", "01:00:05"), Iz.EqualTo(7205))
            Assert.That(.LapsoToHs(3725), Iz.EqualTo("01:02:05"))
            ' Both '.' and ',' are taken as separators: 1 × 3600 + 2 × 60 + 3 = 3723.
            Assert.That(.Horas2Seg("01.02,03"), Iz.EqualTo(3723))
            ' More than three parts throws.
            Assert.Throws(Of InvalidCastException)(Sub() .Horas2Seg("1:2:3:4"))
            Assert.That(.Seg2Horas(3723), Iz.EqualTo("01:02:03"))
            ' Hours are not zero-padded here: 125 min is 2 h 5 min.
            Assert.That(.Min2Horas(125), Iz.EqualTo("2:05"))
            Assert.That(.Horas2Min("02:05"), Iz.EqualTo(125))
            ' The second argument replaces ':' as the separator.
            Assert.That(.Horas2Min("2h05", "h"), Iz.EqualTo(125))
            ' Dates held as integers are yyyymmdd and are shown as dd/mm/yyyy.
            Assert.That(.FechaToString(20261215), Iz.EqualTo("15/12/2026"))
            Assert.That(.FechaToInt(New Date(2026, 12, 15)), Iz.EqualTo(20261215))
            ' Text is read day first, so "5/1/2026" is 5 January.
            Assert.That(.FechaToInt("5/1/2026"), Iz.EqualTo(20260105))
        End With
    End Sub

    <Test>
    Public Sub Rgn_UsaElSeparadorDecimalActual()
        Assert.That(FV.Rgn.SepDec, Iz.EqualTo(Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
        ' Either ',' or '.' works whatever the culture, since both become its separator.
        Assert.That(FV.Rgn.Dbl("1,5"), Iz.EqualTo(1.5))
        Assert.That(FV.Rgn.Sng("2.25"), Iz.EqualTo(2.25F))
        Assert.That(FV.Rgn.Bool("0,0"), Iz.False)
        Assert.That(FV.Rgn.Bool("0,5"), Iz.True)
    End Sub

    <Test>
    Public Sub Base32_IdaYVuelta()
        Dim B As New Base32
        ' The result is padded to 13 digits, and 13 × 5 bits cover a 64-bit Long.
        Assert.That(B.LngToB32(123456789), Iz.EqualTo("00000003LNJ8L"))
        Assert.That(B.B32ToLng("00000003LNJ8L"), Iz.EqualTo(123456789))
        ' Lower case and missing leading zeros are accepted.
        Assert.That(B.B32ToLng("3lnj8l"), Iz.EqualTo(123456789))
    End Sub

    ''' <summary>
    ''' The licence check stays in force: only missing, short and corrupt files, and keys that it
    ''' refuses.
    ''' </summary>
    <Test>
    Public Sub Licencia_CaducadaSinArchivoValidoYActivarRechaza()
        Dim Archivo As String = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
        Dim L As New ClassLic
        L.RutaLic = Archivo
        ' With no file, the licence counts as expired and as a file error.
        Assert.That({L.LicCaducada, L.ErrArchivoLic}, Iz.EqualTo({True, True}), "sin archivo")

        ' 100 zero bytes count as expired but not as a file error.
        IO.File.WriteAllBytes(Archivo, New Byte(99) {})
        L = New ClassLic
        L.RutaLic = Archivo
        Assert.That({L.LicCaducada, L.ErrArchivoLic}, Iz.EqualTo({True, False}), "corto")

        ' 618 bytes with the first set to 1 still count as expired and not activated.
        Dim Bf(617) As Byte
        Bf(0) = 1
        IO.File.WriteAllBytes(Archivo, Bf)
        L = New ClassLic
        L.RutaLic = Archivo
        Assert.That({L.LicCaducada, L.ErrArchivoLic}, Iz.EqualTo({True, False}), "dañado")
        Assert.That(L.EstadoAct, Iz.EqualTo(ClassLic.E_EstadoActivacion.NoAct))
        IO.File.Delete(Archivo)

        ' Dashes are not counted: "ABCD-EFGH" has 8 characters and the last two keys have 17 and
        ' 16; the 16-character key passes the length checks and then fails the comparison.
        For Each Caso In {({"", "No hay clave"}), ({"ABCD-EFGH", "Menos de 16 caracteres"}),
                          ({"ABCD-EFGH-1234-56789", "Mas de 16 caracteres"}), ({"ABCD-EFGH-1234-5678", "La clave no coincide"})}
            Assert.That(L.Activar(Caso(0)), Iz.False)
            Assert.That(L.Ultmensaje, Iz.EqualTo(Caso(1)))
        Next
        Assert.That(L.CrearClave(&H400 Or 30), Iz.Null)
    End Sub

End Class
