<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMNG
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
        Me.nmDir = New System.Windows.Forms.NumericUpDown
        Me.lbNum = New System.Windows.Forms.Label
        CType(Me.nmDir, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'nmDir
        '
        Me.nmDir.Location = New System.Drawing.Point(12, 12)
        Me.nmDir.Maximum = New Decimal(New Integer() {8191, 0, 0, 0})
        Me.nmDir.Name = "nmDir"
        Me.nmDir.Size = New System.Drawing.Size(74, 20)
        Me.nmDir.TabIndex = 0
        Me.nmDir.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lbNum
        '
        Me.lbNum.Font = New System.Drawing.Font("Microsoft Sans Serif", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbNum.Location = New System.Drawing.Point(12, 38)
        Me.lbNum.Name = "lbNum"
        Me.lbNum.Size = New System.Drawing.Size(260, 80)
        Me.lbNum.TabIndex = 1
        Me.lbNum.Text = "0"
        Me.lbNum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormMNG
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 130)
        Me.Controls.Add(Me.lbNum)
        Me.Controls.Add(Me.nmDir)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FormMNG"
        Me.Text = "FormMNG"
        CType(Me.nmDir, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nmDir As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbNum As System.Windows.Forms.Label
End Class
