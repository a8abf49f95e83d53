''' <summary>
''' Configuration form that fills its combo boxes once on load and then reports changes to its owner
''' only through its three events. Choosing a PLC or communication set raises the matching event at
''' once and records the index. Grid edits set HuboCambios, and port, speed or PLC-port changes set
''' HuboCambCom. Save and Exit re-raise events for the flagged changes using the recorded indices
''' and then clear the flags.
''' </summary>
Public Class formCfg
    Public Event CambioPLCa(ByVal nPLC As Integer)
    Public Event CambioComSet(ByVal nComS As Integer)
    Public Event SalvarAhora()
    Public nPLC_Corresp As Integer
    Public nCom_Corresp As Integer
    Public HuboCambios As Boolean
    Public HuboCambCom As Boolean
    ''' <summary>
    ''' True while Load fills the combos, so setting SelectedIndex there raises no events and sets
    ''' no flags.
    ''' </summary>
    Dim Locked As Boolean

    Private Sub formCfg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Locked = True
        ' Indices 0 to MAX_PLC appear as 1-based labels, so index 0 shows as "1".
        For i As Integer = 0 To MAX_PLC
            cbNPLC.Items.Add((i + 1).ToString)
            cbComSet.Items.Add((i + 1).ToString)
        Next
        cbNPLC.SelectedIndex = 0
        cbComSet.SelectedIndex = 0
        cbBaudios.Items.Add("1200")
        cbBaudios.Items.Add("2400")
        cbBaudios.Items.Add("4800")
        cbBaudios.Items.Add("9600")
        ' Index 2 selects "4800" as the default speed.
        cbBaudios.SelectedIndex = 2
        For i As Integer = 0 To 15
            cbCOM.Items.Add((i + 1).ToString)
        Next
        cbCOM.SelectedIndex = 0
        cbPortPLC.Items.Add("A")
        cbPortPLC.Items.Add("B")
        cbPortPLC.SelectedIndex = 0
        Locked = False
    End Sub

    Private Sub cbNPLC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbNPLC.SelectedIndexChanged
        If Locked Then Exit Sub
        ' The event is raised before nPLC_Corresp is updated, so a listener reading that field
        ' still sees the previous index.
        RaiseEvent CambioPLCa(cbNPLC.SelectedIndex)
        nPLC_Corresp = cbNPLC.SelectedIndex
    End Sub

    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        If HuboCambios Then
            ' The flag is cleared after re-raising, so pressing Save again does not repeat the
            ' event.
            RaiseEvent CambioPLCa(nPLC_Corresp)
            HuboCambios = False
        End If
        If HuboCambCom Then
            RaiseEvent CambioComSet(nCom_Corresp)
            HuboCambCom = False
        End If
        RaiseEvent SalvarAhora()
    End Sub

    Private Sub dgvBLKs_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvBLKs.CellValueChanged
        HuboCambios = True
    End Sub

    Private Sub cmdExit_Click(sender As Object, e As EventArgs) Handles cmdExit.Click
        If HuboCambios Then
            RaiseEvent CambioPLCa(nPLC_Corresp)
            HuboCambios = False
        End If
        If HuboCambCom Then
            RaiseEvent CambioComSet(nCom_Corresp)
            HuboCambCom = False
        End If
        ' Unlike Save, this path never raises SalvarAhora.
        Dispose()
    End Sub

    Private Sub cbComSet_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbComSet.SelectedIndexChanged
        If Locked Then Exit Sub
        RaiseEvent CambioComSet(cbComSet.SelectedIndex)
        nCom_Corresp = cbComSet.SelectedIndex
    End Sub

    Private Sub cbCOM_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbCOM.SelectedIndexChanged
        If Locked Then Exit Sub
        HuboCambCom = True
    End Sub

    Private Sub cbBaudios_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbBaudios.SelectedIndexChanged
        If Locked Then Exit Sub
        HuboCambCom = True
    End Sub

    Private Sub cbPortPLC_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPortPLC.SelectedIndexChanged
        If Locked Then Exit Sub
        HuboCambCom = True
    End Sub

    Private Sub cbIdPLC_SelectedIndexChanged(sender As Object, e As EventArgs)
        If Locked Then Exit Sub
        HuboCambCom = True
    End Sub
End Class
