''' <summary>
''' Stand-in for the DataReceived event of System.IO.Ports.SerialPort, which Mono never raises on
''' Linux, and for DiscardNull and ReceivedBytesThreshold, whose setters Mono leaves unimplemented.
''' PLC_Drv names SerialPort unqualified, so it binds to this class of its own namespace. While the
''' port is open, a timer raises DataReceived whenever ReceivedBytesThreshold bytes or more wait to
''' be read.
''' </summary>
Public Class SerialPort
    Inherits System.IO.Ports.SerialPort

    Public Shadows Event DataReceived As System.IO.Ports.SerialDataReceivedEventHandler
    Private WithEvents tmrPoll As New System.Timers.Timer(1) With {.AutoReset = False}

    ''' <summary>Kept only; Mono never discards null bytes.</summary>
    Public Shadows Property DiscardNull As Boolean
    Public Shadows Property ReceivedBytesThreshold As Integer = 1

    Public Shadows Sub Open()
        MyBase.Open()
        tmrPoll.Start()
    End Sub

    Public Shadows Sub Close()
        tmrPoll.Stop()
        MyBase.Close()
    End Sub

    Private Sub tmrPoll_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrPoll.Elapsed
        tmrPoll.Stop()
        Try
            If IsOpen AndAlso BytesToRead >= ReceivedBytesThreshold Then RaiseEvent DataReceived(Me, Nothing)
        Catch ex As Exception
            ' The port was closed meanwhile.
        End Try
        If IsOpen Then tmrPoll.Start()
    End Sub
End Class
