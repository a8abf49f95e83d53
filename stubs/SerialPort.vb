''' <summary>
''' Stand-in for the DataReceived event of System.IO.Ports.SerialPort, which Mono never raises on
''' Linux, and for DiscardNull and ReceivedBytesThreshold, whose setters Mono leaves unimplemented.
''' PLC_Drv and COM80 name SerialPort unqualified, so each binds to this class, compiled into its
''' own namespace. While the port is open, a timer raises DataReceived when new bytes have come in
''' since the last raise and ReceivedBytesThreshold bytes or more wait to be read. PLC_Drv's handler
''' reads them all; COM80's reads none and waits for a quiet gap, so bytes left unread are not told
''' again. The timer is periodic because Mono loses a one-shot timer that is re-armed from its
''' own handler.
''' </summary>
Public Class SerialPort
    Inherits System.IO.Ports.SerialPort

    Public Shadows Event DataReceived As System.IO.Ports.SerialDataReceivedEventHandler
    Private WithEvents tmrPoll As New System.Timers.Timer(1)
    Private Vistos As Integer
    Private EnCurso As Integer

    ''' <summary>Kept only; Mono never discards null bytes.</summary>
    Public Shadows Property DiscardNull As Boolean
    Public Shadows Property ReceivedBytesThreshold As Integer = 1

    Public Shadows Sub Open()
        MyBase.Open()
        Vistos = 0
        tmrPoll.Start()
    End Sub

    Public Shadows Sub Close()
        tmrPoll.Stop()
        MyBase.Close()
    End Sub

    Private Sub tmrPoll_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrPoll.Elapsed
        If Threading.Interlocked.Exchange(EnCurso, 1) = 1 Then Exit Sub
        Try
            Dim n As Integer = If(IsOpen, BytesToRead, 0)
            If n > Vistos AndAlso n >= ReceivedBytesThreshold Then
                RaiseEvent DataReceived(Me, Nothing)
                ' If the handler read, whatever waits now came in after it did.
                If BytesToRead < n Then n = 0
            End If
            Vistos = n
        Catch ex As Exception
            ' The port was closed meanwhile.
        End Try
        EnCurso = 0
    End Sub
End Class
