''' <summary>
''' A host program's part with COM80: Ejemplo80 CARPETA [configurar] [DIRECCION]. Loads the
''' configuration of CARPETA, scans for a few seconds, writes the word 1234 at DIRECCION of PLC 1 and
''' prints what COM80 tells and holds.
''' </summary>
Module Ejemplo80

    Private WithEvents C80 As clsSCD80ComBlk2.COM80

    Sub Main(ByVal Args() As String)
        If Args.Length = 0 Then
            Console.WriteLine("Uso: Ejemplo80 CARPETA [configurar] [DIRECCION]")
            Exit Sub
        End If
        Dim Direcc As Integer = 32
        For Each A As String In Args.Skip(1)
            If IsNumeric(A) Then Direcc = CInt(A)
        Next

        C80 = New clsSCD80ComBlk2.COM80
        C80.RutaApp = Args(0)
        C80.LoadCfg()
        If Args.Contains("configurar") Then C80.Configurar()

        C80.IniciarComunicacion()
        Threading.Thread.Sleep(1000)
        ' Writes take the PLC index from 0, reads the PLC number from 1.
        Console.WriteLine("EscribirPLC: {0}, EnviarAhora: {1}", C80.EscribirPLC(0, CShort(1234), Direcc), C80.EnviarAhora())
        Threading.Thread.Sleep(2000)
        C80.DetenerComunicacion()
        Console.WriteLine("Dirección {0}: LeerByte {1}, LeerByteSts {2}, Leer16 {3}", Direcc, C80.LeerByte(1, Direcc), C80.LeerByteSts(1, Direcc), C80.Leer16(1, Direcc))
        C80.SaveCFG()
    End Sub

    Private Sub C80_Interrogando(ByVal nPLC As Integer, ByVal IdPLC As Integer, ByVal nBlk As Integer) Handles C80.Interrogando
        Console.WriteLine("Interrogando: PLC {0}, id {1}, bloque {2}", nPLC + 1, IdPLC, nBlk)
    End Sub

    Private Sub C80_Escribiendo(ByVal nPLC As Integer, ByVal IdPLC As Integer, ByVal nBlk As Integer) Handles C80.Escribiendo
        Console.WriteLine("Escribiendo: PLC {0}, id {1}, bloque {2}", nPLC + 1, IdPLC, nBlk)
    End Sub

    Private Sub C80_ErrorPuerto(ByVal nCOM As Integer, ByVal Msg As String) Handles C80.ErrorPuerto
        Console.WriteLine("ErrorPuerto: COM{0}, {1}", nCOM, Msg)
    End Sub

End Module
