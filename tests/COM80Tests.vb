Imports clsSCD80ComBlk2

''' <summary>COM80 as a host program uses it; its shared state is read through the module's GL.</summary>
<TestFixture>
Public Class COM80Tests

    Private C As COM80
    Private Carpeta As String

    <SetUp>
    Public Sub Preparar()
        ' Each test gets a new COM80 and an empty random folder in the temp path, so configuration
        ' files never carry over between tests.
        C = New COM80
        Carpeta = IO.Path.Combine(IO.Path.GetTempPath, IO.Path.GetRandomFileName)
        IO.Directory.CreateDirectory(Carpeta)
        C.RutaApp = Carpeta
    End Sub

    <TearDown>
    Public Sub Terminar()
        ' Stopping does not silence the line at once (the scan test allows 300 ms for it), hence
        ' the pause before the folder is removed.
        C.DetenerComunicacion()
        Threading.Thread.Sleep(250)
        IO.Directory.Delete(Carpeta, True)
    End Sub

    Private Shared Function Bloque(ByVal nBlk As Integer, ByVal Modo As Modelo_Accion_BloquesRd, ByVal ComSet As Integer, Optional ByVal Re_Lect As Integer = 3) As Str_BlkRd
        ' Every block built here belongs to PLC id 1 with 4 write retries; Re_Lect is the number
        ' of read retries, 3 unless given.
        Return New Str_BlkRd With {.nBlk = nBlk, .Modo = Modo, .IdPLC = 1, .ComSet = ComSet, .Re_Lect = Re_Lect, .Re_Escr = 4}
    End Function

    Private Shared Function Wr(ByVal nPLC As Integer, ByVal Desde As Integer, ByVal n As Integer) As Byte()
        ' Values from the write image of the PLC with index nPLC, at addresses Desde to Desde + n
        ' - 1.
        Return Enumerable.Range(Desde, n).Select(Function(i) clsSCD80ComBlk2.GL.MEM(nPLC).Wr(i).Valor).ToArray
    End Function

    <Test>
    Public Sub SaveCFG_LoadCfg_DevuelveBloquesYJuegosDePuertos()
        ' Mode flags combine with Or; the blocks go on the lists of PLC indexes 0 and 7.
        clsSCD80ComBlk2.GL.COM.PLCBlk(0).Add(Bloque(2, Modelo_Accion_BloquesRd.LeerSiempre, 1))
        clsSCD80ComBlk2.GL.COM.PLCBlk(0).Add(Bloque(300, Modelo_Accion_BloquesRd.Leer_1_vez Or Modelo_Accion_BloquesRd.Leido, 2, 7))
        clsSCD80ComBlk2.GL.COM.PLCBlk(7).Add(Bloque(511, Modelo_Accion_BloquesRd.LeerSiempre, 8))
        clsSCD80ComBlk2.GL.Ports(1) = New Str_PuertoSerie With {.Port = 5, .Baudios = 9600, .PortPLC = "B"}
        Assert.That(C.SaveCFG(), Iz.True)
        Assert.That(IO.File.Exists(IO.Path.Combine(Carpeta, "COM.cfg")))

        ' Changes made after saving, which LoadCfg must undo.
        clsSCD80ComBlk2.GL.COM.PLCBlk(3).Add(Bloque(9, Modelo_Accion_BloquesRd.LeerSiempre, 1))
        clsSCD80ComBlk2.GL.Ports(1).Port = 1
        Assert.That(C.LoadCfg(Carpeta), Iz.True)
        Dim B = clsSCD80ComBlk2.GL.COM.PLCBlk
        ' The reload is expected to give 2 as the mode of block 300, with its 7 read retries kept.
        Assert.That(B(0).Select(Function(x) {x.nBlk, x.Modo, x.IdPLC, x.ComSet, x.Re_Lect, x.Re_Escr}),
                    Iz.EqualTo({New Integer() {2, 1, 1, 1, 3, 4}, New Integer() {300, 2, 1, 2, 7, 4}}))
        Assert.That(B(7).Single.nBlk, Iz.EqualTo(511))
        ' The block added after saving is gone, so loading replaces the lists instead of adding to
        ' them.
        Assert.That(B(3), Iz.Empty)
        Dim P = clsSCD80ComBlk2.GL.Ports(1)
        Assert.That({P.Port.ToString, P.Baudios.ToString, P.PortPLC}, Iz.EqualTo({"5", "9600", "B"}))
    End Sub

    <Test>
    Public Sub Configurar_CambiosDePLCYDePuertosSeConservanYSalvar()
        clsSCD80ComBlk2.GL.COM.PLCBlk(1).Add(Bloque(4, Modelo_Accion_BloquesRd.Leer_1_vez, 2))
        clsSCD80ComBlk2.GL.Ports(0) = New Str_PuertoSerie With {.Port = 5, .Baudios = 9600, .PortPLC = "A"}
        clsSCD80ComBlk2.GL.Ports(1) = New Str_PuertoSerie With {.Port = 6, .Baudios = 2400, .PortPLC = "B"}
        ' The first controller is scanned meanwhile, on a port that is not there.
        For Each n As Integer In {1, 2, 3}
            clsSCD80ComBlk2.GL.COM.PLCBlk(0).Add(Bloque(n, Modelo_Accion_BloquesRd.LeerSiempre, 1))
        Next
        Dim Preguntas As New List(Of String)
        ' The event comes from the scan, off the test thread, hence the lock; each entry reads
        ' "PLC index/block".
        AddHandler C.Interrogando, Sub(n, Id, Blk)
                                       SyncLock Preguntas
                                           Preguntas.Add(n & "/" & Blk)
                                       End SyncLock
                                   End Sub
        ' The scan is started before Configurar, so the test can see it go on while the window is
        ' open.
        C.IniciarComunicacion()
        Dim Filas As Integer, Modo4 As String = "", Abierto As String = "", Puertos As String = "", Vuelta As String = ""
        ' Its ticks drive formCfg from inside Configurar, which returns only after cmdExit is
        ' clicked at the end of the handler.
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               Dim Fm As formCfg = Application.OpenForms.OfType(Of formCfg).FirstOrDefault
                               If Fm Is Nothing OrElse Not Fm.Visible Then Exit Sub
                               T.Stop()
                               ' The grid has one row per block, 0 to 511, and the row index is
                               ' the block number.
                               Filas = Fm.dgvBLKs.Rows.Count
                               For Each n As Integer In {1, 2, 3}
                                   ' Blocks 1 to 3 of the first PLC are dropped and block 10 is
                                   ' added.
                                   Fm.dgvBLKs.Rows(n).Cells(1).Value = "NoLeer"
                               Next
                               Fm.dgvBLKs.Rows(10).Cells(1).Value = "LeerSiempre"
                               ' The list is rebuilt while the scan waits on its third entry.
                               Esperar(Function() clsSCD80ComBlk2.GL.Sts.COM.nPLC = 0 And clsSCD80ComBlk2.GL.Sts.COM.Item = 2)
                               ' Column 2 is the PLC id, so block 10 is expected back with id 3.
                               Fm.dgvBLKs.Rows(10).Cells(2).Value = "3"
                               ' Moving to the second PLC must keep the edits made on the first;
                               ' row 4 then shows that PLC's block 4 as Leer_1_vez.
                               Fm.cbNPLC.SelectedIndex = 1
                               Modo4 = CStr(Fm.dgvBLKs.Rows(4).Cells(1).Value)
                               ' On opening, the port boxes show set 0: port 5, 9600 and A.
                               Abierto = Fm.cbCOM.Text & Fm.cbBaudios.Text & Fm.cbPortPLC.Text
                               Fm.cbCOM.SelectedIndex = 2
                               ' Switching to set 1 shows its own values, 6, 2400 and B, and
                               ' switching back shows set 0 with the port just chosen: index 2 is
                               ' port 3.
                               Fm.cbComSet.SelectedIndex = 1
                               Puertos = Fm.cbCOM.Text & Fm.cbBaudios.Text & Fm.cbPortPLC.Text
                               Fm.cbComSet.SelectedIndex = 0
                               Vuelta = Fm.cbCOM.Text & Fm.cbBaudios.Text & Fm.cbPortPLC.Text
                               Fm.cmdSave.PerformClick()
                               Fm.cmdExit.PerformClick()
                           End Sub
        T.Start()
        C.Configurar()
        Assert.That(Filas, Iz.EqualTo(512))
        Assert.That(Modo4, Iz.EqualTo("Leer_1_vez"))
        Assert.That({Abierto, Puertos, Vuelta}, Iz.EqualTo({"59600A", "62400B", "39600A"}))
        Dim B = clsSCD80ComBlk2.GL.COM.PLCBlk(0).Single
        ' Only block 10 remains, with mode 1 and id 3; blocks 1 to 3 are gone.
        Assert.That({B.nBlk, B.Modo, B.IdPLC}, Iz.EqualTo({10, 1, 3}))
        ' After saving, the scan picks up the new list and reaches block 10.
        Assert.That(Esperar(Function() Preguntas.Contains("0/10")), "el barrido sigue")
        Assert.That(clsSCD80ComBlk2.GL.Ports(0).Port, Iz.EqualTo(3))
        ' Blk.cfg holds block 10, mode 1 and id 3 side by side, tab-separated.
        Assert.That(IO.File.ReadAllText(IO.Path.Combine(Carpeta, "Blk.cfg")), Does.Contain("10" & vbTab & "1" & vbTab & "3"))
        ' The first COM.cfg line is set 0 followed by its port, baud rate and PLC port,
        ' tab-separated.
        Assert.That(IO.File.ReadAllLines(IO.Path.Combine(Carpeta, "COM.cfg"))(0), Iz.EqualTo("0" & vbTab & "3" & vbTab & "9600" & vbTab & "A"))
    End Sub

    <Test>
    Public Sub EscribirPLC_FormatoDeBytesLimitesYRechazos()
        ' Writes are refused while communication is stopped.
        Assert.That(C.EscribirPLC(0, CByte(1), 0), Iz.False, "detenida")
        C.IniciarComunicacion()
        ' Addresses run from 0 to 8191 for each PLC; 8191 is the last byte and falls in block 8191
        ' \ 16 = 511.
        Assert.That(C.EscribirPLC(0, CByte(9), 8191), Iz.True)
        Assert.That(C.EscribirPLC(0, CByte(9), 8192), Iz.False)
        Assert.That(C.EscribirPLC(0, CByte(9), -1), Iz.False)
        Assert.That(C.EscribirPLC(0, CShort(-2), 0), Iz.True)
        ' A multi-byte value is refused once it would reach 8191: two bytes at 8190, four at 8188
        ' and eight at 8184 are all rejected, though a single byte at 8191 was taken.
        Assert.That(C.EscribirPLC(0, CShort(1), 8190), Iz.False)
        Assert.That(C.EscribirPLC(0, CUShort(65534), 2), Iz.True)
        Assert.That(C.EscribirPLC(0, &H1020304, 4), Iz.True)
        Assert.That(C.EscribirPLC(0, 1, 8188), Iz.False)
        Assert.That(C.EscribirPLC(0, &H102030405060708L, 16), Iz.True)
        Assert.That(C.EscribirPLC(0, 1L, 8184), Iz.False)
        ' Little-endian: -2 as a short and 65534 as a UShort both give FE FF, and &H1020304 at 4
        ' gives 04 03 02 01.
        Assert.That(Wr(0, 0, 8), Iz.EqualTo({254, 255, 254, 255, 4, 3, 2, 1}))
        Assert.That(Wr(0, 16, 8), Iz.EqualTo({8, 7, 6, 5, 4, 3, 2, 1}))
        ' Blocks with pending writes, in the order first written: 511 from address 8191, 0 from
        ' addresses 0 to 7, and 1 from 16 to 23; refused writes add none.
        Assert.That(clsSCD80ComBlk2.GL.COM.Blk2Wr(0), Iz.EqualTo({511, 0, 1}))

        Assert.That(C.EscribirPLC(1, 300.0F, 0), Iz.True)
        Assert.That(C.EscribirPLC(1, -300.0, 4), Iz.True)
        Assert.That(C.EscribirPLC(1, 70000.0, 8), Iz.True)
        Assert.That(C.EscribirPLC(1, -70000.0F, 12), Iz.True)
        Assert.That(C.EscribirPLC(1, -1.0, 8189), Iz.False)
        ' A floating value takes four bytes: its magnitude, capped at 65535, low byte first, then
        ' 255 if negative or 0 if not, and a fourth byte marked Conservar, as address 3 shows. So
        ' 300 gives 2C 01 00, -300 gives 2C 01 FF and 70000 gives FF FF 00.
        Assert.That(Wr(1, 0, 16), Iz.EqualTo({44, 1, 0, 0, 44, 1, 255, 0, 255, 255, 0, 0, 255, 255, 255, 0}))
        Assert.That(clsSCD80ComBlk2.GL.MEM(1).Wr(3).Msk, Iz.EqualTo(Modelo_Modo_MskWr.Conservar))
        ' EnviarAhora succeeds while communication runs and fails once it is stopped.
        Assert.That(C.EnviarAhora, Iz.True)
        C.DetenerComunicacion()
        Assert.That(C.EnviarAhora, Iz.False)
        ' Limita_a_byte clamps to the range 0 to 255 and also accepts numeric text.
        Assert.That(C.Limita_a_byte(300), Iz.EqualTo(255))
        Assert.That(C.Limita_a_byte(-5), Iz.EqualTo(0))
        Assert.That(C.Limita_a_byte("7"), Iz.EqualTo(7))
    End Sub

    <Test>
    Public Sub Barrido_LecturasEscrituraReintentosYDetencion()
        ' plc80 answers on COM18; the Terminal on COM19 is never written to, so nothing asked
        ' there gets a reply.
        Dim P As New PLC(18)
        Dim T As New Terminal(19)
        Dim Preguntas As New List(Of String), Escrituras As New List(Of String), Errores As New List(Of String)
        AddHandler C.Interrogando, Sub(n, Id, Blk)
                                       SyncLock Preguntas
                                           Preguntas.Add(n & "/" & Blk)
                                       End SyncLock
                                   End Sub
        AddHandler C.Escribiendo, Sub(n, Id, Blk) Escrituras.Add(n & "/" & Blk)
        AddHandler C.ErrorPuerto, Sub(n, Msg) Errores.Add(n & Msg)
        Try
            ' ComSet 1 picks set 0 (COM18) and ComSet 2 picks set 1 (COM19).
            clsSCD80ComBlk2.GL.Ports(0) = New Str_PuertoSerie With {.Port = 18, .Baudios = 4800, .PortPLC = "A"}
            clsSCD80ComBlk2.GL.Ports(1) = New Str_PuertoSerie With {.Port = 19, .Baudios = 4800, .PortPLC = "B"}
            ' The scan starts on block 4, on the silent line; the write of block 2 goes to the PLC.
            clsSCD80ComBlk2.GL.COM.PLCBlk(0).Add(Bloque(4, Modelo_Accion_BloquesRd.LeerSiempre, 2))
            clsSCD80ComBlk2.GL.COM.PLCBlk(0).Add(Bloque(2, Modelo_Accion_BloquesRd.LeerSiempre, 1))
            clsSCD80ComBlk2.GL.COM.PLCBlk(0).Add(Bloque(3, Modelo_Accion_BloquesRd.Leer_1_vez, 1))
            clsSCD80ComBlk2.GL.COM.PLCBlk(1).Add(Bloque(5, Modelo_Accion_BloquesRd.LeerSiempre, 2, 2))
            C.IniciarComunicacion()
            ' Address 40 is in block 40 \ 16 = 2, at byte 8 of that block.
            Assert.That(C.EscribirPLC(0, CByte(77), 40), Iz.True)
            Assert.That(C.EnviarAhora, Iz.True)
            ' The stand-in's replies reach COM80 through the port; block 5 of the second PLC is asked
            ' on a line where nothing answers.
            Assert.That(Esperar(Function() C.LeerByteSts(1, 40) AndAlso clsSCD80ComBlk2.GL.Sts.COM.CntIntentosRx(1, 0) > 2))
            Threading.Thread.Sleep(500)
            Assert.That(Escrituras.First, Iz.EqualTo("0/2"))
            ' The write comes before any read: it is the second line printed, with 77 at frame
            ' byte 3 + 8 = 11.
            Assert.That(P.Salida(1), Iz.EqualTo("<- " & Trama(1, &HA, 2, 0, 0, 0, 0, 0, 0, 0, 0, 77)))
            ' Exactly one write frame goes out, so the reply confirmed it and none of the 4 write
            ' retries were used.
            Assert.That(P.Salida.Where(Function(l) l.StartsWith("<- 01 0A")).Count, Iz.EqualTo(1), "escritura confirmada")
            Assert.That(Preguntas, Does.Contain("0/2").And.Contain("0/3").And.Contain("1/5"))
            ' Leer_1_vez block 3 is read once and LeerSiempre block 2 again and again; in these
            ' frames 0B is the read command and 0A the write command.
            Assert.That(P.Salida.Where(Function(l) l.StartsWith("<- 01 0B 03")).Count, Iz.EqualTo(1))
            Assert.That(P.Salida.Where(Function(l) l.StartsWith("<- 01 0B 02")).Count, Iz.GreaterThan(2))
            Assert.That(Errores, Iz.Empty)
            Assert.That(C.LeerByte(1, 40), Iz.EqualTo(77))
            Assert.That(C.LeerByteSts(1, 40), Iz.True)
            Assert.That(C.Leer16(1, 40), Iz.EqualTo(77))
            Assert.That(C.Leer16Sts(1, 40), Iz.True)
            ' A PLC number that has no blocks reads as 0.
            Assert.That(C.LeerByte(9, 40), Iz.EqualTo(0))

            Assert.That(clsSCD80ComBlk2.GL.Sts.COM.CntIntentosRx(1, 0), Iz.GreaterThan(2))
            ' Address 80 is block 5 of the second PLC (index 1, number 2); it is never answered,
            ' so its status is Malo.
            Assert.That(clsSCD80ComBlk2.GL.MEM(1).Rd(80).Sts, Iz.EqualTo(Modelo_BuenoMalo.Malo))
            Assert.That(C.LeerByteSts(2, 80), Iz.False)
            Assert.That(C.Leer16Sts(2, 80), Iz.False)
            ' The open port sits in a private field, which is read by reflection.
            Dim Puerto As IO.Ports.SerialPort = GetType(COM80).GetField("_COM", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(C)
            ' Whichever line is open at this moment, COM18 (the set with PLC port A) is expected
            ' to use even parity and COM19 (B) none.
            Assert.That(Puerto.Parity, Iz.EqualTo(If(Puerto.PortName = "COM18", IO.Ports.Parity.Even, IO.Ports.Parity.None)))

            C.DetenerComunicacion()
            Threading.Thread.Sleep(300)
            ' After the stop and a 300 ms wait, another 300 ms must add no line, which shows the
            ' scan has ended.
            Dim N As Integer = P.Salida.Count
            Threading.Thread.Sleep(300)
            Assert.That(P.Salida.Count, Iz.EqualTo(N))
        Finally
            ' Both ends are released even when an assertion fails, so COM18 and COM19 are free for
            ' later tests.
            P.Detener()
            T.Cerrar()
        End Try
    End Sub

End Class
