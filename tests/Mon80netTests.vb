Imports Mon80.net

''' <summary>Monitores 80 through its own windows, as a user drives them.</summary>
<TestFixture>
Public Class Mon80netTests

    Private F As Form1

    <SetUp>
    Public Sub Preparar()
        ' Each test gets a fresh main window, shown so that its controls and timers behave as they
        ' do on screen.
        F = New Form1
        F.Show()
        ' Polling runs only in the tests that start it, against a PLC.
        F.tmrMotor.Stop()
        ' A port of the test's own, so "Nuevo monitor" has one to select here too.
        F.lstPorts.Items.Add("COM20")
        ' The port is selected in the list so that a new monitor starts on it.
        F.lstPorts.SelectedItem = "COM20"
    End Sub

    <TearDown>
    Public Sub Terminar()
        ' Every monitor is paused and the driver is left to go idle before any window is closed.
        For Each M As FormBlkMon In Monitores()
            M.chkPausa.Checked = True
        Next
        Esperar(Function() Not Driver(F).Ocupado)
        For Each M As FormBlkMon In Monitores()
            M.Close()
        Next
        F.Close()
    End Sub

    Private Function Monitores() As FormBlkMon()
        ' Open block monitors, in the order they were opened.
        Return Application.OpenForms.OfType(Of FormBlkMon).ToArray
    End Function

    Private Function NuevoMonitor() As FormBlkMon
        ' DoEvents lets the click's new window open before it is looked up.
        F.cmdNewMon.PerformClick()
        Application.DoEvents()
        Return Monitores.Last
    End Function

    Private Shared Function Campo(ByVal O As Object, ByVal Nombre As String) As Object
        ' Reads a private instance field by name; a wrong name throws.
        Return O.GetType.GetField(Nombre, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(O)
    End Function

    Private Shared Function Driver(ByVal F As Form1) As SCD80_Rd_Wr_Blk_sng.PLC_Drv
        Return Campo(F, "_DRV")
    End Function

    Private Shared Function Celda(ByVal M As FormBlkMon, ByVal Fila As Integer, ByVal Col As Integer) As String
        ' CStr of an empty cell gives "", which the Iz.Empty checks rely on.
        Return CStr(M.grdBlk.Rows(Fila).Cells(Col).Value)
    End Function

    ''' <summary>Answers the next InputBox with Texto, as a user would type it.</summary>
    Private Shared Sub ResponderInputBox(ByVal Texto As String)
        ' The timer is started before the click because the InputBox blocks until answered; its
        ' ticks run inside the box's message loop, find the last modal form, type Texto into it
        ' and close it by setting DialogResult to OK.
        Dim T As New Timer With {.Interval = 50}
        AddHandler T.Tick, Sub()
                               Dim D As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal)
                               If D Is Nothing Then Exit Sub
                               T.Stop()
                               D.Controls.OfType(Of TextBox).First.Text = Texto
                               D.DialogResult = DialogResult.OK
                           End Sub
        T.Start()
    End Sub

    <Test>
    Public Sub Arranque_ListaPuertosVersionYPeriodo()
        Assert.That(F.Text, Iz.EqualTo("Monitores 80"))
        ' Every serial port the system reports must be in the list.
        For Each P As String In IO.Ports.SerialPort.GetPortNames
            Assert.That(F.lstPorts.Items.Contains(P))
        Next
        Assert.That(F.lbVer.Text, Iz.EqualTo("Ver. " & Application.ProductVersion))
        F.tbMotor.Value = 120
        ' Setting Value raises no Scroll event, so the handler is called by reflection, as a
        ' user's drag would call it.
        F.GetType.GetMethod("tbMotor_Scroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {F.tbMotor, EventArgs.Empty})
        Assert.That(F.tmrMotor.Interval, Iz.EqualTo(120))
        Assert.That(F.lbPerInt.Text, Iz.EqualTo("120"))
    End Sub

    <Test>
    Public Sub NuevoMonitor_CopiaPuertosEQUsYFavoritosYSeQuitaAlCerrar()
        ' EQU names are indexed by address.
        Dim E As ClassEQU = Campo(F, "EQUs")
        E(37) = "MOTOR"
        F.Favoritos = New List(Of String) From {"32", "64"}
        F.chkCopyFav.Checked = True
        ' chkCopyEQUs starts checked, so the new monitor gets the name for 37; chkCopyFav was just
        ' checked, so it also gets the favourites.
        Dim M As FormBlkMon = NuevoMonitor()
        Assert.That(F.lbNMon.Text, Iz.EqualTo("1"))
        ' A new monitor starts at address 0, which is block 0.
        Assert.That(M.Text, Iz.EqualTo("Bloque 0"))
        Assert.That(M.cbCom.Items.Cast(Of Object), Iz.EqualTo(F.lstPorts.Items.Cast(Of Object)))
        Assert.That(M.cbCom.Text, Iz.EqualTo("COM20"))
        Assert.That(M.ListaEQUs(37), Iz.EqualTo("MOTOR"))
        Assert.That(M.ListaFavoritos, Iz.EqualTo({"32", "64"}))

        F.chkCopyEQUs.Checked = False
        F.chkCopyFav.Checked = False
        Dim M2 As FormBlkMon = NuevoMonitor()
        Assert.That(F.lbNMon.Text, Iz.EqualTo("2"))
        ' With copying turned off, the monitor gets no EQU names and no favourites.
        Assert.That(M2.ListaEQUs(37), Iz.Null)
        Assert.That(M2.ListaFavoritos, Iz.Null)

        M.Close()
        ' lbNMon counts the monitors still open.
        Assert.That(F.lbNMon.Text, Iz.EqualTo("1"))
        M2.Close()
        Assert.That(F.lbNMon.Text, Iz.EqualTo("0"))
    End Sub

    <Test>
    Public Sub ExtraeEquPrg_LeeEQUsIgnorandoComentariosYOtrasLineas()
        Dim Prg As String = IO.Path.GetTempFileName
        ' Only MOTOR, BOMBA and NIVEL are taken from these lines. A hex value with H, a number
        ' above 8191, a commented line, an instruction, a blank line and an EQU without a number
        ' are skipped. Tabs, lower-case "equ" and a trailing comment are accepted.
        IO.File.WriteAllLines(Prg, {"MOTOR EQU 37", "HEXA EQU 1FH", "LEJOS EQU 9000", vbTab & "BOMBA" & vbTab & "equ   100 ; llenado", "; NIVEL EQU 5",
                                    "NIVEL   EQU    5", "LD MOTOR", "", "SOLO EQU"})
        Dim E As New ClassEQU
        ' Names set before the load are cleared by it.
        E(9) = "VIEJO"
        E.ExtraeEquPrg(Prg)
        IO.File.Delete(Prg)
        Assert.That(E(37), Iz.EqualTo("MOTOR"))
        Assert.That(E(100), Iz.EqualTo("BOMBA"))
        Assert.That(E(5), Iz.EqualTo("NIVEL"))
        Assert.That(E(9), Iz.Empty)
        Assert.That(E.EQUs.Count(Function(x) x <> ""), Iz.EqualTo(3))
    End Sub

    <Test>
    Public Sub AlFrente_MonitoresRestauradosYPin()
        Dim M As FormBlkMon = NuevoMonitor()
        Dim M2 As FormBlkMon = NuevoMonitor()
        M.WindowState = FormWindowState.Minimized
        M2.mnLLamarATodasOnTop.PerformClick()
        Assert.That(M.WindowState, Iz.EqualTo(FormWindowState.Normal))
        M2.chkOnTop.Checked = True
        Assert.That(M2.TopMost, Iz.True)
        M2.chkOnTop.Checked = False
        Assert.That(M2.TopMost, Iz.False)
    End Sub

    <Test>
    Public Sub Direccion_RedondeaAlBloqueIgnoraVacioNoNumericoYFueraDeRangoYSubeBaja()
        Dim M As FormBlkMon = NuevoMonitor()
        ' One name per address from 0 to 8191: "E" followed by the number.
        M.ListaEQUs = Enumerable.Range(0, 8192).Select(Function(n) "E" & n).ToArray
        ResponderInputBox("37")
        M.cmdNewDir.PerformClick()
        ' 37 is rounded down to the start of its block, 37 \ 16 × 16 = 32, which is block 2, and
        ' lands on row 37 - 32 = 5.
        Assert.That(M.nmDir.Value, Iz.EqualTo(32))
        Assert.That(M.Text, Iz.EqualTo("Bloque 2"))
        Assert.That(Celda(M, 5, 4), Iz.EqualTo("E37"))
        ' Empty text, non-numeric text and 9000, which is above the last address, all leave the
        ' address as it was.
        For Each T As String In {"", "abc", "9000"}
            ResponderInputBox(T)
            M.cmdNewDir.PerformClick()
            Assert.That(M.nmDir.Value, Iz.EqualTo(32))
        Next
        M.cmdDirUp.PerformClick()
        ' Up and down move by one block of 16 addresses, so three steps down from 48 reach 0.
        Assert.That(M.nmDir.Value, Iz.EqualTo(48))
        Assert.That(Celda(M, 0, 4), Iz.EqualTo("E48"))
        M.cmdDirDw.PerformClick()
        M.cmdDirDw.PerformClick()
        M.cmdDirDw.PerformClick()
        Assert.That(M.nmDir.Value, Iz.EqualTo(0))
    End Sub

    <Test>
    Public Sub MaxMin_VentanaConLasFilasYReseteo()
        Dim M As FormBlkMon = NuevoMonitor()
        M.ListaEQUs = Enumerable.Range(0, 8192).Select(Function(n) "E" & n).ToArray
        ' The rows cover addresses 16 to 31.
        M.nmDir.Value = 16
        Dim D(15) As Byte
        D(0) = 10
        ' Two frames carrying 10 and then 30 at byte 0 leave 30 as the maximum and 10 as the
        ' minimum of address 16.
        M.NewData = D
        D = New Byte(15) {}
        D(0) = 30
        M.NewData = D
        M.mnVerMáximosYMínimos.PerformClick()
        Dim V As FormVerMxMn = Application.OpenForms.OfType(Of FormVerMxMn).Last
        Assert.That(V.lstvMxMn.Items.Count, Iz.EqualTo(16))
        Dim I As ListViewItem = V.lstvMxMn.Items(0)
        Assert.That({I.Text, I.SubItems(1).Text, I.SubItems(2).Text, I.SubItems(3).Text}, Iz.EqualTo({"16", "E16", "30", "10"}))
        ' A maximum of -32768 and a minimum of 65535 are what a reset leaves; row 15 still shows
        ' that maximum after both frames.
        Assert.That(V.lstvMxMn.Items(15).SubItems(2).Text, Iz.EqualTo("-32768"))
        V.Close()
        M.mnResetearMxMn.PerformClick()
        M.mnVerMáximosYMínimos.PerformClick()
        V = Application.OpenForms.OfType(Of FormVerMxMn).Last
        Assert.That(V.lstvMxMn.Items(0).SubItems(2).Text, Iz.EqualTo("-32768"))
        Assert.That(V.lstvMxMn.Items(0).SubItems(3).Text, Iz.EqualTo("65535"))
        V.Close()
    End Sub

    <Test>
    Public Sub NumerosGrandes_IdsPalabraDesplazamientoYCierre()
        Dim M As FormBlkMon = NuevoMonitor()
        M.nmDir.Value = 32
        ' Each click opens one more number window, with IDs counted from 0 in the order opened.
        M.cmdMNG.PerformClick()
        M.cmdMNG.PerformClick()
        Dim G() As FormMNG = Application.OpenForms.OfType(Of FormMNG).ToArray
        Assert.That(G.Select(Function(x) x.ID), Iz.EqualTo({0, 1}))
        ' A new number window starts at the monitor's address, 32.
        Assert.That(G(1).nmDir.Value, Iz.EqualTo(32))
        G(1).nmDir.Value = 36
        Dim D(15) As Byte
        D(4) = 1
        D(5) = 2
        ' Bytes 4 and 5 hold 1 and 2, read low byte first: 1 + 2 × 256 = 513 for the window at
        ' offset 36 - 32 = 4; the window at 32 reads bytes 0 and 1, which are both 0.
        M.NewData = D
        Assert.That(G(1).lbNum.Text, Iz.EqualTo("513"))
        Assert.That(G(1).Text, Iz.EqualTo("513"))
        Assert.That(G(0).lbNum.Text, Iz.EqualTo("0"))
        M.cmdDirUp.PerformClick()
        ' Moving up a block keeps each window's offset: 36 becomes 52 and 32 becomes 48.
        Assert.That(G(1).nmDir.Value, Iz.EqualTo(52))
        Assert.That(G(0).nmDir.Value, Iz.EqualTo(48))
        M.Close()
        ' Closing the monitor disposes all of its number windows.
        Assert.That(G.All(Function(x) x.IsDisposed))
    End Sub

    <Test>
    Public Sub Favoritos_AgregarBorrarElegirPortapapelesYLimpiar()
        Dim M As FormBlkMon = NuevoMonitor()
        M.nmDir.Value = 64
        M.cmdFav.PerformClick()
        ' Adding the same address twice keeps a single entry.
        M.cmdFav.PerformClick()
        M.nmDir.Value = 16
        M.cmdFav.PerformClick()
        ' Entries are ordered as text, which is why "128" later comes before "16".
        Assert.That(M.ListaFavoritos, Iz.EqualTo({"16", "64"}))
        M.cbFav.SelectedIndex = 1
        ' Choosing a favourite moves the monitor to that address.
        Assert.That(M.nmDir.Value, Iz.EqualTo(64))
        M.mnCopiarFavoritosAlPortapapeles.PerformClick()
        Assert.That(Clipboard.GetText, Iz.EqualTo("16" & vbTab & "64"))
        ' Deletes the selected entry, 64.
        M.cmdFavDel.PerformClick()
        Assert.That(M.ListaFavoritos, Iz.EqualTo({"16"}))
        ' The clipboard text is split on tabs; "x" is skipped and 16 is not doubled.
        Clipboard.SetText("16" & vbTab & "x" & vbTab & "128")
        M.mnTomarFavoritosDesdePortapapeles.PerformClick()
        Assert.That(M.ListaFavoritos, Iz.EqualTo({"128", "16"}))
        M.mnBorrarFavoritos.PerformClick()
        Assert.That(M.ListaFavoritos, Iz.Null)
    End Sub

    <Test>
    Public Sub EQUs_IdaYVueltaPorElPortapapeles()
        Dim M As FormBlkMon = NuevoMonitor()
        Dim M2 As FormBlkMon = NuevoMonitor()
        ' Only address 3 is named, yet all 8192 entries, empty ones included, must come through
        ' the clipboard.
        M.ListaEQUs = Enumerable.Range(0, 8192).Select(Function(n) If(n = 3, "TRES", "")).ToArray
        M.mnCopiaEQUsAlPortapapeles.PerformClick()
        M2.mnCopiaEQUsDesdeElPortapapeles.PerformClick()
        Assert.That(M2.ListaEQUs, Iz.EqualTo(M.ListaEQUs))
        ' The second monitor, at address 0, shows the name on row 3.
        Assert.That(Celda(M2, 3, 4), Iz.EqualTo("TRES"))
    End Sub

    Private Shared Sub Editar(ByVal M As FormBlkMon, ByVal Fila As Integer, ByVal Col As Integer, ByVal Texto As String)
        ' Typing through the editing control and ending the edit goes through the grid's own
        ' commit, as a user's edit would. Columns are 0 address, 1 bit, 2 byte, 3 word and 4 name.
        M.grdBlk.CurrentCell = M.grdBlk.Rows(Fila).Cells(Col)
        M.grdBlk.BeginEdit(True)
        M.grdBlk.EditingControl.Text = Texto
        M.grdBlk.EndEdit()
    End Sub

    <Test>
    Public Sub Interrogacion_RejillaEscrituraEstadoPausaYGrafica()
        ' plc80 answers on COM16, and nothing answers on COM17.
        Dim P As New PLC(16)
        Dim T As New Terminal(17)
        Try
            Dim M As FormBlkMon = NuevoMonitor()
            M.cbCom.Text = "COM16"
            ' Address 32 is block 2, the block in the read frame checked below.
            M.nmDir.Value = 32
            ' Polling starts here, having been stopped in Preparar.
            F.tmrMotor.Start()
            Assert.That(Esperar(Function() M.lbId.BackColor = Color.Lime))
            Assert.That(P.Recibio(Trama(1, &HB, 2)))
            Assert.That(Celda(M, 0, 0), Iz.EqualTo("32"))

            ' Edits wait while the monitor is paused, then go out as one write of the 16 bytes.
            M.chkPausa.Checked = True
            ' Once the driver is idle, 300 ms without a new line show that nothing is asked during
            ' the pause.
            Esperar(Function() Not Driver(F).Ocupado)
            Dim N As Integer = P.Salida.Count
            Threading.Thread.Sleep(300)
            Assert.That(P.Salida.Count, Iz.EqualTo(N), "en pausa no se interroga")
            Editar(M, 0, 2, "3")
            Editar(M, 2, 2, "255")
            Editar(M, 3, 2, "128")
            ' The three edits are held as one pending write.
            Assert.That(M.WrNow)
            M.chkPausa.Checked = False
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HA, 2, 3, 0, 255, 128))), "byte")
            ' Row 2's word is bytes 2 and 3, 255 and 128, low byte first: 0x80FF, which is -32513
            ' signed.
            Assert.That(Esperar(Function() Celda(M, 2, 3) = "-32513"))
            ' With byte 0 at 3 and byte 1 at 0, row 0 shows 1 in the bit column and 3 as its word.
            Assert.That({Celda(M, 0, 1), Celda(M, 0, 2), Celda(M, 0, 3), Celda(M, 2, 3)}, Iz.EqualTo({"1", "3", "3", "-32513"}))
            Esperar(Function() M.lbId.BackColor = Color.Lime)
            Editar(M, 4, 1, "1")
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HA, 2, 3, 0, 255, 128, 1))), "bit")
            ' -2 as a word becomes FE FF at bytes 6 and 7.
            Editar(M, 6, 3, "-2")
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HA, 2, 3, 0, 255, 128, 0, 0, 254, 255))), "word")
            ' LightBlue marks an acknowledged write.
            Assert.That(Esperar(Function() M.lbId.BackColor = Color.LightBlue), "TxOk")

            M.chkHexByte.Checked = True
            M.chkHexWord.Checked = True
            ' In hex, the same word shows as 80FF and byte 2 as FF.
            Assert.That(Esperar(Function() Celda(M, 2, 3) = "80FF"))
            Assert.That(Celda(M, 2, 2), Iz.EqualTo("FF"))
            ' Hex edits: a byte, a word on an odd row (bytes 9 and 10) and a bit.
            Editar(M, 8, 2, "1F")
            ' 1F goes to byte 8 as 31.
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HA, 2, 3, 0, 255, 128, 0, 0, 254, 255, 31))), "byte hex")
            Assert.That(Esperar(Function() Celda(M, 8, 3) = "001F"))
            Editar(M, 9, 3, "ABCD")
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HA, 2, 3, 0, 255, 128, 0, 0, 254, 255, 31, &HCD, &HAB))), "palabra hex")
            ' Row 10 now shows the high byte of the word written at row 9.
            Assert.That(Esperar(Function() Celda(M, 10, 2) = "AB"))
            Editar(M, 12, 1, "1")
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HA, 2, 3, 0, 255, 128, 0, 0, 254, 255, 31, &HCD, &HAB, 0, 1))), "bit hex")
            M.chkHexWord.Checked = False
            M.chkUnsigned.Checked = True
            M.chkPar.Checked = True
            ' With the word back in decimal and unsigned, 0x80FF reads 33023; with chkPar, the
            ' byte cells of odd rows are left blank.
            Assert.That(Esperar(Function() Celda(M, 2, 3) = "33023"))
            Assert.That(Celda(M, 3, 2), Iz.Empty)

            M.chkGrf.Checked = True
            M.nmTimeAdq.Value = 0
            ' The window widens to 1024 for the graph and returns to 364 without it.
            Assert.That(M.Width, Iz.EqualTo(1024))
            Dim Curva = M.ZG1.GraphPane.CurveList(0)
            ' The first two points of the curve carry row 0's value, 3.
            Assert.That(Esperar(Function() Curva.Points(0).Y = 3 And Curva.Points(1).Y = 3))
            M.chkHexWord.Checked = True
            M.nmLnk.Value = 2
            ' With nmLnk at 2, a point of 33023, row 2's unsigned word, is expected even though
            ' the grid shows it in hex.
            Assert.That(Esperar(Function() Enumerable.Range(0, Curva.Points.Count).Any(Function(i) Curva.Points(i).Y = 33023)))
            M.chkHexWord.Checked = False
            M.chkGrf.Checked = False
            Assert.That(M.Width, Iz.EqualTo(364))

            ' 576 \ 16 = 36, the block asked for in the read frame.
            M.nmDir.Value = 576
            Assert.That(Esperar(Function() Celda(M, 2, 0) = "513"))
            Assert.That(Celda(M, 1, 0), Iz.Empty)
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HB, 36))))
            ' The blank odd rows write the bytes read from this block.
            Assert.That(Esperar(Function() Celda(M, 2, 2) = "00"))
            ' Only byte 0 is edited; the rest of the frame is what was read from block 36.
            Editar(M, 0, 2, "7")
            Assert.That(Esperar(Function() P.Recibio(Trama(1, &HA, 36, 7))), "filas en blanco")

            ' On the silent COM17 the driver reports a timeout and the monitor turns red.
            M.cbCom.Text = "COM17"
            Assert.That(Esperar(Function() F.lbMsg.Text = "Time out"))
            Assert.That(Esperar(Function() M.lbId.BackColor = Color.Red))
            ' A port that does not open is reported and polling goes on.
            M.cbCom.Text = "COM99"
            Assert.That(Esperar(Function() F.lbMsg.Text = "Puerto cerrado"))
            ' Back on COM16, polling recovers.
            M.cbCom.Text = "COM16"
            Assert.That(Esperar(Function() M.lbId.BackColor = Color.Lime))
        Finally
            ' Both ends are released even if an assertion fails.
            P.Detener()
            T.Cerrar()
        End Try
    End Sub

End Class
