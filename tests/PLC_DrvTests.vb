Imports SCD80_Rd_Wr_Blk_sng

<TestFixture>
Public Class PLC_DrvTests

    ''' <summary>
    ''' Each test gets a fresh driver from Preparar, so no port or handler carries over between
    ''' tests.
    ''' </summary>
    Private Drv As PLC_Drv
    Private Rx As Byte()
    Private NuevoRx, TxOk As Integer
    ''' <summary>
    ''' ComEvt values are kept in the order they are raised, so tests check the error for each case
    ''' by its position.
    ''' </summary>
    Private Errores As List(Of PLC_Drv.E_ComEvt)

    <SetUp>
    Public Sub Preparar()
        Drv = New PLC_Drv
        Errores = New List(Of PLC_Drv.E_ComEvt)
        NuevoRx = 0
        TxOk = 0
        Drv.Baudios = 9600
        Drv.Parity = IO.Ports.Parity.Even
        Drv.StopBits = IO.Ports.StopBits.Two
        ' The handler copies the driver's Rx when the event fires and counts the event, so a test
        ' can wait on NuevoRx and then compare Rx.
        AddHandler Drv.NewRx, Sub()
                                  Rx = Drv.Rx
                                  NuevoRx += 1
                              End Sub
        AddHandler Drv.TxOk, Sub() TxOk += 1
        AddHandler Drv.ComErr, Sub(E) Errores.Add(E)
    End Sub

    ''' <summary>A request left unanswered ends before the next test counts events.</summary>
    <TearDown>
    Public Sub Terminar()
        Esperar(Function() Not Drv.Ocupado)
    End Sub

    <Test>
    Public Sub ReadBlk_ArmaLaTramaYRechazaBloqueFueraDeRango()
        Dim P As New PLC(11)
        Try
            Drv.PuertoCom = 11
            Assert.That(Drv.ReadBlk(1, 5), Iz.True)
            ' Esperar's result is asserted, so an awaited event that never arrives fails the test
            ' instead of passing quietly.
            Assert.That(Esperar(Function() NuevoRx = 1))
            Assert.That(P.Recibio(Trama(1, &HB, 5)))
            ' Block 300 is expected as command &H1B with 44 (300 = 256 + 44), so blocks of 256 and
            ' up add &H10 to the command; 512 and -1 are refused before anything is sent.
            Assert.That(Drv.ReadBlk(1, 300), Iz.True)
            Assert.That(Esperar(Function() NuevoRx = 2))
            Assert.That(P.Recibio(Trama(1, &H1B, 44)))
            Assert.That(Drv.ReadBlk(1, 512), Iz.False)
            Assert.That(Drv.ReadBlk(1, -1), Iz.False)
        Finally
            P.Detener()
        End Try
    End Sub

    <Test>
    Public Sub WriteBlk_EscribeYLaLecturaDevuelveLoEscrito()
        Dim P As New PLC(12)
        Try
            Drv.PuertoCom = 12
            ' D(15) holds 16 bytes, 100 to 115, so each byte's place in the frame can be checked.
            Dim D(15) As Byte
            For i As Integer = 0 To 15
                D(i) = CByte(100 + i)
            Next
            Drv.Tx = D
            Assert.That(Drv.WriteBlk(2, 257), Iz.True)
            Assert.That(Esperar(Function() TxOk = 1))
            ' The expected frame is address 2, command &H1A and 1 (257 = 256 + 1), followed by the
            ' 16 data bytes.
            Assert.That(P.Recibio(Trama(New Byte() {2, &H1A, 1}.Concat(D).ToArray)))
            Assert.That(Drv.ReadBlk(2, 257), Iz.True)
            Assert.That(Esperar(Function() NuevoRx = 1))
            Assert.That(Rx, Iz.EqualTo(D))
            Assert.That(Errores, Iz.Empty)
        Finally
            P.Detener()
        End Try
    End Sub

    <Test>
    Public Sub Respuestas_LongitudChecksumSilencioOcupadoEscrituraRechazadaYLineaCortada()
        Dim T As New Terminal(13)
        Try
            Drv.PuertoCom = 13
            Drv.Baudios = 1200
            Dim R() As Byte

            Drv.ReadBlk(1, 0)
            R = T.Leer()
            ' Sending back only the first 19 bytes of the request is expected to give ErrRx.
            ' Flipping one bit of byte 19 in the next case is expected to give ErrChk.
            T.Escribir(R.Take(19).ToArray)
            Assert.That(Esperar(Function() Errores.Count = 1))
            Assert.That(Errores(0), Iz.EqualTo(PLC_Drv.E_ComEvt.ErrRx))

            Drv.ReadBlk(1, 0)
            R = T.Leer()
            R(19) = R(19) Xor 1
            T.Escribir(R)
            Assert.That(Esperar(Function() Errores.Count = 2))
            Assert.That(Errores(1), Iz.EqualTo(PLC_Drv.E_ComEvt.ErrChk))

            ' This request gets no reply, so a second ReadBlk must return False while the first is
            ' pending, and the first then ends with TimeOut.
            Drv.ReadBlk(1, 0)
            T.Leer()
            Assert.That(Drv.ReadBlk(1, 6), Iz.False, "ocupado")
            Assert.That(Esperar(Function() Errores.Count = 3))
            Assert.That(Errores(2), Iz.EqualTo(PLC_Drv.E_ComEvt.TimeOut))

            Drv.Tx = New Byte(15) {}
            Drv.WriteBlk(1, 0)
            R = T.Leer()
            ' Sending back the write request unchanged is expected to give TxErr. The next
            ' assertion checks that no case so far raised TxOk or NewRx.
            T.Escribir(R)
            Assert.That(Esperar(Function() Errores.Count = 4))
            Assert.That(Errores(3), Iz.EqualTo(PLC_Drv.E_ComEvt.TxErr))
            Assert.That(TxOk + NuevoRx, Iz.EqualTo(0))
            Assert.That(Drv.Ocupado, Iz.False)

            ' The line hangs up while the port stays open: the write fails and frees the driver.
            T.Cerrar()
            Drv.ReadBlk(1, 0)
            ' The error is checked without Esperar, so it must already be recorded when ReadBlk
            ' returns.
            Assert.That(Errores(4), Iz.EqualTo(PLC_Drv.E_ComEvt.PuertoCerrado))
            Assert.That(Drv.Ocupado, Iz.False)
        Finally
            T.Cerrar()
        End Try
    End Sub

    <Test>
    Public Sub PuertoYBaudios_CambianEnElEnvioSiguiente()
        Dim A As New Terminal(14), B As New Terminal(15)
        Try
            Drv.PuertoCom = 14
            Drv.ReadBlk(1, 0)
            Assert.That(A.Leer()(1), Iz.EqualTo(&HB))
            Assert.That(A.Velocidad, Iz.EqualTo(13))
            ' The unanswered read must end before the port changes, or the driver would still be
            ' busy.
            Esperar(Function() Errores.Count = 1)

            Drv.PuertoCom = 15
            Drv.Baudios = 4800
            ' The new baud rate must not reach the port until the next request is sent.
            Assert.That(B.Velocidad, Iz.Not.EqualTo(12), "antes del envío")
            Drv.ReadBlk(1, 0)
            Assert.That(B.Leer()(1), Iz.EqualTo(&HB))
            Assert.That(B.Velocidad, Iz.EqualTo(12))
        Finally
            A.Cerrar()
            B.Cerrar()
        End Try
    End Sub

End Class
