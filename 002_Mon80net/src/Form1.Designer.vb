<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
    Me.cmdNewMon = New System.Windows.Forms.Button()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.lstPorts = New System.Windows.Forms.ListBox()
    Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
    Me.lbMsg = New System.Windows.Forms.ToolStripStatusLabel()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me.lbNMon = New System.Windows.Forms.Label()
    Me.tbMotor = New System.Windows.Forms.TrackBar()
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.cmdBringtoFront = New System.Windows.Forms.Button()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me.llbExtraeEQU = New System.Windows.Forms.LinkLabel()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.chkCopyFav = New System.Windows.Forms.CheckBox()
    Me.llbExtraeEQUyFav = New System.Windows.Forms.LinkLabel()
    Me.llbSaveEQUs = New System.Windows.Forms.LinkLabel()
    Me.llbLoadEQUs = New System.Windows.Forms.LinkLabel()
    Me.chkCopyEQUs = New System.Windows.Forms.CheckBox()
    Me.lbVer = New System.Windows.Forms.Label()
    Me.lbPerInt = New System.Windows.Forms.Label()
    Me.tmrMotor = New System.Windows.Forms.Timer(Me.components)
    Me.GroupBox1.SuspendLayout()
    Me.StatusStrip1.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    CType(Me.tbMotor, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox3.SuspendLayout()
    Me.SuspendLayout()
    '
    'cmdNewMon
    '
    Me.cmdNewMon.Location = New System.Drawing.Point(381, 12)
    Me.cmdNewMon.Name = "cmdNewMon"
    Me.cmdNewMon.Size = New System.Drawing.Size(99, 32)
    Me.cmdNewMon.TabIndex = 0
    Me.cmdNewMon.Text = "Nuevo monitor"
    Me.ToolTip1.SetToolTip(Me.cmdNewMon, "Nueva ventana monitor")
    Me.cmdNewMon.UseVisualStyleBackColor = True
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.lstPorts)
    Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(98, 323)
    Me.GroupBox1.TabIndex = 1
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = "Puertos disponibles"
    '
    'lstPorts
    '
    Me.lstPorts.FormattingEnabled = True
    Me.lstPorts.Location = New System.Drawing.Point(6, 40)
    Me.lstPorts.Name = "lstPorts"
    Me.lstPorts.Size = New System.Drawing.Size(86, 277)
    Me.lstPorts.Sorted = True
    Me.lstPorts.TabIndex = 2
    Me.ToolTip1.SetToolTip(Me.lstPorts, "Puertos serie disponibles")
    '
    'StatusStrip1
    '
    Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbMsg})
    Me.StatusStrip1.Location = New System.Drawing.Point(0, 338)
    Me.StatusStrip1.Name = "StatusStrip1"
    Me.StatusStrip1.Size = New System.Drawing.Size(492, 22)
    Me.StatusStrip1.TabIndex = 2
    Me.StatusStrip1.Text = "StatusStrip1"
    '
    'lbMsg
    '
    Me.lbMsg.Name = "lbMsg"
    Me.lbMsg.Size = New System.Drawing.Size(12, 17)
    Me.lbMsg.Text = "-"
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Location = New System.Drawing.Point(69, 42)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(10, 13)
    Me.Label1.TabIndex = 3
    Me.Label1.Text = "-"
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(6, 16)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(56, 13)
    Me.Label2.TabIndex = 4
    Me.Label2.Text = "Monitores:"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.lbNMon)
    Me.GroupBox2.Controls.Add(Me.Label2)
    Me.GroupBox2.Controls.Add(Me.Label1)
    Me.GroupBox2.Location = New System.Drawing.Point(116, 247)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(112, 88)
    Me.GroupBox2.TabIndex = 5
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Debug"
    '
    'lbNMon
    '
    Me.lbNMon.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lbNMon.Location = New System.Drawing.Point(68, 15)
    Me.lbNMon.Name = "lbNMon"
    Me.lbNMon.Size = New System.Drawing.Size(38, 18)
    Me.lbNMon.TabIndex = 5
    Me.lbNMon.Text = "0"
    Me.lbNMon.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'tbMotor
    '
    Me.tbMotor.LargeChange = 1
    Me.tbMotor.Location = New System.Drawing.Point(125, 12)
    Me.tbMotor.Maximum = 500
    Me.tbMotor.Minimum = 1
    Me.tbMotor.Name = "tbMotor"
    Me.tbMotor.Size = New System.Drawing.Size(235, 45)
    Me.tbMotor.TabIndex = 6
    Me.tbMotor.TickFrequency = 50
    Me.ToolTip1.SetToolTip(Me.tbMotor, "Período de interrogación")
    Me.tbMotor.Value = 50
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
    '
    'cmdBringtoFront
    '
    Me.cmdBringtoFront.ImageKey = "CascadeWindows.bmp"
    Me.cmdBringtoFront.ImageList = Me.ImageList1
    Me.cmdBringtoFront.Location = New System.Drawing.Point(453, 66)
    Me.cmdBringtoFront.Name = "cmdBringtoFront"
    Me.cmdBringtoFront.Size = New System.Drawing.Size(27, 29)
    Me.cmdBringtoFront.TabIndex = 29
    Me.ToolTip1.SetToolTip(Me.cmdBringtoFront, "Pone al frente todas las ventanas nonitor")
    Me.cmdBringtoFront.UseVisualStyleBackColor = True
    '
    'llbExtraeEQU
    '
    Me.llbExtraeEQU.AutoSize = True
    Me.llbExtraeEQU.Cursor = System.Windows.Forms.Cursors.Hand
    Me.llbExtraeEQU.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.llbExtraeEQU.Location = New System.Drawing.Point(6, 16)
    Me.llbExtraeEQU.Name = "llbExtraeEQU"
    Me.llbExtraeEQU.Size = New System.Drawing.Size(140, 15)
    Me.llbExtraeEQU.TabIndex = 31
    Me.llbExtraeEQU.TabStop = True
    Me.llbExtraeEQU.Text = "Extraer desde programa"
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.chkCopyFav)
    Me.GroupBox3.Controls.Add(Me.llbExtraeEQUyFav)
    Me.GroupBox3.Controls.Add(Me.llbSaveEQUs)
    Me.GroupBox3.Controls.Add(Me.llbLoadEQUs)
    Me.GroupBox3.Controls.Add(Me.chkCopyEQUs)
    Me.GroupBox3.Controls.Add(Me.llbExtraeEQU)
    Me.GroupBox3.Location = New System.Drawing.Point(125, 87)
    Me.GroupBox3.Name = "GroupBox3"
    Me.GroupBox3.Size = New System.Drawing.Size(244, 144)
    Me.GroupBox3.TabIndex = 32
    Me.GroupBox3.TabStop = False
    Me.GroupBox3.Text = "EQUs"
    '
    'chkCopyFav
    '
    Me.chkCopyFav.AutoSize = True
    Me.chkCopyFav.Enabled = False
    Me.chkCopyFav.Location = New System.Drawing.Point(6, 121)
    Me.chkCopyFav.Name = "chkCopyFav"
    Me.chkCopyFav.Size = New System.Drawing.Size(205, 17)
    Me.chkCopyFav.TabIndex = 36
    Me.chkCopyFav.Text = "Copiar favoritos a cada nuevo monitor"
    Me.chkCopyFav.UseVisualStyleBackColor = True
    '
    'llbExtraeEQUyFav
    '
    Me.llbExtraeEQUyFav.AutoSize = True
    Me.llbExtraeEQUyFav.Cursor = System.Windows.Forms.Cursors.Hand
    Me.llbExtraeEQUyFav.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.llbExtraeEQUyFav.Location = New System.Drawing.Point(6, 31)
    Me.llbExtraeEQUyFav.Name = "llbExtraeEQUyFav"
    Me.llbExtraeEQUyFav.Size = New System.Drawing.Size(227, 15)
    Me.llbExtraeEQUyFav.TabIndex = 35
    Me.llbExtraeEQUyFav.TabStop = True
    Me.llbExtraeEQUyFav.Text = "Extraer desde programa y crear favoritos"
    '
    'llbSaveEQUs
    '
    Me.llbSaveEQUs.AutoSize = True
    Me.llbSaveEQUs.Cursor = System.Windows.Forms.Cursors.Hand
    Me.llbSaveEQUs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.llbSaveEQUs.Location = New System.Drawing.Point(6, 61)
    Me.llbSaveEQUs.Name = "llbSaveEQUs"
    Me.llbSaveEQUs.Size = New System.Drawing.Size(97, 15)
    Me.llbSaveEQUs.TabIndex = 34
    Me.llbSaveEQUs.TabStop = True
    Me.llbSaveEQUs.Text = "Salva lista EQUs"
    '
    'llbLoadEQUs
    '
    Me.llbLoadEQUs.AutoSize = True
    Me.llbLoadEQUs.Cursor = System.Windows.Forms.Cursors.Hand
    Me.llbLoadEQUs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.llbLoadEQUs.Location = New System.Drawing.Point(6, 46)
    Me.llbLoadEQUs.Name = "llbLoadEQUs"
    Me.llbLoadEQUs.Size = New System.Drawing.Size(104, 15)
    Me.llbLoadEQUs.TabIndex = 33
    Me.llbLoadEQUs.TabStop = True
    Me.llbLoadEQUs.Text = "Cargar lista EQUs"
    '
    'chkCopyEQUs
    '
    Me.chkCopyEQUs.AutoSize = True
    Me.chkCopyEQUs.Checked = True
    Me.chkCopyEQUs.CheckState = System.Windows.Forms.CheckState.Checked
    Me.chkCopyEQUs.Location = New System.Drawing.Point(6, 102)
    Me.chkCopyEQUs.Name = "chkCopyEQUs"
    Me.chkCopyEQUs.Size = New System.Drawing.Size(193, 17)
    Me.chkCopyEQUs.TabIndex = 33
    Me.chkCopyEQUs.Text = "Copiar EQUs a cada nuevo monitor"
    Me.chkCopyEQUs.UseVisualStyleBackColor = True
    '
    'lbVer
    '
    Me.lbVer.Location = New System.Drawing.Point(233, 323)
    Me.lbVer.Name = "lbVer"
    Me.lbVer.Size = New System.Drawing.Size(259, 15)
    Me.lbVer.TabIndex = 33
    Me.lbVer.Text = "Label3"
    Me.lbVer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'lbPerInt
    '
    Me.lbPerInt.AutoSize = True
    Me.lbPerInt.Location = New System.Drawing.Point(122, 60)
    Me.lbPerInt.Name = "lbPerInt"
    Me.lbPerInt.Size = New System.Drawing.Size(19, 13)
    Me.lbPerInt.TabIndex = 34
    Me.lbPerInt.Text = "50"
    Me.lbPerInt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'tmrMotor
    '
    Me.tmrMotor.Interval = 50
    '
    'Form1
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(492, 360)
    Me.Controls.Add(Me.lbPerInt)
    Me.Controls.Add(Me.lbVer)
    Me.Controls.Add(Me.GroupBox3)
    Me.Controls.Add(Me.cmdBringtoFront)
    Me.Controls.Add(Me.tbMotor)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.StatusStrip1)
    Me.Controls.Add(Me.GroupBox1)
    Me.Controls.Add(Me.cmdNewMon)
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.Name = "Form1"
    Me.Text = "Monitores 80"
    Me.GroupBox1.ResumeLayout(False)
    Me.StatusStrip1.ResumeLayout(False)
    Me.StatusStrip1.PerformLayout()
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox2.PerformLayout()
    CType(Me.tbMotor, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents cmdNewMon As System.Windows.Forms.Button
  Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
  Friend WithEvents lstPorts As System.Windows.Forms.ListBox
  Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
  Friend WithEvents lbMsg As System.Windows.Forms.ToolStripStatusLabel
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
  Friend WithEvents lbNMon As System.Windows.Forms.Label
  Friend WithEvents tbMotor As System.Windows.Forms.TrackBar
  Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
  Friend WithEvents cmdBringtoFront As System.Windows.Forms.Button
  Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
  Friend WithEvents llbExtraeEQU As System.Windows.Forms.LinkLabel
  Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
  Friend WithEvents chkCopyEQUs As System.Windows.Forms.CheckBox
  Friend WithEvents llbLoadEQUs As System.Windows.Forms.LinkLabel
  Friend WithEvents llbSaveEQUs As System.Windows.Forms.LinkLabel
  Friend WithEvents lbVer As System.Windows.Forms.Label
  Friend WithEvents llbExtraeEQUyFav As System.Windows.Forms.LinkLabel
  Friend WithEvents chkCopyFav As System.Windows.Forms.CheckBox
  Friend WithEvents lbPerInt As System.Windows.Forms.Label
  Friend WithEvents tmrMotor As System.Windows.Forms.Timer

End Class
