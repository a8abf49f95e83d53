Public Class FormMNG
    ''' <summary>
    ''' Set by the monitor that opens it: ID numbers the windows of one monitor, DirBase is the
    ''' monitor's address, so nmDir - DirBase is the offset kept when the block changes.
    ''' </summary>
    Public ID As Integer
    Public DirBase As Integer

    Private Sub FormMNG_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Starts on the monitor's address, offset 0.
        nmDir.Value = DirBase
    End Sub
End Class
