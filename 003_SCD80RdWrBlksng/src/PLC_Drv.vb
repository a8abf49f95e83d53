' Drives a PLC over a serial port with fixed 20-byte frames. ReadBlk and WriteBlk build a request
' for one of 512 blocks, and SendPLC reconfigures or opens the port as needed, writes the frame
' and starts a reply timeout. Reply bytes gather in LC.COM.RxBuff from COM_DataReceived. A full
' frame, or whatever arrived once the inter-byte gap timer fires, goes to AnaRx, which checks
' length and XOR checksum and raises NewRx, TxOk or ComErr. Ocupado allows one request in flight:
' every outcome clears it before raising its event, so a handler may start the next request.
Imports System.IO.Ports
Imports System.Timers
Public Class PLC_Drv

    ''' <summary>
    ''' Sent with ComErr: ErrRx for a wrong reply length or a port error, TimeOut for no reply,
    ''' ErrChk for a checksum mismatch, TxErr for a write that was not acknowledged, and
    ''' PuertoCerrado for a port that is closed or failed to open or write.
    ''' </summary>
    Public Enum E_ComEvt
        NADA
        ErrRx 'error en recepcion
        TimeOut
        ErrChk
        TxErr
        PuertoCerrado
    End Enum
    Private Enum E_modos
        JALNONEX
        Modbus
    End Enum

    ''' <summary>
    ''' Port settings plus the buffers of one exchange. Every setting property sets NewCfg, so that
    ''' SendPLC reconfigures the port before the next frame.
    ''' </summary>
    Private Structure S_ComCfg
        Public Puerto As Integer
        Public Baudios As Integer
        Public Paridad As IO.Ports.Parity
        Public StpBt As IO.Ports.StopBits
        Public ComOk As Boolean
        Public NewCfg As Boolean
        Public TxBuff() As Byte
        Public RxBuff As Collections.Generic.List(Of Byte)
        Public TxBytes As Integer
        Public RxBytes As Integer
    End Structure
    Private Structure S_Locales
        Public COM As S_ComCfg
        Public Sts As S_Sts
    End Structure
    ''' <summary>
    ''' Holds all driver state in one structure, changed in place through LC.COM and LC.Sts.
    ''' </summary>
    Private LC As S_Locales
    Private WithEvents COM As SerialPort
    Private WithEvents tmrTOut As Timer
    Private WithEvents tmrByte As Timers.Timer

    Private Structure S_Tmr
        Public Cnt As Integer
        Public Enabled As Boolean
        Public Interval As Integer
    End Structure

    Private Structure S_Sts
        Public UsrId As Long
        Public Ocupado As Boolean
    End Structure

    Public Event NewRx()
    Public Event TxOk()
    Public Event ComErr(ByVal Evt As E_ComEvt)
    ''' <summary>
    ''' Returns False without sending when Blk is outside 0..511 or a request is pending. True only
    ''' means the frame went to SendPLC; the outcome comes by event. Blocks above 255 use command
    ''' &amp;H1B with Blk-256, so block 300 goes out as &amp;H1B, 44; lower blocks use &amp;HB.
    ''' </summary>
    Public Function ReadBlk(ByVal IdPLC As Byte, ByVal Blk As Integer) As Boolean
        Dim i As Integer


        'chq de errores
        'parametrización del Blk a leer
        If Blk < 0 Or Blk > 511 Then Return False
        If LC.Sts.Ocupado = True Then Return False
        LC.Sts.Ocupado = True

        'armado de la trama
        Dim Bfr(19) As Byte
        Bfr(0) = IdPLC
        If Blk > 255 Then
            Bfr(1) = &H1B
            Bfr(2) = Blk - 256
        Else
            Bfr(1) = &HB
            Bfr(2) = Blk
        End If
        '-----------------------
        Bfr(19) = 0
        ' Bytes 3 to 18 stay zero in a read request, so the XOR over bytes 0 to 2 equals the XOR
        ' over 0 to 18 that AnaRx checks.
        For i = 0 To 2
            Bfr(19) = Bfr(19) Xor Bfr(i)
        Next


        SendPLC(Bfr)
        Return True
    End Function
    ''' <summary>
    ''' Same layout as ReadBlk with commands &amp;HA and &amp;H1A, carrying 16 data bytes in bytes 3
    ''' to 18 and the XOR of bytes 0 to 18 in byte 19.
    ''' </summary>
    Public Function WriteBlk(ByVal IdPLC As Byte, ByVal Blk As Integer) As Boolean
        Dim i As Integer

        'chq de errores
        'parametrización del Blk a escribir
        If Blk < 0 Or Blk > 511 Then Return False
        If LC.Sts.Ocupado = True Then Return False
        LC.Sts.Ocupado = True


        Dim Bfr(19) As Byte

        Bfr(0) = IdPLC
        If Blk > 255 Then
            Bfr(1) = &H1A
            Bfr(2) = Blk - 256
        Else
            Bfr(1) = &HA
            Bfr(2) = Blk
        End If
        ' Tx must hold at least 16 bytes, as TxBuff(0) to TxBuff(15) are indexed directly.
        For i = 0 To 15
            Bfr(i + 3) = LC.COM.TxBuff(i)
        Next
        '------------------------
        Bfr(19) = 0
        For i = 0 To 18
            Bfr(19) = Bfr(19) Xor Bfr(i)
        Next

        SendPLC(Bfr)
        Return True
    End Function
    Private Sub SendPLC(ByVal Bf() As Byte)
        Dim ToutTx As Integer

        ' PortName cannot change on an open SerialPort, so the port is closed before new settings
        ' are applied.
        If LC.COM.NewCfg = True Then
            If COM.IsOpen = True Then COM.Close()
            SetUpCom()
        End If
        If COM.IsOpen = False Then SetUpCom()
        ' A port that does not open or write is a port error too: it clears Ocupado like the others.
        Try
            If COM.IsOpen = False Then COM.Open()

            'envio
            COM.Write(Bf, 0, Bf.Length)
        Catch ex As Exception
            LC.Sts.Ocupado = False
            RaiseEvent ComErr(PLC_Drv.E_ComEvt.PuertoCerrado)
            Exit Sub
        End Try
        ' Reply timeout in ms: 12 bit times per byte, three times over. A 20-byte frame at 9600
        ' baud gives 20*12*1000*3/9600 = 75 ms. Baudios must be set before sending, as it is the
        ' divisor.
        ToutTx = Bf.Length * 12 * 1000 * 3 / LC.COM.Baudios
        With tmrTOut
            .Interval = ToutTx
            .Start()
        End With

    End Sub

    ''' <summary>
    ''' Uses 8 data bits and port name "COM" plus the number, so Puerto 3 gives COM3. A threshold of
    ''' 1 fires DataReceived for any byte, so the gap timing sees each chunk.
    ''' </summary>
    Private Sub SetUpCom()


        With COM
            .BaudRate = LC.COM.Baudios
            .DataBits = 8
            .Parity = LC.COM.Paridad
            .PortName = "COM" & LC.COM.Puerto.ToString
            .StopBits = LC.COM.StpBt
            .DiscardNull = False
            .ReceivedBytesThreshold = 1
            .ReadTimeout = 1000
            .WriteTimeout = 1000
        End With
        LC.COM.NewCfg = False
    End Sub
    ''' <summary>
    ''' XOR of every element but the last, which holds the received checksum. BF is late-bound so it
    ''' takes the List(Of Byte). A list of zero or one element gives 0.
    ''' </summary>
    Private Function ChkSum(ByRef BF As Object) As Byte
        Dim i As Integer
        Dim Chk As Byte = 0
        For i = 0 To BF.count - 2
            Chk = Chk Xor BF(i)
        Next
        Return Chk
    End Function
    ''' <summary>
    ''' Runs under the RxBuff lock after tmrTOut is stopped. Each path clears Ocupado before its
    ''' event and RxBuff after it, so handlers still see the frame.
    ''' </summary>
    Private Sub AnaRx()
        Dim Byte_Chk As Byte
        Dim Calc_Chk As Byte
        'chq si el puerto sigue abierto
        If Not COM.IsOpen Then
            LC.Sts.Ocupado = False
            RaiseEvent ComErr(PLC_Drv.E_ComEvt.PuertoCerrado)
            Exit Sub
        End If


        'chq longitud
        LC.COM.RxBytes = LC.COM.RxBuff.Count
        Debug.Print(LC.COM.RxBytes)
        ' Drops bytes still in the driver after the counted frame, so they cannot start the next
        ' reply.
        COM.DiscardInBuffer()
        If LC.COM.RxBytes <> 20 Then
            LC.Sts.Ocupado = False
            RaiseEvent ComErr(PLC_Drv.E_ComEvt.ErrRx)
            LC.COM.RxBuff.Clear()
            Exit Sub
        End If
        'chq checksum
        Byte_Chk = LC.COM.RxBuff.Item(19)
        Calc_Chk = ChkSum(LC.COM.RxBuff)
        If (Byte_Chk Xor Calc_Chk) <> 0 Then
            LC.Sts.Ocupado = False
            RaiseEvent ComErr(PLC_Drv.E_ComEvt.ErrChk)
            LC.COM.RxBuff.Clear()
            Exit Sub
        End If

        ' 10 and 26 are &HA and &H1A, the write commands, and byte 3 = &HAA acknowledges the
        ' write. Any other command byte is taken as read data.
        If LC.COM.RxBuff.Item(1) = 10 Or LC.COM.RxBuff.Item(1) = 26 Then
            LC.Sts.Ocupado = False
            If LC.COM.RxBuff.Item(3) = &HAA Then
                RaiseEvent TxOk()
                LC.COM.RxBuff.Clear()
            Else
                RaiseEvent ComErr(PLC_Drv.E_ComEvt.TxErr)
                LC.COM.RxBuff.Clear()
            End If

        Else
            ' NewRx handlers must read Rx before returning, as RxBuff is cleared right after.
            LC.Sts.Ocupado = False
            RaiseEvent NewRx()
            LC.COM.RxBuff.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Like the other setting properties, it takes effect at the next SendPLC through NewCfg.
    ''' </summary>
    Public Property PuertoCom() As Integer
        Get
            Return LC.COM.Puerto
        End Get
        Set(ByVal Value As Integer)
            LC.COM.Puerto = Value
            LC.COM.NewCfg = True
        End Set
    End Property

    Public Property Baudios() As Integer
        Get
            Return LC.COM.Baudios
        End Get
        Set(ByVal Value As Integer)
            LC.COM.Baudios = Value
            LC.COM.NewCfg = True
        End Set
    End Property

    Public Property StopBits() As IO.Ports.StopBits

        Get
            Return LC.COM.StpBt
        End Get
        Set(ByVal value As IO.Ports.StopBits)
            LC.COM.NewCfg = True
            LC.COM.StpBt = value
        End Set
    End Property

    Public Property Parity() As IO.Ports.Parity
        Get
            Return LC.COM.Paridad
        End Get
        Set(ByVal Value As IO.Ports.Parity)
            LC.COM.Paridad = Value
            LC.COM.NewCfg = True
        End Set
    End Property
    ''' <summary>
    ''' Returns data bytes 3 to 18 of the frame in RxBuff. A full frame is there only during the
    ''' NewRx event.
    ''' </summary>
    Public Property Rx() As Byte()
        Get
            Dim Res(15) As Byte
            For i As Integer = 0 To 15
                Res(i) = LC.COM.RxBuff.Item(i + 3)
            Next
            Return Res
        End Get
        Set(ByVal Value As Byte())

        End Set
    End Property

    ''' <summary>
    ''' Stores the caller's array itself; WriteBlk reads it only when called.
    ''' </summary>
    Public Property Tx() As Byte()
        Get
            Return LC.COM.TxBuff
        End Get
        Set(ByVal Value As Byte())
            LC.COM.TxBuff = Value
            LC.COM.TxBytes = Value.Length
        End Set
    End Property
    Public ReadOnly Property RxBytes() As Integer
        Get
            Return LC.COM.RxBytes
        End Get
    End Property

    Public ReadOnly Property TxBytes() As Integer
        Get
            Return LC.COM.TxBytes
        End Get
    End Property
    Public ReadOnly Property Puertos() As String()
        Get
            Return IO.Ports.SerialPort.GetPortNames
        End Get
    End Property

    ''' <summary>
    ''' Only stored and returned in the shown code.
    ''' </summary>
    Public Property wId() As Long
        Get
            Return LC.Sts.UsrId
        End Get
        Set(ByVal value As Long)
            LC.Sts.UsrId = value

        End Set
    End Property
    ''' <summary>
    ''' True from an accepted ReadBlk or WriteBlk call until its reply, error or timeout event.
    ''' </summary>
    Public ReadOnly Property Ocupado() As Boolean
        Get
            Return LC.Sts.Ocupado
        End Get
    End Property
    ''' <summary>
    ''' Both timers are one-shot: tmrTOut waits for the first reply byte, tmrByte for the gap after
    ''' the latest chunk.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        COM = New SerialPort
        tmrTOut = New Timer
        With tmrTOut
            .AutoReset = False
        End With

        tmrByte = New Timers.Timer
        With tmrByte
            .AutoReset = False

        End With
        LC.COM.RxBuff = New Collections.Generic.List(Of Byte)
    End Sub


    Private Sub COM_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) _
        Handles COM.DataReceived

        ' The first byte cancels the overall timeout; each chunk restarts the inter-byte gap. The
        ' buffer is locked, as tmrByte can run AnaRx on another thread while more bytes arrive.
        SyncLock LC.COM.RxBuff
            tmrTOut.Enabled = False
            tmrByte.Stop()
            Do While COM.BytesToRead <> 0
                LC.COM.RxBuff.Add(COM.ReadByte())

            Loop
            ' Exactly 20 bytes is a full frame and is analysed at once. Fewer or more wait for the
            ' gap, and AnaRx then rejects a wrong length as ErrRx.
            If LC.COM.RxBuff.Count = 20 Then
                tmrTOut.Stop()
                AnaRx()
            Else
                ' Gap after a partial frame before it is analysed, half the full timeout (37.5 ms in the
                ' example of SendPLC). Set here, as setting Interval starts again a one-shot timer that
                ' has run before.
                tmrByte.Interval = tmrTOut.Interval / 2
                tmrByte.Start()

            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' A line error ends the exchange: both timers stop, and the partial reply is dropped from the
    ''' list and the driver before ErrRx is raised.
    ''' </summary>
    Private Sub COM_ErrorReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialErrorReceivedEventArgs) _
        Handles COM.ErrorReceived
        tmrByte.Enabled = False
        tmrTOut.Enabled = False
        LC.Sts.Ocupado = False
        LC.COM.RxBuff.Clear()
        COM.DiscardInBuffer()
        RaiseEvent ComErr(PLC_Drv.E_ComEvt.ErrRx)

    End Sub
    ''' <summary>
    ''' The gap passed with no new byte, so whatever arrived is analysed.
    ''' </summary>
    Private Sub tmrByte_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrByte.Elapsed
        SyncLock LC.COM.RxBuff
            tmrTOut.Stop()
            AnaRx()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Runs when no reply byte came in time, as the first byte disables tmrTOut.
    ''' </summary>
    Private Sub tmrTOut_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrTOut.Elapsed
        tmrByte.Stop()
        LC.Sts.Ocupado = False
        RaiseEvent ComErr(PLC_Drv.E_ComEvt.TimeOut)
    End Sub

End Class
