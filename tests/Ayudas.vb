Imports System.Runtime.InteropServices

''' <summary>
''' What the tests share: the PLC stand-in of stubs/, a pseudo-terminal of the test's own for replies
''' that the stand-in never gives, and waiting while the windows get their events.
''' </summary>
Module Ayudas

    ''' <summary>
    ''' Runs the plc80 program on COM&lt;n&gt; and keeps each line it prints, so tests can check
    ''' which frames reached it.
    ''' </summary>
    Public Class PLC
        Public Proc As Process
        Public Salida As New List(Of String)

        ''' <summary>Starts stubs/bin/plc80, which links COM<n> in the current folder.</summary>
        Public Sub New(ByVal n As Integer)
            ' Climbs from the binaries' folder to the first parent holding stubs; if there is
            ' none, Parent becomes Nothing at the root and the loop throws.
            Dim Raiz As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            Do Until IO.Directory.Exists(IO.Path.Combine(Raiz.FullName, "stubs"))
                Raiz = Raiz.Parent
            Loop
            Dim SI As New ProcessStartInfo(IO.Path.Combine(Raiz.FullName, "stubs", "bin", "plc80"), n.ToString)
            ' The process runs in the test's current folder, where it creates the COM<n> link that
            ' the code under test opens.
            SI.WorkingDirectory = Environment.CurrentDirectory
            SI.UseShellExecute = False
            SI.RedirectStandardOutput = True
            Proc = Process.Start(SI)
            ' Output arrives on another thread, so Salida is only touched under its own lock;
            ' Nothing marks the end of the stream.
            AddHandler Proc.OutputDataReceived, Sub(s, e)
                                                    SyncLock Salida
                                                        If e.Data IsNot Nothing Then Salida.Add(e.Data)
                                                    End SyncLock
                                                End Sub
            Proc.BeginOutputReadLine()
            ' The first printed line is taken as the sign that the process is up.
            Assert.That(Esperar(Function() Salida.Count > 0), "el PLC no arrancó")
        End Sub

        Public Function Recibio(ByVal Trama As String) As Boolean
            SyncLock Salida
                ' Each received frame is printed as "<- " followed by the text Trama builds for
                ' it.
                Return Salida.Contains("<- " & Trama)
            End SyncLock
        End Function

        Public Sub Detener()
            ' Waiting for exit means the process is gone before Detener returns.
            Proc.Kill()
            Proc.WaitForExit()
        End Sub
    End Class

    ''' <summary>
    ''' Polls Cond every 5 ms for up to ms milliseconds, pumping Windows Forms messages so that
    ''' timers and form events run on the test thread meanwhile; Cond is always checked at least
    ''' once.
    ''' </summary>
    Function Esperar(ByVal Cond As Func(Of Boolean), Optional ByVal ms As Integer = 3000) As Boolean
        Dim Fin As Date = Now.AddMilliseconds(ms)
        Do Until Cond()
            If Now > Fin Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Loop
        Return True
    End Function

    ''' <summary>Frame as the stand-in prints it: 20 bytes in hex, byte 19 the XOR of 0 to 18.</summary>
    Function Trama(ByVal ParamArray B() As Byte) As String
        ' Bytes not given stay 0, and more than 20 make Array.Copy throw; for example Trama(1,
        ' &HB, 2) gives 01 0B 02, sixteen 00 and the checksum 08 (1 Xor 0B Xor 02).
        Dim F(19) As Byte
        Array.Copy(B, F, B.Length)
        For i As Integer = 0 To 18
            F(19) = F(19) Xor F(i)
        Next
        Return String.Join(" ", F.Select(Function(x) x.ToString("X2")))
    End Function

    Declare Function posix_openpt Lib "libc" (ByVal flags As Integer) As Integer
    Declare Function grantpt Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function unlockpt Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function ptsname Lib "libc" (ByVal fd As Integer) As IntPtr
    Declare Function symlink Lib "libc" (ByVal target As String, ByVal link As String) As Integer
    Declare Function read Lib "libc" (ByVal fd As Integer, ByVal buf() As Byte, ByVal n As IntPtr) As IntPtr
    Declare Function write Lib "libc" (ByVal fd As Integer, ByVal buf() As Byte, ByVal n As IntPtr) As IntPtr
    Declare Function tcgetattr Lib "libc" (ByVal fd As Integer, ByVal termios() As Byte) As Integer
    Declare Function cfgetospeed Lib "libc" (ByVal termios() As Byte) As Integer
    Declare Function close Lib "libc" (ByVal fd As Integer) As Integer
    Declare Function open Lib "libc" (ByVal path As String, ByVal flags As Integer) As Integer
    Declare Sub cfmakeraw Lib "libc" (ByVal termios() As Byte)
    Declare Function tcsetattr Lib "libc" (ByVal fd As Integer, ByVal accion As Integer, ByVal termios() As Byte) As Integer

    ''' <summary>
    ''' A pseudo-terminal linked as COM<n>, on which a test reads the request and answers what it
    ''' wants.
    ''' </summary>
    Public Class Terminal
        Public Fd As Integer
        Private Esclavo As Integer
        Private Enlace As String

        Public Sub New(ByVal n As Integer)
            Fd = posix_openpt(2 Or &H100 Or &H800)
            grantpt(Fd)
            unlockpt(Fd)
            Enlace = "COM" & n
            ' symlink fails if the name already exists, so a link left by an earlier run is
            ' removed first.
            IO.File.Delete(Enlace)
            ' ptsname gives the path of the pseudo-terminal's other end, which the COM<n> link
            ' points at.
            Dim Pts As String = Marshal.PtrToStringAnsi(ptsname(Fd))
            symlink(Pts, Enlace)
            ' Raw line, as the stand-in keeps it: bytes pass unchanged and at once.
            Esclavo = open(Pts, 2 Or &H100)
            ' Buffer for the platform's termios structure, which cfmakeraw edits in place before
            ' tcsetattr applies it.
            Dim T(63) As Byte
            tcgetattr(Esclavo, T)
            cfmakeraw(T)
            tcsetattr(Esclavo, 0, T)
        End Sub

        Public Function Leer() As Byte()
            ' Always returns 20 bytes; after 3 s without a full frame, the missing ones stay 0.
            Dim B(19) As Byte, Tot As Integer
            Dim Fin As Date = Now.AddSeconds(3)
            Do While Tot < 20 And Now < Fin
                ' Each read asks only for what is still missing, so bytes of a following frame are
                ' left on the line.
                Dim Aux(19 - Tot) As Byte
                Dim n As Integer = read(Fd, Aux, New IntPtr(Aux.Length)).ToInt32
                ' A read with nothing waiting returns no positive count, and the loop sleeps 2 ms
                ' before it retries.
                If n > 0 Then Array.Copy(Aux, 0, B, Tot, n) : Tot += n Else Threading.Thread.Sleep(2)
            Loop
            Return B
        End Function

        Public Sub Escribir(ByVal B() As Byte)
            ' The count actually written is not checked.
            write(Fd, B, New IntPtr(B.Length))
        End Sub

        ''' <summary>Output speed of the line as termios codes it: 12 is 4800 baud, 13 is 9600.</summary>
        Public Function Velocidad() As Integer
            Dim T(63) As Byte
            tcgetattr(Fd, T)
            Return cfgetospeed(T)
        End Function

        Public Sub Cerrar()
            ' The handles are set to -1 and the link is deleted, so a later Terminal on the same n
            ' starts afresh.
            close(Esclavo)
            close(Fd)
            Esclavo = -1
            Fd = -1
            IO.File.Delete(Enlace)
        End Sub
    End Class

End Module
