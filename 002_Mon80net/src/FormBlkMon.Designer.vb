<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBlkMon
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBlkMon))
        Me.nmDir = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cbCom = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.cbBaudios = New System.Windows.Forms.ComboBox
        Me.opA = New System.Windows.Forms.RadioButton
        Me.opB = New System.Windows.Forms.RadioButton
        Me.Label5 = New System.Windows.Forms.Label
        Me.nmIdPLC = New System.Windows.Forms.NumericUpDown
        Me.lbId = New System.Windows.Forms.Label
        Me.chkHexByte = New System.Windows.Forms.CheckBox
        Me.chkHexWord = New System.Windows.Forms.CheckBox
        Me.chkUnsigned = New System.Windows.Forms.CheckBox
        Me.chkPar = New System.Windows.Forms.CheckBox
        Me.grdBlk = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cmdNewDir = New System.Windows.Forms.Button
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.MaxMinToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnVerMáximosYMínimos = New System.Windows.Forms.ToolStripMenuItem
        Me.mnResetearMxMn = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.FuncionesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnExtraerEQUs = New System.Windows.Forms.ToolStripMenuItem
        Me.CargarEQUToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SalvarEQUToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnCopiarEQUsDe = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnCopiaEQUsAlPortapapeles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnCopiaEQUsDesdeElPortapapeles = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnCopiarFavoritosAlPortapapeles = New System.Windows.Forms.ToolStripMenuItem
        Me.mnTomarFavoritosDesdePortapapeles = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnLLamarATodasOnTop = New System.Windows.Forms.ToolStripMenuItem
        Me.mnPrincipalOnTop = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.mnBorrarFavoritos = New System.Windows.Forms.ToolStripMenuItem
        Me.chkPausa = New System.Windows.Forms.CheckBox
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.chkGrf = New System.Windows.Forms.CheckBox
        Me.ZG1 = New ZedGraph.ZedGraphControl
        Me.cmdMNG = New System.Windows.Forms.Button
        Me.nmLnk = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.lbFLnk = New System.Windows.Forms.Label
        Me.cmdAutoEscala = New System.Windows.Forms.Button
        Me.cmdBringtoFront = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdFav = New System.Windows.Forms.Button
        Me.cmdFavDel = New System.Windows.Forms.Button
        Me.cmdLLamarATodasOnTop = New System.Windows.Forms.Button
        Me.chkOnTop = New System.Windows.Forms.CheckBox
        Me.nmTimeAdq = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.cbFav = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.nmMaxX = New System.Windows.Forms.NumericUpDown
        Me.cmdDirDw = New System.Windows.Forms.Button
        Me.cmdDirUp = New System.Windows.Forms.Button
        CType(Me.nmDir, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmIdPLC, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdBlk, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.nmLnk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmTimeAdq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nmMaxX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nmDir
        '
        Me.nmDir.Increment = New Decimal(New Integer() {16, 0, 0, 0})
        Me.nmDir.Location = New System.Drawing.Point(67, 334)
        Me.nmDir.Maximum = New Decimal(New Integer() {8000, 0, 0, 0})
        Me.nmDir.Name = "nmDir"
        Me.nmDir.ReadOnly = True
        Me.nmDir.Size = New System.Drawing.Size(74, 20)
        Me.nmDir.TabIndex = 1
        Me.nmDir.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 336)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Dirección"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 363)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "COM"
        '
        'cbCom
        '
        Me.cbCom.FormattingEnabled = True
        Me.cbCom.Location = New System.Drawing.Point(67, 360)
        Me.cbCom.Name = "cbCom"
        Me.cbCom.Size = New System.Drawing.Size(74, 21)
        Me.cbCom.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 424)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(61, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Puerto PLC"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 390)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Baudios"
        '
        'cbBaudios
        '
        Me.cbBaudios.FormattingEnabled = True
        Me.cbBaudios.Location = New System.Drawing.Point(67, 387)
        Me.cbBaudios.Name = "cbBaudios"
        Me.cbBaudios.Size = New System.Drawing.Size(74, 21)
        Me.cbBaudios.TabIndex = 7
        '
        'opA
        '
        Me.opA.AutoSize = True
        Me.opA.Location = New System.Drawing.Point(76, 422)
        Me.opA.Name = "opA"
        Me.opA.Size = New System.Drawing.Size(32, 17)
        Me.opA.TabIndex = 8
        Me.opA.TabStop = True
        Me.opA.Text = "A"
        Me.opA.UseVisualStyleBackColor = True
        '
        'opB
        '
        Me.opB.AutoSize = True
        Me.opB.Location = New System.Drawing.Point(116, 422)
        Me.opB.Name = "opB"
        Me.opB.Size = New System.Drawing.Size(32, 17)
        Me.opB.TabIndex = 9
        Me.opB.TabStop = True
        Me.opB.Text = "B"
        Me.opB.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(189, 338)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "Id PLC"
        '
        'nmIdPLC
        '
        Me.nmIdPLC.Location = New System.Drawing.Point(233, 336)
        Me.nmIdPLC.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.nmIdPLC.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nmIdPLC.Name = "nmIdPLC"
        Me.nmIdPLC.Size = New System.Drawing.Size(50, 20)
        Me.nmIdPLC.TabIndex = 10
        Me.nmIdPLC.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nmIdPLC.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbId
        '
        Me.lbId.AutoSize = True
        Me.lbId.Location = New System.Drawing.Point(4, 446)
        Me.lbId.Name = "lbId"
        Me.lbId.Size = New System.Drawing.Size(24, 13)
        Me.lbId.TabIndex = 12
        Me.lbId.Text = "lbId"
        '
        'chkHexByte
        '
        Me.chkHexByte.AutoSize = True
        Me.chkHexByte.Location = New System.Drawing.Point(99, 312)
        Me.chkHexByte.Name = "chkHexByte"
        Me.chkHexByte.Size = New System.Drawing.Size(45, 17)
        Me.chkHexByte.TabIndex = 13
        Me.chkHexByte.Text = "Hex"
        Me.ToolTip1.SetToolTip(Me.chkHexByte, "Muestra columna ""Byte"" en hexadecimal")
        Me.chkHexByte.UseVisualStyleBackColor = True
        '
        'chkHexWord
        '
        Me.chkHexWord.AutoSize = True
        Me.chkHexWord.Location = New System.Drawing.Point(148, 312)
        Me.chkHexWord.Name = "chkHexWord"
        Me.chkHexWord.Size = New System.Drawing.Size(45, 17)
        Me.chkHexWord.TabIndex = 14
        Me.chkHexWord.Text = "Hex"
        Me.ToolTip1.SetToolTip(Me.chkHexWord, "Muestra columna ""Word"" en hexadecimal")
        Me.chkHexWord.UseVisualStyleBackColor = True
        '
        'chkUnsigned
        '
        Me.chkUnsigned.AutoSize = True
        Me.chkUnsigned.Location = New System.Drawing.Point(195, 312)
        Me.chkUnsigned.Name = "chkUnsigned"
        Me.chkUnsigned.Size = New System.Drawing.Size(47, 17)
        Me.chkUnsigned.TabIndex = 15
        Me.chkUnsigned.Text = "UnS"
        Me.ToolTip1.SetToolTip(Me.chkUnsigned, "Muestra datos sin signo")
        Me.chkUnsigned.UseVisualStyleBackColor = True
        '
        'chkPar
        '
        Me.chkPar.AutoSize = True
        Me.chkPar.Location = New System.Drawing.Point(243, 312)
        Me.chkPar.Name = "chkPar"
        Me.chkPar.Size = New System.Drawing.Size(53, 17)
        Me.chkPar.TabIndex = 16
        Me.chkPar.Text = "Pares"
        Me.ToolTip1.SetToolTip(Me.chkPar, "Solo muestra datos de las direcciones pares")
        Me.chkPar.UseVisualStyleBackColor = True
        '
        'grdBlk
        '
        Me.grdBlk.AllowUserToAddRows = False
        Me.grdBlk.AllowUserToDeleteRows = False
        Me.grdBlk.AllowUserToResizeColumns = False
        Me.grdBlk.AllowUserToResizeRows = False
        Me.grdBlk.BackgroundColor = System.Drawing.SystemColors.Control
        Me.grdBlk.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdBlk.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4, Me.Column5})
        Me.grdBlk.Location = New System.Drawing.Point(12, 27)
        Me.grdBlk.MultiSelect = False
        Me.grdBlk.Name = "grdBlk"
        Me.grdBlk.RowHeadersWidth = 10
        Me.grdBlk.RowTemplate.Height = 16
        Me.grdBlk.Size = New System.Drawing.Size(334, 279)
        Me.grdBlk.TabIndex = 17
        '
        'Column1
        '
        Me.Column1.Frozen = True
        Me.Column1.HeaderText = "Dir"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 40
        '
        'Column2
        '
        Me.Column2.Frozen = True
        Me.Column2.HeaderText = "Bit"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 30
        '
        'Column3
        '
        Me.Column3.Frozen = True
        Me.Column3.HeaderText = "Byte"
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 40
        '
        'Column4
        '
        Me.Column4.Frozen = True
        Me.Column4.HeaderText = "Word"
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 60
        '
        'Column5
        '
        Me.Column5.Frozen = True
        Me.Column5.HeaderText = "EQU"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 150
        '
        'cmdNewDir
        '
        Me.cmdNewDir.Location = New System.Drawing.Point(148, 333)
        Me.cmdNewDir.Name = "cmdNewDir"
        Me.cmdNewDir.Size = New System.Drawing.Size(28, 21)
        Me.cmdNewDir.TabIndex = 18
        Me.cmdNewDir.Text = "..."
        Me.ToolTip1.SetToolTip(Me.cmdNewDir, "Cambiar dirección a monitorear")
        Me.cmdNewDir.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MaxMinToolStripMenuItem, Me.FuncionesToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1018, 24)
        Me.MenuStrip1.TabIndex = 19
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MaxMinToolStripMenuItem
        '
        Me.MaxMinToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnVerMáximosYMínimos, Me.mnResetearMxMn, Me.ToolStripSeparator1})
        Me.MaxMinToolStripMenuItem.Name = "MaxMinToolStripMenuItem"
        Me.MaxMinToolStripMenuItem.Size = New System.Drawing.Size(68, 20)
        Me.MaxMinToolStripMenuItem.Text = "Max & Min"
        '
        'mnVerMáximosYMínimos
        '
        Me.mnVerMáximosYMínimos.Name = "mnVerMáximosYMínimos"
        Me.mnVerMáximosYMínimos.Size = New System.Drawing.Size(209, 22)
        Me.mnVerMáximosYMínimos.Text = "Ver máximos y mínimos"
        '
        'mnResetearMxMn
        '
        Me.mnResetearMxMn.Name = "mnResetearMxMn"
        Me.mnResetearMxMn.Size = New System.Drawing.Size(209, 22)
        Me.mnResetearMxMn.Text = "Resetear"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(206, 6)
        '
        'FuncionesToolStripMenuItem
        '
        Me.FuncionesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnExtraerEQUs, Me.CargarEQUToolStripMenuItem, Me.SalvarEQUToolStripMenuItem, Me.mnCopiarEQUsDe, Me.ToolStripSeparator2, Me.mnCopiaEQUsAlPortapapeles, Me.mnCopiaEQUsDesdeElPortapapeles, Me.ToolStripSeparator3, Me.mnCopiarFavoritosAlPortapapeles, Me.mnTomarFavoritosDesdePortapapeles, Me.ToolStripSeparator4, Me.mnLLamarATodasOnTop, Me.mnPrincipalOnTop, Me.ToolStripSeparator5, Me.mnBorrarFavoritos})
        Me.FuncionesToolStripMenuItem.Name = "FuncionesToolStripMenuItem"
        Me.FuncionesToolStripMenuItem.Size = New System.Drawing.Size(73, 20)
        Me.FuncionesToolStripMenuItem.Text = "Funciones"
        '
        'mnExtraerEQUs
        '
        Me.mnExtraerEQUs.Name = "mnExtraerEQUs"
        Me.mnExtraerEQUs.Size = New System.Drawing.Size(271, 22)
        Me.mnExtraerEQUs.Text = "Extraer EQUs de programa"
        '
        'CargarEQUToolStripMenuItem
        '
        Me.CargarEQUToolStripMenuItem.Name = "CargarEQUToolStripMenuItem"
        Me.CargarEQUToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.CargarEQUToolStripMenuItem.Text = "Cargar EQU"
        '
        'SalvarEQUToolStripMenuItem
        '
        Me.SalvarEQUToolStripMenuItem.Name = "SalvarEQUToolStripMenuItem"
        Me.SalvarEQUToolStripMenuItem.Size = New System.Drawing.Size(271, 22)
        Me.SalvarEQUToolStripMenuItem.Text = "Salvar EQU"
        '
        'mnCopiarEQUsDe
        '
        Me.mnCopiarEQUsDe.Enabled = False
        Me.mnCopiarEQUsDe.Name = "mnCopiarEQUsDe"
        Me.mnCopiarEQUsDe.Size = New System.Drawing.Size(271, 22)
        Me.mnCopiarEQUsDe.Text = "Copiar EQUs de..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(268, 6)
        '
        'mnCopiaEQUsAlPortapapeles
        '
        Me.mnCopiaEQUsAlPortapapeles.Name = "mnCopiaEQUsAlPortapapeles"
        Me.mnCopiaEQUsAlPortapapeles.Size = New System.Drawing.Size(271, 22)
        Me.mnCopiaEQUsAlPortapapeles.Text = "Copia EQUs al portapapeles"
        '
        'mnCopiaEQUsDesdeElPortapapeles
        '
        Me.mnCopiaEQUsDesdeElPortapapeles.Name = "mnCopiaEQUsDesdeElPortapapeles"
        Me.mnCopiaEQUsDesdeElPortapapeles.Size = New System.Drawing.Size(271, 22)
        Me.mnCopiaEQUsDesdeElPortapapeles.Text = "Tomar EQUs desde el portapapeles"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(268, 6)
        '
        'mnCopiarFavoritosAlPortapapeles
        '
        Me.mnCopiarFavoritosAlPortapapeles.Name = "mnCopiarFavoritosAlPortapapeles"
        Me.mnCopiarFavoritosAlPortapapeles.Size = New System.Drawing.Size(271, 22)
        Me.mnCopiarFavoritosAlPortapapeles.Text = "Copiar favoritos al portapapeles"
        '
        'mnTomarFavoritosDesdePortapapeles
        '
        Me.mnTomarFavoritosDesdePortapapeles.Name = "mnTomarFavoritosDesdePortapapeles"
        Me.mnTomarFavoritosDesdePortapapeles.Size = New System.Drawing.Size(271, 22)
        Me.mnTomarFavoritosDesdePortapapeles.Text = "Tomar favoritos desde portapapeles"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(268, 6)
        '
        'mnLLamarATodasOnTop
        '
        Me.mnLLamarATodasOnTop.Image = CType(resources.GetObject("mnLLamarATodasOnTop.Image"), System.Drawing.Image)
        Me.mnLLamarATodasOnTop.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.mnLLamarATodasOnTop.Name = "mnLLamarATodasOnTop"
        Me.mnLLamarATodasOnTop.Size = New System.Drawing.Size(271, 22)
        Me.mnLLamarATodasOnTop.Text = "LLamar a todas OnTop"
        '
        'mnPrincipalOnTop
        '
        Me.mnPrincipalOnTop.Name = "mnPrincipalOnTop"
        Me.mnPrincipalOnTop.Size = New System.Drawing.Size(271, 22)
        Me.mnPrincipalOnTop.Text = "Principal OnTop"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(268, 6)
        '
        'mnBorrarFavoritos
        '
        Me.mnBorrarFavoritos.Name = "mnBorrarFavoritos"
        Me.mnBorrarFavoritos.Size = New System.Drawing.Size(271, 22)
        Me.mnBorrarFavoritos.Text = "Borrar favoritos"
        '
        'chkPausa
        '
        Me.chkPausa.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPausa.ImageKey = "Breakpoint.bmp"
        Me.chkPausa.ImageList = Me.ImageList1
        Me.chkPausa.Location = New System.Drawing.Point(191, 410)
        Me.chkPausa.Name = "chkPausa"
        Me.chkPausa.Size = New System.Drawing.Size(27, 29)
        Me.chkPausa.TabIndex = 20
        Me.ToolTip1.SetToolTip(Me.chkPausa, "Pausar la comunicación")
        Me.chkPausa.UseVisualStyleBackColor = True
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "Breakpoint.bmp")
        Me.ImageList1.Images.SetKeyName(1, "DataContainer_MoveNext.bmp")
        Me.ImageList1.Images.SetKeyName(2, "Pause.bmp")
        Me.ImageList1.Images.SetKeyName(3, "Stop.bmp")
        Me.ImageList1.Images.SetKeyName(4, "Curvas.bmp")
        Me.ImageList1.Images.SetKeyName(5, "PrintPreviewDialog.bmp")
        Me.ImageList1.Images.SetKeyName(6, "ShowRuler.bmp")
        Me.ImageList1.Images.SetKeyName(7, "CascadeWindows.bmp")
        Me.ImageList1.Images.SetKeyName(8, "Collapsed.bmp")
        Me.ImageList1.Images.SetKeyName(9, "VSObject_Constant.bmp")
        Me.ImageList1.Images.SetKeyName(10, "Expanded.bmp")
        Me.ImageList1.Images.SetKeyName(11, "BringToFront.bmp")
        Me.ImageList1.Images.SetKeyName(12, "Pushpin.bmp")
        '
        'chkGrf
        '
        Me.chkGrf.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkGrf.ImageKey = "Curvas.bmp"
        Me.chkGrf.ImageList = Me.ImageList1
        Me.chkGrf.Location = New System.Drawing.Point(323, 410)
        Me.chkGrf.Name = "chkGrf"
        Me.chkGrf.Size = New System.Drawing.Size(27, 29)
        Me.chkGrf.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.chkGrf, "Gráfica de un valor a elección")
        Me.chkGrf.UseVisualStyleBackColor = True
        '
        'ZG1
        '
        Me.ZG1.EditModifierKeys = System.Windows.Forms.Keys.None
        Me.ZG1.IsEnableSelection = True
        Me.ZG1.IsShowCursorValues = True
        Me.ZG1.IsShowPointValues = True
        Me.ZG1.IsShowVScrollBar = True
        Me.ZG1.IsZoomOnMouseCenter = True
        Me.ZG1.Location = New System.Drawing.Point(376, 27)
        Me.ZG1.Name = "ZG1"
        Me.ZG1.ScrollGrace = 0
        Me.ZG1.ScrollMaxX = 0
        Me.ZG1.ScrollMaxY = 0
        Me.ZG1.ScrollMaxY2 = 0
        Me.ZG1.ScrollMinX = 0
        Me.ZG1.ScrollMinY = 0
        Me.ZG1.ScrollMinY2 = 0
        Me.ZG1.Size = New System.Drawing.Size(630, 387)
        Me.ZG1.TabIndex = 22
        '
        'cmdMNG
        '
        Me.cmdMNG.ImageKey = "PrintPreviewDialog.bmp"
        Me.cmdMNG.ImageList = Me.ImageList1
        Me.cmdMNG.Location = New System.Drawing.Point(257, 410)
        Me.cmdMNG.Name = "cmdMNG"
        Me.cmdMNG.Size = New System.Drawing.Size(27, 29)
        Me.cmdMNG.TabIndex = 23
        Me.ToolTip1.SetToolTip(Me.cmdMNG, "Nuevo display de números grandes")
        Me.cmdMNG.UseVisualStyleBackColor = True
        '
        'nmLnk
        '
        Me.nmLnk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nmLnk.Location = New System.Drawing.Point(473, 420)
        Me.nmLnk.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.nmLnk.Name = "nmLnk"
        Me.nmLnk.Size = New System.Drawing.Size(50, 22)
        Me.nmLnk.TabIndex = 24
        Me.nmLnk.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.nmLnk, "Elección del valor a graficar")
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(373, 422)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 16)
        Me.Label6.TabIndex = 25
        Me.Label6.Text = "Fila vinculada:"
        '
        'lbFLnk
        '
        Me.lbFLnk.AutoSize = True
        Me.lbFLnk.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbFLnk.Location = New System.Drawing.Point(538, 422)
        Me.lbFLnk.Name = "lbFLnk"
        Me.lbFLnk.Size = New System.Drawing.Size(16, 16)
        Me.lbFLnk.TabIndex = 26
        Me.lbFLnk.Text = "()"
        '
        'cmdAutoEscala
        '
        Me.cmdAutoEscala.ImageKey = "ShowRuler.bmp"
        Me.cmdAutoEscala.ImageList = Me.ImageList1
        Me.cmdAutoEscala.Location = New System.Drawing.Point(964, 420)
        Me.cmdAutoEscala.Name = "cmdAutoEscala"
        Me.cmdAutoEscala.Size = New System.Drawing.Size(27, 29)
        Me.cmdAutoEscala.TabIndex = 27
        Me.cmdAutoEscala.UseVisualStyleBackColor = True
        '
        'cmdBringtoFront
        '
        Me.cmdBringtoFront.ImageKey = "CascadeWindows.bmp"
        Me.cmdBringtoFront.ImageList = Me.ImageList1
        Me.cmdBringtoFront.Location = New System.Drawing.Point(224, 410)
        Me.cmdBringtoFront.Name = "cmdBringtoFront"
        Me.cmdBringtoFront.Size = New System.Drawing.Size(27, 29)
        Me.cmdBringtoFront.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.cmdBringtoFront, "Pone al frente los displays de números grandes ")
        Me.cmdBringtoFront.UseVisualStyleBackColor = True
        '
        'cmdFav
        '
        Me.cmdFav.ImageKey = "Collapsed.bmp"
        Me.cmdFav.ImageList = Me.ImageList1
        Me.cmdFav.Location = New System.Drawing.Point(293, 360)
        Me.cmdFav.Name = "cmdFav"
        Me.cmdFav.Size = New System.Drawing.Size(27, 21)
        Me.cmdFav.TabIndex = 31
        Me.ToolTip1.SetToolTip(Me.cmdFav, "Nuevo display de números grandes")
        Me.cmdFav.UseVisualStyleBackColor = True
        '
        'cmdFavDel
        '
        Me.cmdFavDel.ImageKey = "Expanded.bmp"
        Me.cmdFavDel.ImageList = Me.ImageList1
        Me.cmdFavDel.Location = New System.Drawing.Point(319, 360)
        Me.cmdFavDel.Name = "cmdFavDel"
        Me.cmdFavDel.Size = New System.Drawing.Size(27, 21)
        Me.cmdFavDel.TabIndex = 32
        Me.ToolTip1.SetToolTip(Me.cmdFavDel, "Nuevo display de números grandes")
        Me.cmdFavDel.UseVisualStyleBackColor = True
        '
        'cmdLLamarATodasOnTop
        '
        Me.cmdLLamarATodasOnTop.ImageKey = "BringToFront.bmp"
        Me.cmdLLamarATodasOnTop.ImageList = Me.ImageList1
        Me.cmdLLamarATodasOnTop.Location = New System.Drawing.Point(154, 410)
        Me.cmdLLamarATodasOnTop.Name = "cmdLLamarATodasOnTop"
        Me.cmdLLamarATodasOnTop.Size = New System.Drawing.Size(27, 29)
        Me.cmdLLamarATodasOnTop.TabIndex = 33
        Me.ToolTip1.SetToolTip(Me.cmdLLamarATodasOnTop, "Pone al frente todas las ventanas monitor")
        Me.cmdLLamarATodasOnTop.UseVisualStyleBackColor = True
        '
        'chkOnTop
        '
        Me.chkOnTop.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkOnTop.ImageKey = "Pushpin.bmp"
        Me.chkOnTop.ImageList = Me.ImageList1
        Me.chkOnTop.Location = New System.Drawing.Point(290, 410)
        Me.chkOnTop.Name = "chkOnTop"
        Me.chkOnTop.Size = New System.Drawing.Size(27, 29)
        Me.chkOnTop.TabIndex = 38
        Me.ToolTip1.SetToolTip(Me.chkOnTop, "Gráfica de un valor a elección")
        Me.chkOnTop.UseVisualStyleBackColor = True
        '
        'nmTimeAdq
        '
        Me.nmTimeAdq.DecimalPlaces = 1
        Me.nmTimeAdq.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nmTimeAdq.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nmTimeAdq.Location = New System.Drawing.Point(867, 420)
        Me.nmTimeAdq.Maximum = New Decimal(New Integer() {86400, 0, 0, 0})
        Me.nmTimeAdq.Name = "nmTimeAdq"
        Me.nmTimeAdq.Size = New System.Drawing.Size(91, 22)
        Me.nmTimeAdq.TabIndex = 34
        Me.nmTimeAdq.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nmTimeAdq.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(199, 363)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(28, 13)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Fav."
        '
        'cbFav
        '
        Me.cbFav.FormattingEnabled = True
        Me.cbFav.Location = New System.Drawing.Point(233, 360)
        Me.cbFav.Name = "cbFav"
        Me.cbFav.Size = New System.Drawing.Size(60, 21)
        Me.cbFav.Sorted = True
        Me.cbFav.TabIndex = 30
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(772, 422)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(89, 16)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Intervalo adq."
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(627, 422)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(47, 16)
        Me.Label9.TabIndex = 37
        Me.Label9.Text = "Máx. X"
        '
        'nmMaxX
        '
        Me.nmMaxX.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nmMaxX.Location = New System.Drawing.Point(680, 420)
        Me.nmMaxX.Maximum = New Decimal(New Integer() {7200, 0, 0, 0})
        Me.nmMaxX.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nmMaxX.Name = "nmMaxX"
        Me.nmMaxX.Size = New System.Drawing.Size(71, 22)
        Me.nmMaxX.TabIndex = 36
        Me.nmMaxX.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.nmMaxX.Value = New Decimal(New Integer() {60, 0, 0, 0})
        '
        'cmdDirDw
        '
        Me.cmdDirDw.ImageKey = "Expanded.bmp"
        Me.cmdDirDw.ImageList = Me.ImageList1
        Me.cmdDirDw.Location = New System.Drawing.Point(38, 312)
        Me.cmdDirDw.Name = "cmdDirDw"
        Me.cmdDirDw.Size = New System.Drawing.Size(27, 21)
        Me.cmdDirDw.TabIndex = 40
        Me.ToolTip1.SetToolTip(Me.cmdDirDw, "Nuevo display de números grandes")
        Me.cmdDirDw.UseVisualStyleBackColor = True
        '
        'cmdDirUp
        '
        Me.cmdDirUp.ImageKey = "Collapsed.bmp"
        Me.cmdDirUp.ImageList = Me.ImageList1
        Me.cmdDirUp.Location = New System.Drawing.Point(12, 312)
        Me.cmdDirUp.Name = "cmdDirUp"
        Me.cmdDirUp.Size = New System.Drawing.Size(27, 21)
        Me.cmdDirUp.TabIndex = 39
        Me.ToolTip1.SetToolTip(Me.cmdDirUp, "Nuevo display de números grandes")
        Me.cmdDirUp.UseVisualStyleBackColor = True
        '
        'FormBlkMon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1018, 464)
        Me.Controls.Add(Me.cmdDirDw)
        Me.Controls.Add(Me.cmdDirUp)
        Me.Controls.Add(Me.chkOnTop)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.nmMaxX)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.nmTimeAdq)
        Me.Controls.Add(Me.cmdLLamarATodasOnTop)
        Me.Controls.Add(Me.cmdFavDel)
        Me.Controls.Add(Me.cmdFav)
        Me.Controls.Add(Me.cbFav)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.cmdBringtoFront)
        Me.Controls.Add(Me.cmdAutoEscala)
        Me.Controls.Add(Me.lbFLnk)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.nmLnk)
        Me.Controls.Add(Me.cmdMNG)
        Me.Controls.Add(Me.ZG1)
        Me.Controls.Add(Me.chkGrf)
        Me.Controls.Add(Me.chkPausa)
        Me.Controls.Add(Me.cmdNewDir)
        Me.Controls.Add(Me.grdBlk)
        Me.Controls.Add(Me.chkPar)
        Me.Controls.Add(Me.chkUnsigned)
        Me.Controls.Add(Me.chkHexWord)
        Me.Controls.Add(Me.chkHexByte)
        Me.Controls.Add(Me.lbId)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.nmIdPLC)
        Me.Controls.Add(Me.opB)
        Me.Controls.Add(Me.opA)
        Me.Controls.Add(Me.cbBaudios)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cbCom)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.nmDir)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "FormBlkMon"
        Me.Text = "FormBlkMon"
        CType(Me.nmDir, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmIdPLC, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdBlk, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.nmLnk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmTimeAdq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nmMaxX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents nmDir As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbCom As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cbBaudios As System.Windows.Forms.ComboBox
    Friend WithEvents opA As System.Windows.Forms.RadioButton
    Friend WithEvents opB As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents nmIdPLC As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbId As System.Windows.Forms.Label
    Friend WithEvents chkHexByte As System.Windows.Forms.CheckBox
    Friend WithEvents chkHexWord As System.Windows.Forms.CheckBox
    Friend WithEvents chkUnsigned As System.Windows.Forms.CheckBox
    Friend WithEvents chkPar As System.Windows.Forms.CheckBox
    Friend WithEvents grdBlk As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdNewDir As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MaxMinToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnVerMáximosYMínimos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnResetearMxMn As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents chkPausa As System.Windows.Forms.CheckBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents chkGrf As System.Windows.Forms.CheckBox
    Friend WithEvents ZG1 As ZedGraph.ZedGraphControl
    Friend WithEvents FuncionesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnExtraerEQUs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CargarEQUToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalvarEQUToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdMNG As System.Windows.Forms.Button
    Friend WithEvents nmLnk As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbFLnk As System.Windows.Forms.Label
    Friend WithEvents cmdAutoEscala As System.Windows.Forms.Button
    Friend WithEvents cmdBringtoFront As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents mnCopiarEQUsDe As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnCopiaEQUsAlPortapapeles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnCopiaEQUsDesdeElPortapapeles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnLLamarATodasOnTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbFav As System.Windows.Forms.ComboBox
    Friend WithEvents cmdFav As System.Windows.Forms.Button
    Friend WithEvents cmdFavDel As System.Windows.Forms.Button
    Friend WithEvents cmdLLamarATodasOnTop As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnCopiarFavoritosAlPortapapeles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnTomarFavoritosDesdePortapapeles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents nmTimeAdq As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents nmMaxX As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnBorrarFavoritos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnPrincipalOnTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdDirDw As System.Windows.Forms.Button
    Friend WithEvents cmdDirUp As System.Windows.Forms.Button
End Class
