''' <summary>
''' Polls a PLC over a serial driver on behalf of several monitor windows, one monitor per timer
''' tick. Each monitor gets a Ticks-based id and is kept in Mons. The motor tick takes the monitor
''' at GL.Sts.iM, copies its port settings into the shared driver, stamps the driver with that id,
''' and sends either a block write or a block read. Driver events are routed back to the monitor
''' whose id matches DRV.wId, colouring its id label, and each event advances GL.Sts.iM so the next
''' tick serves the next monitor. EQU tables, and a favourites list derived from them, can be copied
''' into new monitors.
''' </summary>
Public Class Form1

  Private WithEvents Mons As List(Of FormBlkMon)
  Private WithEvents DRV As SCD80_Rd_Wr_Blk_sng.PLC_Drv
  Private EQUs As ClassEQU

  Dim CuentaMotor As Integer  'Cuenta tmr motor

  Private Sub PuertosDisponibles()
    lstPorts.Items.Clear()
    ' The list is filled from DRV.Puertos, so DRV must exist before this runs, as Form1_Load
    ' ensures.
    lstPorts.Items.AddRange(DRV.Puertos)
  End Sub

  Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    GL.RutaApp = My.Application.Info.DirectoryPath & "\"
    Mons = New List(Of FormBlkMon)
    tmrMotor.Start()

    DRV = New SCD80_Rd_Wr_Blk_sng.PLC_Drv
    Call PuertosDisponibles()
    EQUs = New ClassEQU

    If lstPorts.Items.Count > 0 Then lstPorts.SelectedIndex = 0
    lbVer.Text = "Ver. " & Application.ProductVersion
  End Sub

  Private Sub cmdNewMon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNewMon.Click
    Dim M As FormBlkMon
    Dim i As Integer

    If lstPorts.SelectedIndex < 0 Then
      Exit Sub
    End If

    M = New FormBlkMon
    ' The tick count is the key that routes driver events back to this monitor and that removal
    ' looks for, so two monitors created within the same tick would share an id.
    M.wId = DateTime.Now.Ticks
    For i = 0 To lstPorts.Items.Count - 1
      M.cbCom.Items.Add(lstPorts.Items(i))
    Next
    If lstPorts.SelectedIndex >= 0 Then
      M.cbCom.SelectedIndex = lstPorts.SelectedIndex
    End If

    ' These handlers let the monitor ask to be dropped from Mons, to bring all monitors forward,
    ' or to bring the main form forward.
    AddHandler M.RemoveMe, AddressOf Mons_Close
    AddHandler M.CallOnTopAll, AddressOf Mons_OnTop
    AddHandler M.MainOnTop, AddressOf Mons_MainOnTop
    Mons.Add(M)
    'Copiar EQUs
    If chkCopyEQUs.Checked Then M.ListaEQUs = EQUs.EQUs
    'Copiar favoritos
    If chkCopyFav.Checked Then M.ListaFavoritos = Favoritos.ToArray

    lbNMon.Text = Mons.Count.ToString
    ' The title comes from the current count, so after a monitor closes, a new one can repeat an
    ' existing title.
    M.Text = "Monitor " & lbNMon.Text
    M.Show()
  End Sub

  '###########     GESTION DE COMUNICACIONES  #####################

  Private Sub DRV_ComErr(ByVal Evt As SCD80_Rd_Wr_Blk_sng.PLC_Drv.E_ComEvt) Handles DRV.ComErr
    Select Case Evt
      Case SCD80_Rd_Wr_Blk_sng.PLC_Drv.E_ComEvt.ErrChk
        lbMsg.Text = "Mal check sum"
      Case SCD80_Rd_Wr_Blk_sng.PLC_Drv.E_ComEvt.ErrRx
        lbMsg.Text = "Error datos recibidos"
      Case SCD80_Rd_Wr_Blk_sng.PLC_Drv.E_ComEvt.NADA
        lbMsg.Text = ""
      Case SCD80_Rd_Wr_Blk_sng.PLC_Drv.E_ComEvt.PuertoCerrado
        lbMsg.Text = "Puerto cerrado"
      Case SCD80_Rd_Wr_Blk_sng.PLC_Drv.E_ComEvt.TimeOut
        lbMsg.Text = "Time out"
      Case SCD80_Rd_Wr_Blk_sng.PLC_Drv.E_ComEvt.TxErr
        lbMsg.Text = "Transmisión mal recibida"
    End Select
    Try
      For i = 0 To Mons.Count - 1
        ' The driver's wId is the id of the monitor the tick last served, so only that monitor's
        ' label turns red.
        If Mons(i).wId = DRV.wId Then Mons(i).lbId.BackColor = Color.Red
      Next
    Catch ex As Exception
    End Try
    ' Advancing the index after each driver event moves polling on to the next monitor; the tick
    ' wraps it back to 0 once it reaches Mons.Count.
    GL.Sts.iM += 1
  End Sub

  Private Sub DRV_NewRx() Handles DRV.NewRx
    If Mons.Count = 0 Then Exit Sub
    Try
      For i = 0 To Mons.Count - 1
        If Mons(i).wId = DRV.wId Then
          ' The received block goes only to the monitor whose id the tick stamped on the driver.
          Mons(i).NewData = DRV.Rx
          Mons(i).lbId.BackColor = Color.Lime
        End If
      Next
    Catch ex As Exception
    End Try
    GL.Sts.iM += 1
  End Sub

  Private Sub DRV_TxOk() Handles DRV.TxOk
    Try
      For i = 0 To Mons.Count - 1
        If Mons(i).wId = DRV.wId Then
          Mons(i).lbId.BackColor = Color.LightBlue
        End If
      Next
    Catch ex As Exception
    End Try
    GL.Sts.iM += 1
  End Sub

  '###########   FIN  GESTION DE COMUNICACIONES  #####################

  Private Sub Mons_Close(ByVal ID As Long)
    Try
      For i = 0 To Mons.Count - 1
        ' On a matching id, the three handlers added in cmdNewMon_Click are detached and the entry
        ' is dropped, so the tick no longer polls it.
        If ID = Mons(i).wId Then
          RemoveHandler Mons(i).RemoveMe, AddressOf Mons_Close
          RemoveHandler Mons(i).CallOnTopAll, AddressOf Mons_OnTop
          RemoveHandler Mons(i).MainOnTop, AddressOf Mons_MainOnTop
          Mons.RemoveAt(i)
        End If
      Next
    Catch ex As Exception
      Debug.Print(ex.Message)
    End Try
    lbNMon.Text = Mons.Count.ToString
  End Sub

  Private Sub Mons_OnTop()
    cmdBringtoFront.PerformClick()
  End Sub

  Private Sub Mons_MainOnTop()
    Me.BringToFront()
  End Sub

  Private Sub Mons_EQU(ByVal ID As Long)
  End Sub

  Private Sub tbMotor_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbMotor.Scroll
    ' Timer.Interval is in milliseconds, so the trackbar value sets the polling period directly.
    tmrMotor.Interval = tbMotor.Value
    lbPerInt.Text = tbMotor.Value.ToString
  End Sub

  Private Sub cmdBringtoFront_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBringtoFront.Click
    For i As Integer = 0 To Mons.Count - 1
      Try
        ' A minimized window is restored first, because BringToFront alone would leave it
        ' minimized.
        If Mons(i).WindowState = FormWindowState.Minimized Then Mons(i).WindowState = FormWindowState.Normal
        Mons(i).BringToFront()
      Catch ex As Exception
      End Try
    Next
  End Sub

  Private Sub llbExtraeEQU_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbExtraeEQU.LinkClicked
    Dim Dlg As New OpenFileDialog
    With Dlg
      .CheckFileExists = True
      .CheckPathExists = True
      .FileName = EQUs.NombreEQU
      .InitialDirectory = EQUs.RutaEQU
      .Multiselect = False
      .Filter = "Programas SCD80 (*.PRG)|*.PRG"
      If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
      EQUs.ExtraeEquPrg(.FileName)
    End With
  End Sub

  Private Sub llbLoadEQUs_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbLoadEQUs.LinkClicked
    EQUs.CargaEQUs("", "")
  End Sub

  Private Sub llbSaveEQUs_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbSaveEQUs.LinkClicked
    EQUs.SalvaEQUs()
  End Sub

  Private Sub chkCopyEQUs_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCopyEQUs.CheckedChanged

  End Sub

  ''' <summary>
  ''' Holds the start addresses of 16-address blocks that contain at least one non-empty EQU entry;
  ''' new monitors receive a copy when chkCopyFav is checked.
  ''' </summary>
  Friend Favoritos As List(Of String)
  Private Sub llbExtraeEQUyFav_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llbExtraeEQUyFav.LinkClicked
    Dim Dlg As New OpenFileDialog
    With Dlg
      .CheckFileExists = True
      .CheckPathExists = True
      .FileName = EQUs.NombreEQU
      .InitialDirectory = EQUs.RutaEQU
      .Multiselect = False
      .Filter = "Programas SCD80 (*.PRG)|*.PRG"
      If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
      EQUs.ExtraeEquPrg(.FileName)
    End With

    With Me
      If IsNothing(Favoritos) Then Favoritos = New List(Of String)
      Favoritos.Clear()

      ' Scans addresses 0 to 8191 in blocks of 16. For example, a non-empty EQUs(35) adds "32";
      ' Exit For leaves the inner loop at the first hit, so each block is added at most once.
      For i As Integer = 0 To 8191 Step 16
        For j As Integer = 0 To 15  '16 direcs a revisar
          If EQUs(i + j) <> "" Then
            Favoritos.Add(i.ToString)
            Exit For
          End If
        Next
      Next
      ' The copy option becomes available only after a favourites list has been built.
      .chkCopyFav.Enabled = True
      .chkCopyFav.Checked = True
    End With

  End Sub

#Region "motor"

  Private MotorOcupado As Boolean
  Private Sub tmrMotor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrMotor.Tick
    ' The flag stops a tick from running while a previous one is still busy; every exit path below
    ' clears it.
    If MotorOcupado Then Exit Sub
    MotorOcupado = True
    On Error Resume Next
    If Mons.Count = 0 Then
      MotorOcupado = False
      On Error GoTo 0
      Exit Sub
    End If
    ' Monitors may have been removed since the last event, so the index is wrapped back into range
    ' before use.
    If GL.Sts.iM >= Mons.Count Then GL.Sts.iM = 0

    'en pausa?. Busca una que no lo esté.
    While Mons(GL.Sts.iM).chkPausa.Checked
      ' A paused monitor is skipped and the tick ends, so the loop body runs at most once per tick
      ' and the next tick tries the following monitor.
      GL.Sts.iM += 1
      If GL.Sts.iM >= Mons.Count Then GL.Sts.iM = 0
      MotorOcupado = False
      On Error GoTo 0
      Exit Sub

    End While

    With Mons(GL.Sts.iM)
      ' While the driver is busy, the tick ends without advancing the index, so the same monitor
      ' is retried on the next tick.
      If DRV.Ocupado Then
        MotorOcupado = False
        On Error GoTo 0
        Exit Sub
      End If

      GL.Sts.Port.Baudios = .cbBaudios.Text
      ' Substring(3) drops the first three characters of the port name, e.g. "COM4" becomes "4".
      GL.Sts.Port.COM = .cbCom.Text.Substring(3)
      GL.Sts.Port.Par = .Paridad
      GL.Sts.Port.StpB = .StpBits
      ' The driver is reconfigured only when a setting differs, so monitors that share port
      ' settings do not reset the port on every tick.
      If (DRV.Baudios <> GL.Sts.Port.Baudios) Or _
         (DRV.Parity <> GL.Sts.Port.Par) Or _
         (DRV.StopBits <> GL.Sts.Port.StpB) Or _
         (DRV.PuertoCom <> GL.Sts.Port.COM) Then
        DRV.Baudios = GL.Sts.Port.Baudios
        DRV.Parity = GL.Sts.Port.Par
        DRV.StopBits = GL.Sts.Port.StpB
        DRV.PuertoCom = GL.Sts.Port.COM
      End If
      ' Stamping the id here is what lets the NewRx, TxOk and ComErr handlers find this monitor.
      DRV.wId = .wId

      If .WrNow Then 'Debe escribir
        ' The pending write is cleared before sending, so it is sent once even if the write fails.
        .WrNow = False
        DRV.Tx = .Tx
        ' Integer division turns the address into a block number, e.g. address 100 gives block 6.
        DRV.WriteBlk(.nmIdPLC.Value, .nmDir.Value \ 16)
      Else          'Debe leer
        If DRV.ReadBlk(.nmIdPLC.Value, .nmDir.Value \ 16) Then
        End If
      End If

    End With

    ' Counts ticks that reached the driver and shows the count in Label1.
    CuentaMotor += 1
    Label1.Text = CuentaMotor.ToString & "; "

    On Error GoTo 0

    MotorOcupado = False
  End Sub

#End Region

  '###################################################################




End Class
