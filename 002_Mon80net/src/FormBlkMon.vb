' Shows a 16-byte block as a grid and an optional trend graph, and turns grid edits into a 16-byte
' block to write. Each array assigned to NewData goes to Data2Grid on the UI thread. Data2Grid
' fills the address, bit, byte and word columns, tracks per-row word extremes, plots the linked
' row when acquisition allows it, and pushes matching words into the open FormMNG windows. A
' committed cell edit rebuilds _Tx in CellEndEdit, exposed as Tx, and sets WrNow. The base address
' in nmDir drives the title, the name column taken from EQUs and the addresses of the FormMNG
' windows.
Imports System.IO.Ports
Imports ZedGraph
Public Class FormBlkMon

    ''' <summary>
    ''' RemoveMe carries wId and is raised when the form closes.
    ''' </summary>
    Public Event RemoveMe(ByVal ID As Long)
    Public Event GetEQUsFrom(ByVal ID As Long)
    Public Event CallOnTopAll()
    Public Event MainOnTop()
    Delegate Sub SubDel()
    ''' <summary>
    ''' Buff holds the last array given to NewData; Data2Grid reads it, and edits fall back to it
    ''' for rows whose cells cannot be converted.
    ''' </summary>
    Dim Buff() As Byte = New Byte(15) {}
    ''' <summary>
    ''' _Tx is rebuilt from all 16 grid rows on each committed edit and is exposed through Tx.
    ''' </summary>
    Dim _Tx() As Byte = New Byte(15) {}
    ''' <summary>
    ''' Set by CellValidating and cleared by CellEndEdit, so only an edit that went through
    ''' validation rebuilds _Tx.
    ''' </summary>
    Dim CellEdited As Boolean
    ''' <summary>
    ''' Paridad and StpBits follow the option buttons: opA gives even parity with two stop bits, and
    ''' opB gives no parity with one stop bit.
    ''' </summary>
    Public Paridad As Parity
    Public StpBits As StopBits
    ''' <summary>
    ''' Per-row maximum and minimum of the word column. ClearMxMn starts them at -32768 and 65535,
    ''' so the first word seen replaces both.
    ''' </summary>
    Dim Mx(15) As Integer
    Dim Mn(15) As Integer
    ''' <summary>
    ''' Graph points, one per sample slot, with X counting up from 0; nmMaxX sets how many there
    ''' are.
    ''' </summary>
    Dim CLst As PointPairList
    ''' <summary>
    ''' Next slot in CLst to overwrite.
    ''' </summary>
    Dim gX As Integer
    Private WithEvents EQUs As ClassEQU
    Dim EquRuta As String
    Dim EquNombre As String
    ''' <summary>
    ''' FormMNG windows opened from this form; NewDirMNG drops the disposed ones.
    ''' </summary>
    Dim MNGs As List(Of FormMNG)
    Dim MNG As FormMNG
    ''' <summary>
    ''' Each tick only sets fAdq, which lets the next Data2Grid call plot one point.
    ''' </summary>
    Private WithEvents tmrAdq As System.Timers.Timer
    Dim fAdq As Boolean
    Public _wId As Long
    ''' <summary>
    ''' Set after each rebuild of _Tx; nothing in this class clears it.
    ''' </summary>
    Public WrNow As Boolean

    ''' <summary>
    ''' Each child window is disposed inside its own Try, so one failure does not stop the rest. The
    ''' timer is then disposed and RemoveMe is raised with wId.
    ''' </summary>
    Private Sub FormBlkMon_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        For I As Integer = 0 To MNGs.Count - 1
            Try
                MNGs.Item(I).Dispose()
            Catch ex As Exception

            End Try
        Next
        tmrAdq.Dispose()
        RaiseEvent RemoveMe(wId)
    End Sub

    ''' <summary>
    ''' Selects 4800 baud and checks opA, which gives even parity and two stop bits. Adds the 16
    ''' rows that Data2Grid fills and seeds 60 zero points, so the graph has a fixed ring before any
    ''' sample.
    ''' </summary>
    Private Sub FormBlkMon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cbBaudios.Items.Add(1200)
        cbBaudios.Items.Add(2400)
        cbBaudios.Items.Add(4800)
        cbBaudios.SelectedIndex = 2
        opA.Checked = True
        For I As Integer = 0 To 15
            grdBlk.Rows.Add()
        Next
        ClearMxMn()
        Text = "Bloque " & (nmDir.Value \ 16).ToString
        Width = 364
        CLst = New PointPairList
        For X As Integer = 0 To 59
            CLst.Add(CDbl(X), 0)
        Next
        ZG1.GraphPane.AddCurve("", CLst, Color.Blue, SymbolType.Default)
        ZG1.GraphPane.AxisChange()
        ZG1.GraphPane.XAxis.Scale.MaxAuto = True
        ZG1.GraphPane.YAxis.Scale.MaxAuto = True
        ' The Y axis starts at 65535, the top of an unsigned word.
        ZG1.GraphPane.YAxis.Scale.Max = 65535
        EquRuta = GL.RutaApp
        EquNombre = ""
        MNGs = New List(Of FormMNG)
        nmLnk.Value = 0
        tmrAdq = New System.Timers.Timer
        tmrAdq.AutoReset = True
        ' No point is plotted until chkGrf or the timer sets fAdq.
        fAdq = False
    End Sub

    Private Sub nmDir_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmDir.ValueChanged
        ' An address that is not a multiple of 16 is flagged red: 37 leaves 5 and turns red, while
        ' 32 leaves 0. The title shows the block number, so 37 gives Bloque 2.
        If nmDir.Value - (16 * (nmDir.Value \ 16)) <> 0 Then
            nmDir.BackColor = Color.Red
        Else
            nmDir.BackColor = SystemColors.Window
        End If
        Text = "Bloque " & (nmDir.Value \ 16).ToString
        Equ2Grid(CInt(nmDir.Value))
        NewDirMNG(CInt(nmDir.Value))
    End Sub

    Private Sub opA_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opA.CheckedChanged
        Paridad = Parity.Even
        StpBits = StopBits.Two
    End Sub

    Private Sub opB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles opB.CheckedChanged
        Paridad = Parity.None
        StpBits = StopBits.One
    End Sub

    ''' <summary>
    ''' The setter stores the given array and redraws at once. The array must have at least 16
    ''' bytes, because Data2Grid reads indexes 0 to 15.
    ''' </summary>
    Public Property NewData() As Byte()
        Get
            Return Buff
        End Get
        Set(ByVal value() As Byte)
            Buff = value
            Data2Grid()
        End Set
    End Property

    Public Property wId() As Long
        Get
            Return _wId
        End Get
        Set(ByVal value As Long)
            _wId = value
            lbId.Text = _wId.ToString
        End Set
    End Property

    Public ReadOnly Property Tx() As Byte()
        Get
            Return _Tx
        End Get
    End Property

    ''' <summary>
    ''' Passes straight through to EQUs.EQUs in both directions.
    ''' </summary>
    Public Property ListaEQUs() As String()
        Get
            Return EQUs.EQUs
        End Get
        Set(ByVal value() As String)
            EQUs.EQUs = value
        End Set
    End Property

    Public Property ListaFavoritos() As String()
        Get
            ' With no favorites the getter returns Nothing rather than an empty array. The setter
            ' appends to the current items and does not clear them.
            If cbFav.Items.Count = 0 Then
                Return Nothing
            End If
            Dim aux(cbFav.Items.Count - 1) As String
            For I As Integer = 0 To cbFav.Items.Count - 1
                aux(I) = cbFav.Items.Item(I).ToString
            Next
            Return aux
        End Get
        Set(ByVal value() As String)
            cbFav.Items.AddRange(value)
        End Set
    End Property

    Private Sub ClearMxMn()
        For I As Integer = 0 To 15
            Mx(I) = -32768
            Mn(I) = 65535
        Next
    End Sub

    ''' <summary>
    ''' A call from another thread is re-run on the UI thread through Invoke, which waits for it to
    ''' finish.
    ''' </summary>
    Private Sub Data2Grid()
        If grdBlk.InvokeRequired Then
            Dim MiDelegate As SubDel = New SubDel(AddressOf Data2Grid)
            Me.Invoke(MiDelegate)
            Exit Sub
        End If
        Dim aux16(1) As Byte
        Dim A As Integer
        Dim HWord As Integer
        Dim esWord As Boolean
        With grdBlk
            For I As Integer = 0 To 15
                ' Addresses 576 to 639 are shown as words. Each even row gets address A+512, where
                ' A = nmDir - 576 + I\2. For example, nmDir 592 at row 6 gives 16+3+512 = 531. Odd
                ' rows get no address.
                If (nmDir.Value >= 576) And (nmDir.Value < 640) Then
                    esWord = True
                    If (I And 1) = 0 Then
                        A = nmDir.Value - 576 + I \ 2
                        .Rows(I).Cells(0).Value = (A + 512).ToString
                    Else
                        .Rows(I).Cells(0).Value = ""
                    End If

                Else
                    esWord = False
                    .Rows(I).Cells(0).Value = (I + nmDir.Value).ToString
                End If
                ' With chkPar checked or inside the word range, odd rows are blanked. Their bytes
                ' then appear only as the high half of the even row above.
                If chkPar.Checked Or esWord Then
                    If (I And 1) = 1 Then
                        .Rows(I).Cells(1).Value = ""
                        .Rows(I).Cells(2).Value = ""
                        .Rows(I).Cells(3).Value = ""
                        Continue For
                    End If
                End If
                .Rows(I).Cells(1).Value = (Buff(I) And 1).ToString

                If chkHexByte.Checked Then
                    .Rows(I).Cells(2).Value = ToH(Buff(I), 2)
                Else
                    .Rows(I).Cells(2).Value = Buff(I).ToString
                End If
                ' Row 15 has no next byte, so it gets no word and its extremes are never updated.
                ' BitConverter joins Buff(I) and Buff(I+1) in the machine's byte order; on a
                ' little-endian machine, bytes 52 and 18 give 18*256+52 = 4660.
                If I < 15 Then
                    aux16(0) = Buff(I)
                    aux16(1) = Buff(I + 1)
                    ' Unsigned words range from 0 to 65535 and signed ones from -32768 to 32767;
                    ' bytes 255 and 255 give 65535 or -1.
                    If chkUnsigned.Checked Then
                        HWord = System.BitConverter.ToUInt16(aux16, 0)
                    Else
                        HWord = System.BitConverter.ToInt16(aux16, 0)
                    End If
                    If chkHexWord.Checked Then
                        .Rows(I).Cells(3).Value = ToH(HWord, 4)
                    Else
                        .Rows(I).Cells(3).Value = HWord.ToString
                    End If
                    ' Extremes are kept in whichever signedness is current when each word arrives,
                    ' until the menu reset clears them.
                    If HWord < Mn(I) Then
                        Mn(I) = HWord
                    End If
                    If HWord > Mx(I) Then
                        Mx(I) = HWord
                    End If
                End If
            Next
            ' With a zero acquisition time every call may plot. Otherwise only the first call
            ' after each tick of tmrAdq plots.
            If nmTimeAdq.Value = 0 Then
                fAdq = True
            End If
            If chkGrf.Checked And fAdq Then
                fAdq = False
                ' Row 15 has no word, so the graph plots its byte instead; a blank row plots 0.
                ' CLst is a ring of nmMaxX points and gX wraps to 0 at the end.
                If nmLnk.Value = 15 Then
                    ' Val with an "&H" prefix reads hex text back, so the plotted number is the
                    ' one shown in the cell.
                    CLst(gX).Y = Val(If(chkHexByte.Checked, "&H", "") & .Rows(CInt(nmLnk.Value)).Cells(2).Value)
                Else
                    CLst(gX).Y = Val(If(chkHexWord.Checked, "&H", "") & .Rows(CInt(nmLnk.Value)).Cells(3).Value)
                    ' Val reads four hex digits as a signed 16-bit value, so "&HFFFF" gives -1.
                    ' Masking with 65535 turns that back into 65535 when unsigned is checked.
                    If chkUnsigned.Checked Then CLst(gX).Y = CLng(CLst(gX).Y) And 65535
                End If
                gX += 1
                If gX >= nmMaxX.Value Then gX = 0
                ' The point list is assigned again and the control is invalidated so that it
                ' redraws.
                ZG1.GraphPane.CurveList(0).Points = CLst
                ZG1.Invalidate()
            End If
        End With
        ' Each FormMNG whose address equals a row's address gets that row's word text as its label
        ' and title. An odd blank row passes on an empty word.
        For L As Integer = 0 To MNGs.Count - 1
            For I As Integer = 0 To 15
                Try 'Si un FormMNG está usando la red y lo cerramos durante la adquisición del bloque, explota
                    If MNGs(L).nmDir.Value = grdBlk.Rows(I).Cells(0).Value Then
                        MNGs(L).lbNum.Text = grdBlk.Rows(I).Cells(3).Value
                        MNGs(L).Text = grdBlk.Rows(I).Cells(3).Value
                    End If
                Catch ex As Exception

                End Try
            Next I
        Next L

    End Sub

    ''' <summary>
    ''' Pads with zeros and keeps the last L hex digits. N 10 with L 2 gives "0000A", then "0A". N
    ''' -1 with L 4 gives "FFFFFFFF", then "FFFF".
    ''' </summary>
    Private Function ToH(ByVal N As Integer, ByVal L As Integer) As String
        Dim aux As String = "0000"
        aux += Hex(N)
        Return aux.Substring(aux.Length - L)
    End Function

    Private Sub NewDirMNG(ByVal D As Integer)
        ' Walks backwards so that RemoveAt does not skip the item after a removed one.
        For I As Integer = MNGs.Count - 1 To 0 Step -1
            If (MNGs(I).IsDisposed) Then MNGs.RemoveAt(I)
        Next

        Dim Dif As Integer
        For I As Integer = 0 To MNGs.Count - 1
            Try
                ' Each window keeps its offset from the block base. With DirBase 32, nmDir 37 and
                ' a new base of 64, the window moves to 69.
                Dif = MNGs(I).nmDir.Value - MNGs(I).DirBase
                MNGs(I).DirBase = D
                MNGs(I).nmDir.Value = D + Dif
            Catch ex As Exception

            End Try
        Next
        ' Refreshes the label with the grid address of the linked row.
        If chkGrf.Checked Then lbFLnk.Text = "(" & grdBlk.Rows(CInt(nmLnk.Value)).Cells(0).Value & ")"
    End Sub

    Private Sub grdBlk_CancelRowEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.QuestionEventArgs) Handles grdBlk.CancelRowEdit

    End Sub

    Private Sub grdBlk_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles grdBlk.CellBeginEdit
    End Sub

    Private Sub grdBlk_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdBlk.CellClick
    End Sub

    Private Sub grdBlk_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdBlk.CellContentClick

    End Sub

    ''' <summary>
    ''' The whole block is rebuilt from every row, not only the edited cell. The edited column
    ''' decides how each byte is formed.
    ''' </summary>
    Private Sub grdBlk_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdBlk.CellEndEdit
        If CellEdited = False Then Exit Sub
        CellEdited = False
        Dim AUX() As Byte
        Dim N As Integer
        Select Case e.ColumnIndex
            Case 1
                For N = 0 To 15
                    ' Bit 0 comes from the Bit column and bits 1 to 7 from the Byte column, e.g.
                    ' bit 1 and byte 6 give 7. A blank row takes the byte last read.
                    Try
                        _Tx(N) = CByte((grdBlk.Rows(N).Cells(1).Value And 1) Or ((If(chkHexByte.Checked, "&H", "") & grdBlk.Rows(N).Cells(2).Value) And 254))
                    Catch ex As Exception
                        _Tx(N) = Buff(N)
                    End Try
                Next
                WrNow = True

            Case 2
                For N = 0 To 15
                    ' A row whose cell cannot be converted, such as a blank one, takes the byte last
                    ' read.
                    Try
                        _Tx(N) = CByte(((If(chkHexByte.Checked, "&H", "") & grdBlk.Rows(N).Cells(2).Value) And 255))
                    Catch ex As Exception
                        _Tx(N) = Buff(N)
                    End Try
                Next
                WrNow = True
            Case 3
                ' Row 15 has no word to write.
                If e.RowIndex = 15 Then Exit Sub
                AUX = New Byte(1) {}
                For N = 0 To 14 Step 2 'No voy a validar si son pares, eso lo hace el control
                    ' Masking with 65535 keeps the low 16 bits, so -1 becomes 65535 and is written
                    ' as bytes 255 and 255. The two bytes are split in the machine's byte order.
                    AUX = System.BitConverter.GetBytes(((If(chkHexWord.Checked, "&H", "") & grdBlk.Rows(N).Cells(3).Value) And 65535L))
                    _Tx(N) = AUX(0)
                    _Tx(N + 1) = AUX(1)
                Next
                ' An odd row's word overlaps the even rows around it, so the edited row goes last.
                AUX = System.BitConverter.GetBytes(((If(chkHexWord.Checked, "&H", "") & grdBlk.Rows(e.RowIndex).Cells(3).Value) And 65535L))
                _Tx(e.RowIndex) = AUX(0)
                _Tx(e.RowIndex + 1) = AUX(1)
                WrNow = True
            ' Column 4 holds names, and editing it builds nothing.
            Case 4
        End Select
    End Sub

    Private Sub grdBlk_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdBlk.CellEnter

    End Sub

    ''' <summary>
    ''' Marks that an edit was validated, so CellEndEdit acts on it.
    ''' </summary>
    Private Sub grdBlk_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles grdBlk.CellValidating
        CellEdited = True
    End Sub

    Private Sub grdBlk_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles grdBlk.CellValueChanged

    End Sub


    Private Sub grdBlk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdBlk.Click

    End Sub

    ''' <summary>
    ''' Column 4 gets what EQUs returns for each address from D to D+15.
    ''' </summary>
    Private Sub Equ2Grid(Optional ByVal Direc As Integer = -1)
        Dim D As Integer
        If Direc >= 0 Then
            D = Direc
        Else
            ' With no argument the base address is the monitored address.
            D = nmDir.Value
        End If
        For I As Integer = 0 To 15
            grdBlk.Rows(I).Cells(4).Value = EQUs(D + I)
        Next
    End Sub

    ''' <summary>
    ''' Loads names from a program file through EQUs, then refreshes the name column.
    ''' </summary>
    Private Sub ExtraeEquPrg(ByVal Archivo As String)
        EQUs.ExtraeEquPrg(Archivo)
        Equ2Grid()
    End Sub

    Private Sub cmdNewDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNewDir.Click
        Dim newD As String
        newD = InputBox("Dirección a monitorear", "Dirección", nmDir.Value.ToString)
        If newD = "" Then Exit Sub
        If Not IsNumeric(newD) Then Exit Sub
        ' Rounds down to the start of a 16-address block, e.g. 37 gives 32. Empty, non-numeric or
        ' out-of-range input is ignored.
        Dim D As Integer = (CInt(newD) \ 16) * 16
        If D < nmDir.Minimum Or D > nmDir.Maximum Then Exit Sub
        ' When the value changes, nmDir_ValueChanged also runs Equ2Grid and NewDirMNG.
        nmDir.Value = D
        Equ2Grid(D)
        NewDirMNG(D)
    End Sub

    Private Sub mnResetearMxMn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnResetearMxMn.Click
        ClearMxMn()
    End Sub

    ''' <summary>
    ''' Copies the address, name and extremes of all 16 rows. Rows that Data2Grid skips, such as row
    ''' 15, keep -32768 and 65535.
    ''' </summary>
    Private Sub mnVerMáximosYMínimos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnVerMáximosYMínimos.Click
        Dim fMM As New FormVerMxMn
        For I As Integer = 0 To 15
            With fMM.lstvMxMn
                .Items(I).Text = grdBlk.Rows(I).Cells(0).Value
                .Items(I).SubItems(1).Text = grdBlk.Rows(I).Cells(4).Value
                .Items(I).SubItems(2).Text = Mx(I)
                .Items(I).SubItems(3).Text = Mn(I)
            End With
        Next
        fMM.Show()
    End Sub

    Private Sub chkGrf_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkGrf.CheckedChanged
        ' Widens the form to show the graph. The interval is in milliseconds from a time in
        ' seconds. With a zero time the timer stays stopped and Data2Grid sets fAdq itself.
        If chkGrf.Checked Then
            Me.Width = 1024
            If nmTimeAdq.Value > 0 Then tmrAdq.Interval = nmTimeAdq.Value * 1000
            fAdq = True
            If nmTimeAdq.Value > 0 Then tmrAdq.Start()
            ZG1.PerformAutoScale()
        Else
            Width = 364
            ' Unchecking narrows the form back and stops acquisition.
            tmrAdq.Stop()
            fAdq = False
        End If
    End Sub

    ''' <summary>
    ''' Only .PRG files can be chosen. The folder and name picked are remembered as the start of the
    ''' next dialog.
    ''' </summary>
    Private Sub mnExtraerEQUs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnExtraerEQUs.Click
        Dim OpenFileDialog1 As New OpenFileDialog
        With OpenFileDialog1
            .CheckFileExists = True
            .CheckPathExists = True
            .FileName = EquNombre
            .InitialDirectory = EquRuta
            .Multiselect = False
            .Filter = "Programas SCD80 (*.PRG)|*.PRG"
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return
            ExtraeEquPrg(.FileName)
            Equ2Grid()
            EquRuta = IO.Path.GetDirectoryName(.FileName)
            EquNombre = IO.Path.GetFileName(.FileName)
        End With
    End Sub

    ''' <summary>
    ''' The new window's ID is one above the last one in the list, and the first ID is 0. DirBase
    ''' records the current base so that NewDirMNG can shift the window's address later.
    ''' </summary>
    Private Sub cmdMNG_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMNG.Click
        MNG = New FormMNG
        If MNGs.Count = 0 Then
            MNG.ID = 0
        Else
            MNG.ID = MNGs.Item(MNGs.Count - 1).ID + 1
        End If
        MNG.DirBase = nmDir.Value
        MNGs.Add(MNG)
        MNG.Show()
    End Sub

    Private Sub nmLnk_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmLnk.ValueChanged
        ' Shows the grid address of the row the graph follows.
        lbFLnk.Text = "(" & grdBlk.Rows(CInt(nmLnk.Value)).Cells(0).Value & ")"
    End Sub

    Private Sub cmdAutoEscala_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAutoEscala.Click
        ' The Y axis runs from 0 to the largest valid point, or 0 if none is larger. The X axis
        ' ends at nmMaxX.
        Dim Y As Single = 0
        For Each P As PointPair In CLst
            If P.IsInvalid Then Continue For
            If P.Y > Y Then Y = P.Y
        Next
        ZG1.GraphPane.YAxis.Scale.Max = Y
        ZG1.GraphPane.YAxis.Scale.MajorStepAuto = True
        ZG1.GraphPane.YAxis.Scale.MinorStepAuto = True
        ZG1.GraphPane.YAxis.Scale.Min = 0
        ZG1.GraphPane.XAxis.Scale.Max = nmMaxX.Value
    End Sub

    Private Sub CargarEQUToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CargarEQUToolStripMenuItem.Click
        ' Loads names through EQUs with two empty strings, then refreshes the name column.
        EQUs.CargaEQUs("", "")
        Equ2Grid()
    End Sub

    Private Sub SalvarEQUToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SalvarEQUToolStripMenuItem.Click
        EQUs.SalvaEQUs()
    End Sub

    Private Sub cmdBringtoFront_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBringtoFront.Click
        For I As Integer = 0 To MNGs.Count - 1
            Try
                MNGs(I).BringToFront()
            Catch ex As Exception

            End Try
        Next
    End Sub

    Private Sub mnCopiaEQUsAlPortapapeles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnCopiaEQUsAlPortapapeles.Click
        EQUs.EQUs_a_Portapapeles()
    End Sub

    Private Sub mnCopiaEQUsDesdeElPortapapeles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnCopiaEQUsDesdeElPortapapeles.Click
        EQUs.Portapapeles_a_EQUs()
        Equ2Grid()
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        EQUs = New ClassEQU
    End Sub

    Private Sub mnLLamarATodasOnTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnLLamarATodasOnTop.Click
        RaiseEvent CallOnTopAll()
    End Sub

    Private Sub cmdFav_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFav.Click
        ' Compares text and skips an address already listed, so each address appears once.
        If cbFav.Items.Count > 0 Then
            If cbFav.FindStringExact(nmDir.Value.ToString) >= 0 Then Exit Sub
            cbFav.Items.Add(nmDir.Value)
        Else
            cbFav.Items.Add(nmDir.Value)
        End If

    End Sub

    Private Sub cbFav_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFav.SelectedIndexChanged
        If cbFav.SelectedIndex < 0 Then Return
        ' Setting nmDir triggers nmDir_ValueChanged, which refreshes the title, names and child
        ' windows.
        nmDir.Value = cbFav.Items(cbFav.SelectedIndex)
    End Sub

    Private Sub cmdFavDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFavDel.Click
        If cbFav.SelectedIndex < 0 Then Exit Sub
        cbFav.Items.RemoveAt(cbFav.SelectedIndex)
    End Sub

    Private Sub cmdLLamarATodasOnTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLLamarATodasOnTop.Click
        mnLLamarATodasOnTop.PerformClick()
    End Sub

    Private Sub mnCopiarFavoritosAlPortapapeles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnCopiarFavoritosAlPortapapeles.Click
        ' Favorites are copied as one tab-separated line.
        If cbFav.Items.Count = 0 Then Exit Sub
        Dim aux As String = cbFav.Items.Item(0).ToString
        For I As Integer = 1 To cbFav.Items.Count - 1
            aux += vbTab & cbFav.Items.Item(I).ToString
        Next
        Clipboard.SetText(aux, TextDataFormat.Text)
    End Sub

    Private Sub mnTomarFavoritosDesdePortapapeles_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnTomarFavoritosDesdePortapapeles.Click
        Dim aux As String = ""
        aux = Clipboard.GetText(TextDataFormat.Text)
        ' Non-numeric pieces are skipped, and the others are trimmed. A piece is added only if no
        ' item has the same text.
        Dim a() As String = Split(aux, vbTab)
        If a.Length <= 0 Then Exit Sub
        Dim flag As Boolean
        For I As Integer = 0 To a.Length - 1
            flag = False
            If Not IsNumeric(a(I)) Then Continue For
            a(I) = a(I).Trim
            For J As Integer = 0 To cbFav.Items.Count - 1
                If a(I) = cbFav.Items.Item(J).ToString Then
                    flag = True
                    Exit For
                End If
            Next
            If Not flag Then
                cbFav.Items.Add(a(I))
            End If
        Next

    End Sub

    Private Sub tmrAdq_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrAdq.Elapsed
        ' Only raises the flag; Data2Grid clears it when it plots.
        fAdq = True
    End Sub

    Private Sub nmTimeAdq_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmTimeAdq.ValueChanged
        ' Exits while tmrAdq does not exist yet. A zero time stops the timer and lets every block
        ' plot.
        If IsNothing(tmrAdq) Then Exit Sub
        If nmTimeAdq.Value = 0 Then
            fAdq = True
            tmrAdq.Stop()
        Else
            tmrAdq.Interval = nmTimeAdq.Value * 1000
            If chkGrf.Checked Then tmrAdq.Start()
        End If

    End Sub

    Private Sub nmMaxX_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nmMaxX.ValueChanged
        ' Grows CLst with zero points at the next X values, or removes points from its end. From
        ' 60 points down to 50, the loop runs from 60 to 51 and removes 10.
        If IsNothing(CLst) Then Exit Sub
        Dim O As Integer = CLst.Count
        If nmMaxX.Value > O Then
            For I As Integer = O To nmMaxX.Value - 1
                CLst.Add(CDbl(I), 0)
            Next
        ElseIf nmMaxX.Value < O Then
            For I As Integer = O To nmMaxX.Value + 1 Step -1
                CLst.RemoveAt(CLst.Count - 1)
            Next
        End If
        ' gX wraps to 0 if it now points past the end.
        If gX >= CLst.Count Then gX = 0
        ZG1.GraphPane.XAxis.Scale.Max = CLst.Count
    End Sub

    Private Sub chkOnTop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOnTop.CheckedChanged
        TopMost = chkOnTop.Checked
    End Sub

    Private Sub mnBorrarFavoritos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnBorrarFavoritos.Click
        cbFav.Items.Clear()
        cbFav.Text = ""
    End Sub

    Private Sub mnPrincipalOnTop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnPrincipalOnTop.Click
        RaiseEvent MainOnTop()
    End Sub


    Private Sub cmdDirUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDirUp.Click
        ' Moves by one block of 16 and only within the range of nmDir.
        If nmDir.Value + 16 > nmDir.Maximum Then Exit Sub
        nmDir.Value += 16
    End Sub

    Private Sub cmdDirDw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDirDw.Click
        If nmDir.Value - 16 < nmDir.Minimum Then Exit Sub
        nmDir.Value -= 16
    End Sub

End Class
