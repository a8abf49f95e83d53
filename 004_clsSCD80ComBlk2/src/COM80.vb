' Polls a set of controllers over a serial port and keeps, for each one, an image of its memory in
' 16-byte blocks that callers read and write through LeerByte, Leer16, EscribirPLC and their
' status checks. A timer-driven loop does the work: TmrDoEvents calls BarridoCfg, which sends one
' 20-byte request frame (either a queued block write or the next configured block read) and arms
' TmrTOut. Arriving bytes arm TmrByte, and when it expires the reply goes to AnalizaRx and then to
' AsumeRx or AsumeTx; when TmrTOut expires instead, the read counts as failed. GL.Sts.COM holds
' the scan position, the transfer state and the retry counters that these steps share. LoadCfg,
' SaveCFG and the formCfg dialog maintain the block lists and port sets the loop uses, and the
' loop runs only after IniciarComunicacion starts it.
Imports System.Windows.Forms
Imports System.Timers

Public Class COM80

    ''' <summary>
    ''' Scan tick. Every handler stops it on entry, so it behaves as a one-shot that each path of
    ''' BarridoCfg or AnalizaRx must restart explicitly.
    ''' </summary>
    Private WithEvents TmrDoEvents As New System.Timers.Timer

    ''' <summary>
    ''' Reply timeout. BarridoCfg arms it after each frame is sent, and its expiry counts a read as
    ''' failed.
    ''' </summary>
    Private WithEvents TmrTOut As New System.Timers.Timer
    ''' <summary>
    ''' Quiet-gap timer. Each DataReceived event restarts it, and it fires only when no more bytes
    ''' arrive, which marks the end of a reply.
    ''' </summary>
    Private WithEvents TmrByte As New System.Timers.Timer

    ''' <summary>
    ''' Configuration dialog. Configurar creates it, and the handlers near the end of the class
    ''' react to its events.
    ''' </summary>
    Private WithEvents frmCfg As formCfg

    ''' <summary>
    ''' The single port used for all controllers. TxVector reopens it whenever the port set of the
    ''' next frame needs a different port number, baud rate or parity.
    ''' </summary>
    Private WithEvents COM As New SerialPort

    Public Sub New()
        InicializaVariables()

        ' 20 ms between scan steps once IniciarComunicacion starts the timer; the constructor does
        ' not start it.
        TmrDoEvents.Interval = 20

    End Sub

#Region "Propiedades"
    ''' <summary>
    ''' Default folder for LoadCfg and SaveCFG when they are called without a path.
    ''' </summary>
    Public Property RutaApp() As String
        Get
            Return GL.RutaApp
        End Get
        Set(ByVal value As String)
            GL.RutaApp = value
        End Set
    End Property

    Public ReadOnly Property MaxMem() As Integer
        Get
            Return MAX_MEM
        End Get
    End Property
    Public ReadOnly Property MaxPLC() As Integer
        Get
            Return 8
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Reads block lists from Blk.cfg and port sets from COM.cfg. A missing file leaves the cleared
    ''' lists or the default port sets in place. The shown code always returns True; an unreadable
    ''' field raises an exception from CByte or CInt instead.
    ''' </summary>
    Public Function LoadCfg(Optional ByVal Ruta As String = "") As Boolean
        Dim L() As String
        Dim i As Integer
        Dim S As String
        Dim SR As IO.StreamReader
        Dim B As Str_BlkRd
        Dim And1 As Object
        Dim nPLC As Integer
        Dim SR_COM As Object


        ' A blank path falls back to RutaApp, and a trailing backslash is added so the file names
        ' can be appended, e.g. "C:\data" becomes "C:\data\".
        Ruta = Ruta.Trim
        If Ruta = "" Then Ruta = GL.RutaApp
        If Ruta.EndsWith("\") = False Then Ruta = Ruta + "\"

        'Limpio la estructura
        For i = 0 To MAX_PLC
            ' Every controller's list is emptied first, so entries that are absent from the file
            ' are dropped rather than kept from a previous load.
            GL.COM.PLCBlk(i).Clear()
        Next

        'Leyendo configuracion
        If IO.File.Exists(Ruta + "Blk.cfg") Then
            SR = New IO.StreamReader(Ruta + "Blk.cfg", System.Text.Encoding.Default)
            Using SR
                ' Line format: "[n]" selects the controller, and the following tab-separated lines
                ' describe its blocks. Lines that appear before any header go to controller 0,
                ' because nPLC starts at 0.
                Do Until SR.EndOfStream = True
                    S = SR.ReadLine
                    S = S.Trim
                    If S.StartsWith("[") And S.EndsWith("]") Then
                        S = S.Substring(1, S.Length - 2)
                        ' Val reads the leading number, so "[3]" gives 3.
                        nPLC = CInt(Val(S))
                    Else
                        L = Split(S, vbTab)
                        ' Fields in order are block number, mode, controller id, port set, read
                        ' retries and write retries. Lines with fewer than six fields, including
                        ' blank ones, are skipped.
                        If L.Length >= 6 Then
                            B = New Str_BlkRd
                            B.nBlk = CInt(Val(L(0)))

                            ' Only the two low bits of the mode are kept, so a stored Leido flag
                            ' is dropped and every read-once block is read again after a load. Any
                            ' value that matches neither Leer_1_vez nor LeerSiempre becomes
                            ' NoLeer.
                            And1 = Val(L(1)) And 3
                            If And1 = Modelo_Accion_BloquesRd.Leer_1_vez Then
                                B.Modo = Modelo_Accion_BloquesRd.Leer_1_vez
                            ElseIf And1 = Modelo_Accion_BloquesRd.LeerSiempre Then
                                B.Modo = Modelo_Accion_BloquesRd.LeerSiempre
                            Else : B.Modo = Modelo_Accion_BloquesRd.NoLeer
                            End If

                            ' CByte and CInt throw on non-numeric text or an id above 255. Unlike
                            ' the Val calls, they abort the whole load.
                            B.IdPLC = CByte(L(2))
                            B.ComSet = CInt(L(3))
                            B.Re_Lect = CInt(L(4))
                            B.Re_Escr = CInt(L(5))
                            ' Entries are appended in file order, and this order is the scan order
                            ' that GoToNext walks.
                            GL.COM.PLCBlk(nPLC).Add(B)
                        End If
                    End If
                Loop
            End Using
        End If

        'Leyendo config del com
        For i = 0 To MAX_COM
            ' Defaults for every port set: 4800 baud, port 1, side "A". Sets that COM.cfg does not
            ' mention keep these values.
            GL.Ports(i).Baudios = 4800
            GL.Ports(i).Port = 1
            GL.Ports(i).PortPLC = "A"

        Next
        If IO.File.Exists(Ruta + "COM.cfg") Then
            SR_COM = New IO.StreamReader(Ruta + "COM.cfg", System.Text.Encoding.Default)
            ' Each line holds port set index, port number, baud rate and side, the same order
            ' SaveCFG writes.
            Do While Not SR_COM.EndOfStream
                S = SR_COM.ReadLine()
                L = Split(S, vbTab)
                If L.Length >= 4 Then
                    ' The index is not range-checked, so a value outside 0..MAX_COM fails on the
                    ' GL.Ports access.
                    i = Val(L(0))
                    GL.Ports(i).Baudios = Val(L(2))
                    GL.Ports(i).Port = Val(L(1))
                    ' The side is upper-cased because TxVector compares it with "A" and "B".
                    GL.Ports(i).PortPLC = L(3).Trim.ToUpper
                End If
            Loop
            SR_COM.Close()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Overwrites Blk.cfg and COM.cfg with the current lists and port sets, in the layout LoadCfg
    ''' parses. Every controller gets a "[n]" header even when its list is empty.
    ''' </summary>
    Public Function SaveCFG(Optional ByVal Ruta As String = "") As Boolean
        Dim SW As IO.StreamWriter
        Dim i As Integer
        Dim j As Integer
        Dim And1 As Integer
        Dim S As String
        Dim Max As Integer

        ' The path is normalised the same way as in LoadCfg.
        Ruta = Ruta.Trim
        If Ruta = "" Then Ruta = GL.RutaApp
        If Ruta.EndsWith("\") = False Then Ruta = Ruta + "\"

        'Grabando info de los bloques
        If IO.File.Exists(Ruta + "Blk.cfg") Then IO.File.Delete(Ruta + "Blk.cfg")
        SW = New IO.StreamWriter(Ruta + "Blk.cfg", False, System.Text.Encoding.Default)
        For i = 0 To MAX_PLC
            SW.WriteLine("[" + i.ToString + "]")
            Max = GL.COM.PLCBlk(i).Count - 1
            For j = 0 To Max
                ' Only the two low mode bits are written, so the runtime Leido flag is never
                ' saved.
                And1 = GL.COM.PLCBlk(i)(j).Modo And 3
                S = GL.COM.PLCBlk(i)(j).nBlk.ToString + vbTab
                S &= [Enum].Parse(GetType(Modelo_Accion_BloquesRd), And1) & vbTab
                S += GL.COM.PLCBlk(i)(j).IdPLC.ToString + vbTab
                S += GL.COM.PLCBlk(i)(j).ComSet.ToString + vbTab
                S += GL.COM.PLCBlk(i)(j).Re_Lect.ToString + vbTab
                S += GL.COM.PLCBlk(i)(j).Re_Escr.ToString
                SW.WriteLine(S)
            Next
        Next
        SW.Close()

        'Grabando info de los com
        SW = New IO.StreamWriter(Ruta + "COM.cfg", False, System.Text.Encoding.Default)
        ' One line per port set, from 0 to MAX_COM, fields separated by tabs.
        For i = 0 To MAX_COM
            S = i.ToString + vbTab
            S += GL.Ports(i).Port.ToString + vbTab
            S += GL.Ports(i).Baudios.ToString + vbTab
            S += GL.Ports(i).PortPLC
            SW.WriteLine(S)
        Next
        SW.Close()
        Return True
    End Function

    ''' <summary>
    ''' Builds the block grid and shows the dialog modally, so this call returns only when the
    ''' dialog closes. Edits reach the stored configuration through the dialog's events, not through
    ''' a return value.
    ''' </summary>
    Public Sub Configurar()
        Dim CmbModo As Object
        Dim COMs As Object
        Dim Bau As Object
        Dim PLC As Object
        Dim i As Integer
        Dim Nvo As DataGridViewRow
        Dim a As Integer
        Dim b As Integer

        frmCfg = New formCfg
        ' One row per block number, 0 to MAX_BLK. Column 0 holds the number, which CambioPLCa
        ' later reads back as nBlk.
        For i = 0 To MAX_BLK
            Nvo = New DataGridViewRow
            frmCfg.dgvBLKs.Rows.Add(Nvo)
            frmCfg.dgvBLKs.Rows(i).Cells(0).Value = i


        Next

        ' The four combo cells serve as templates. Each row gets its own clone, because one cell
        ' instance cannot sit in several rows.
        CmbModo = New DataGridViewComboBoxCell
        COMs = New DataGridViewComboBoxCell
        Bau = New DataGridViewComboBoxCell
        PLC = New DataGridViewComboBoxCell
        CmbModo.items.add([Enum].GetName(GetType(Modelo_Accion_BloquesRd), Modelo_Accion_BloquesRd.NoLeer))
        CmbModo.items.add([Enum].GetName(GetType(Modelo_Accion_BloquesRd), Modelo_Accion_BloquesRd.LeerSiempre))
        CmbModo.items.add([Enum].GetName(GetType(Modelo_Accion_BloquesRd), Modelo_Accion_BloquesRd.Leer_1_vez))
        ' Port set choices are shown one-based, "1" to MAX_COM+1. TxVector subtracts 1 again when
        ' it picks the set.
        For i = 0 To MAX_COM
            COMs.items.add((i + 1).ToString)
        Next

        ' Columns 4 and 5 offer 0 to 5, which ViewCfg and CambioPLCa use as the read and write
        ' retry counts.
        For i = 0 To 5
            Bau.items.add(i.ToString)
            PLC.items.add(i.ToString)
        Next

        Dim DGVC As Object
        DGVC = New DataGridViewComboBoxCell

        For i = 0 To MAX_BLK
            DGVC = CmbModo.clone
            DGVC.value = [Enum].GetName(GetType(Modelo_Accion_BloquesRd), Modelo_Accion_BloquesRd.NoLeer)
            frmCfg.dgvBLKs.Rows(i).Cells(1) = DGVC

            frmCfg.dgvBLKs.Rows(i).Cells(2).Value = "1"

            DGVC = COMs.clone
            DGVC.value = "1"
            frmCfg.dgvBLKs.Rows(i).Cells(3) = DGVC

            DGVC = Bau.clone
            DGVC.value = "1"
            frmCfg.dgvBLKs.Rows(i).Cells(4) = DGVC

            DGVC = PLC.clone
            DGVC.value = "1"
            frmCfg.dgvBLKs.Rows(i).Cells(5) = DGVC

            ' The last column shows the byte range a block covers, e.g. row 3 gives "48-63".
            a = i * 16
            b = i * 16 + 15
            frmCfg.dgvBLKs.Rows(i).Cells(6).Value = a.ToString + "-" + b.ToString

        Next


        ' The grid opens on controller 0. HuboCambios is cleared after filling so the initial fill
        ' does not count as an edit.
        ViewCfg(0)
        frmCfg.HuboCambios = False
        frmCfg.ShowDialog()
    End Sub

    ''' <summary>
    ''' Clamps a late-bound value to 0..255 before conversion, e.g. 300 gives 255 and -4 gives 0, so
    ''' a grid entry cannot make CByte throw for being out of range.
    ''' </summary>
    Public Function Limita_a_byte(ByVal B As Object) As Byte
        If B > 255 Then Return 255
        If B < 0 Then Return 0
        Return CByte(B)
    End Function

    ''' <summary>
    ''' Sets the active flag and starts the scan tick only if it is not already running. This avoids
    ''' a second loop, since the tick is stopped whenever a handler runs.
    ''' </summary>
    Public Sub IniciarComunicacion()
        GL.Sts.ComunicacionActiva = True

        If TmrDoEvents.Enabled = True Then Exit Sub
        TmrDoEvents.Start()
    End Sub

    ''' <summary>
    ''' Only clears the flag. Each timer handler checks it and exits without restarting anything, so
    ''' the loop stops after the step in progress.
    ''' </summary>
    Public Sub DetenerComunicacion()
        GL.Sts.ComunicacionActiva = False
    End Sub

    ''' <summary>
    ''' nPLC is one-based here, so 1 reads GL.MEM(0). Out-of-range values return 0, which cannot be
    ''' told apart from a real 0; LeerByteSts tells the caller whether the byte is valid.
    ''' </summary>
    Public Function LeerByte(ByVal nPLC As Integer, ByVal Direcc As Integer) As Byte
        nPLC -= 1
        If nPLC > MAX_PLC Or nPLC < 0 Then Return 0
        If Direcc > MAX_MEM Then Return 0
        Return GL.MEM(nPLC).Rd(Direcc).Valor
    End Function
    ''' <summary>
    ''' True only while the byte's last read succeeded, or while failures have not yet passed
    ''' Re_Lect (see AsumeRx).
    ''' </summary>
    Public Function LeerByteSts(ByVal nPLC As Integer, ByVal Direcc As Integer) As Boolean
        nPLC -= 1
        If nPLC > MAX_PLC Or nPLC < 0 Then Return False
        If Direcc > MAX_MEM Then Return False
        If GL.MEM(nPLC).Rd(Direcc).Sts = Modelo_BuenoMalo.Bueno Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Combines the bytes at Direcc and Direcc+1 through the Modelo_Union fields. The upper limit
    ''' keeps Direcc+1 inside the image.
    ''' </summary>
    Public Function Leer16(ByVal nPLC As Integer, ByVal Direcc As Integer) As Short
        nPLC -= 1
        If nPLC > MAX_PLC Or nPLC < 0 Then Return 0
        If Direcc > 8190 Then Return 0
        Dim U As Modelo_Union
        U.Byte0 = GL.MEM(nPLC).Rd(Direcc).Valor
        U.Byte1 = GL.MEM(nPLC).Rd(Direcc + 1).Valor
        Return U.Short0

    End Function

    ''' <summary>
    ''' Valid only if both bytes of the pair are marked Bueno; one bad byte makes the whole value
    ''' bad.
    ''' </summary>
    Public Function Leer16Sts(ByVal nPLC As Integer, ByVal Direcc As Integer) As Boolean
        nPLC -= 1
        If nPLC > MAX_PLC Or nPLC < 0 Then Return False
        If Direcc > 8190 Then Return False
        Dim B As Boolean

        B = True

        If GL.MEM(nPLC).Rd(Direcc).Sts <> Modelo_BuenoMalo.Bueno Then B = False
        If GL.MEM(nPLC).Rd(Direcc + 1).Sts <> Modelo_BuenoMalo.Bueno Then B = False

        Return B
    End Function

    ''' <summary>
    ''' Stages a value in the write image and queues its blocks; EnviarAhora or the next scan with
    ''' WrPendiente set sends it. nPLC indexes GL.MEM directly here, not one-based. Returns False
    ''' when communication is stopped or the address leaves no room for the bytes written.
    ''' </summary>
    Public Overridable Function EscribirPLC(ByVal nPLC As Integer, ByVal Dato As Double, ByVal Direcc As Integer) As Boolean
        Dim Neg As Boolean
        Dim U As Modelo_Union

        If GL.Sts.ComunicacionActiva = False Then Return False

        ' Non-negative values take two bytes, so the last byte written is at most 8190.
        If Direcc > 8189 Or Direcc < 0 Then Return False

        ' Out-of-range values are clamped by calling the method again with the limit, e.g. 70000
        ' is written as 65535.
        If Dato > 65535 Then
            Return EscribirPLC(nPLC, 65535.0, Direcc)
        End If
        If Dato < -65535 Then
            Return EscribirPLC(nPLC, -65535.0, Direcc)
        End If

        ' A negative value is stored as its magnitude plus a third byte of 255, so it needs one
        ' more byte and a lower address limit. For example -300.4 writes 300 into the pair and 255
        ' into Direcc+2.
        If Dato < 0 Then
            Neg = True
            Dato = -Dato
            If Direcc > 8188 Then Return False
        End If

        ' Convert.ToUInt16 rounds to the nearest integer (ties to even) rather than truncating, so
        ' 2.5 becomes 2 and 3.5 becomes 4.
        U.uShrt0 = Convert.ToUInt16(Dato)
        GL.MEM(nPLC).Wr(Direcc + 0).Valor = U.Byte0
        GL.MEM(nPLC).Wr(Direcc + 1).Valor = U.Byte1
        GL.MEM(nPLC).Wr(Direcc + 0).Msk = Modelo_Modo_MskWr.Escribir
        GL.MEM(nPLC).Wr(Direcc + 1).Msk = Modelo_Modo_MskWr.Escribir

        AddBlkWr(nPLC, Direcc)
        AddBlkWr(nPLC, Direcc + 1)

        ' Without the flag, Direcc+2 is left untouched, and a 255 staged there by an earlier
        ' negative write can still be sent.
        If Neg Then
            GL.MEM(nPLC).Wr(Direcc + 2).Valor = 255
            GL.MEM(nPLC).Wr(Direcc + 2).Msk = Modelo_Modo_MskWr.Escribir

            AddBlkWr(nPLC, Direcc + 2)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Same scheme as the Double overload: clamp to ±65535, store the rounded magnitude in two
    ''' bytes, and put 255 in a third byte for negative values.
    ''' </summary>
    Public Overridable Function EscribirPLC(ByVal nPLC As Integer, ByVal Dato As Single, ByVal Direcc As Integer) As Boolean
        Dim Neg As Boolean
        Dim U As Modelo_Union

        If GL.Sts.ComunicacionActiva = False Then Return False

        If Direcc > 8189 Or Direcc < 0 Then Return False

        If Dato > 65535 Then
            Return EscribirPLC(nPLC, 65535.0F, Direcc)
        End If
        If Dato < -65535 Then
            Return EscribirPLC(nPLC, -65535.0F, Direcc)
        End If

        If Dato < 0 Then
            Neg = True
            Dato = -Dato
            If Direcc > 8188 Then Return False
        End If

        U.uShrt0 = Convert.ToUInt16(Dato)
        GL.MEM(nPLC).Wr(Direcc + 0).Valor = U.Byte0
        GL.MEM(nPLC).Wr(Direcc + 1).Valor = U.Byte1
        GL.MEM(nPLC).Wr(Direcc + 0).Msk = Modelo_Modo_MskWr.Escribir
        GL.MEM(nPLC).Wr(Direcc + 1).Msk = Modelo_Modo_MskWr.Escribir

        AddBlkWr(nPLC, Direcc)
        AddBlkWr(nPLC, Direcc + 1)

        If Neg Then
            GL.MEM(nPLC).Wr(Direcc + 2).Valor = 255
            GL.MEM(nPLC).Wr(Direcc + 2).Msk = Modelo_Modo_MskWr.Escribir

            AddBlkWr(nPLC, Direcc + 2)

        End If

        Return True
    End Function

    ''' <summary>
    ''' Writes all eight bytes of the Long. Direcc up to 8183 keeps Direcc+7 at 8190 or below.
    ''' </summary>
    Public Overridable Function EscribirPLC(ByVal nPLC As Integer, ByVal Dato As Long, ByVal Direcc As Integer) As Boolean
        Dim i As Integer
        Dim U As Modelo_Union

        If GL.Sts.ComunicacionActiva = False Then Return False

        If Direcc > 8183 Or Direcc < 0 Then Return False

        ' The eight bytes come from Modelo_Union after Lng is set; no clamping is done for this
        ' type.
        U.Lng = Dato

        GL.MEM(nPLC).Wr(Direcc + 0).Valor = U.Byte0
        GL.MEM(nPLC).Wr(Direcc + 1).Valor = U.Byte1
        GL.MEM(nPLC).Wr(Direcc + 2).Valor = U.Byte2
        GL.MEM(nPLC).Wr(Direcc + 3).Valor = U.Byte3
        GL.MEM(nPLC).Wr(Direcc + 4).Valor = U.Byte4
        GL.MEM(nPLC).Wr(Direcc + 5).Valor = U.Byte5
        GL.MEM(nPLC).Wr(Direcc + 6).Valor = U.Byte6
        GL.MEM(nPLC).Wr(Direcc + 7).Valor = U.Byte7

        For i = 0 To 7
            GL.MEM(nPLC).Wr(Direcc + i).Msk = Modelo_Modo_MskWr.Escribir
            AddBlkWr(nPLC, Direcc + i)
        Next

        Return True

    End Function

    ''' <summary>
    ''' Four-byte form. The 8187 limit keeps Direcc+3 at 8190 or below.
    ''' </summary>
    Public Overridable Function EscribirPLC(ByVal nPLC As Integer, ByVal Dato As Integer, ByVal Direcc As Integer) As Boolean

        Dim U As Modelo_Union

        If GL.Sts.ComunicacionActiva = False Then Return False

        If Direcc > 8187 Or Direcc < 0 Then Return False

        U.Int0 = Dato
        GL.MEM(nPLC).Wr(Direcc + 0).Valor = U.Byte0
        GL.MEM(nPLC).Wr(Direcc + 1).Valor = U.Byte1
        GL.MEM(nPLC).Wr(Direcc + 2).Valor = U.Byte2
        GL.MEM(nPLC).Wr(Direcc + 3).Valor = U.Byte3
        GL.MEM(nPLC).Wr(Direcc + 0).Msk = Modelo_Modo_MskWr.Escribir
        GL.MEM(nPLC).Wr(Direcc + 1).Msk = Modelo_Modo_MskWr.Escribir
        GL.MEM(nPLC).Wr(Direcc + 2).Msk = Modelo_Modo_MskWr.Escribir
        GL.MEM(nPLC).Wr(Direcc + 3).Msk = Modelo_Modo_MskWr.Escribir

        AddBlkWr(nPLC, Direcc)
        AddBlkWr(nPLC, Direcc + 1)
        AddBlkWr(nPLC, Direcc + 2)
        AddBlkWr(nPLC, Direcc + 3)

        Return True

    End Function

    ''' <summary>
    ''' Two-byte unsigned form, stored as is with no sign byte.
    ''' </summary>
    Public Overridable Function EscribirPLC(ByVal nPLC As Integer, ByVal Dato As UShort, ByVal Direcc As Integer) As Boolean
        Dim U As Modelo_Union

        If GL.Sts.ComunicacionActiva = False Then Return False

        If Direcc > 8189 Or Direcc < 0 Then Return False

        U.uShrt0 = Dato
        GL.MEM(nPLC).Wr(Direcc + 0).Valor = U.Byte0
        GL.MEM(nPLC).Wr(Direcc + 1).Valor = U.Byte1
        GL.MEM(nPLC).Wr(Direcc + 0).Msk = Modelo_Modo_MskWr.Escribir
        GL.MEM(nPLC).Wr(Direcc + 1).Msk = Modelo_Modo_MskWr.Escribir
        AddBlkWr(nPLC, Direcc)
        AddBlkWr(nPLC, Direcc + 1)

        Return True
    End Function

    ''' <summary>
    ''' Two-byte signed form; negative values go through Modelo_Union unchanged, unlike the Double
    ''' and Single overloads.
    ''' </summary>
    Public Overridable Function EscribirPLC(ByVal nPLC As Integer, ByVal Dato As Short, ByVal Direcc As Integer) As Boolean
        Dim U As Modelo_Union

        If GL.Sts.ComunicacionActiva = False Then Return False

        If Direcc > 8189 Or Direcc < 0 Then Return False

        U.Short0 = Dato
        GL.MEM(nPLC).Wr(Direcc + 0).Valor = U.Byte0
        GL.MEM(nPLC).Wr(Direcc + 1).Valor = U.Byte1
        GL.MEM(nPLC).Wr(Direcc + 0).Msk = Modelo_Modo_MskWr.Escribir
        GL.MEM(nPLC).Wr(Direcc + 1).Msk = Modelo_Modo_MskWr.Escribir
        AddBlkWr(nPLC, Direcc)
        AddBlkWr(nPLC, Direcc + 1)


        Return True
    End Function

    ''' <summary>
    ''' Single-byte form, limited by MAX_MEM rather than the 8190 bound of the wider types.
    ''' </summary>
    Public Overridable Function EscribirPLC(ByVal nPLC As Integer, ByVal Dato As Byte, ByVal Direcc As Integer) As Boolean

        If GL.Sts.ComunicacionActiva = False Then Return False

        If Direcc > MAX_MEM Or Direcc < 0 Then Return False


        GL.MEM(nPLC).Wr(Direcc).Valor = Dato
        GL.MEM(nPLC).Wr(Direcc).Msk = Modelo_Modo_MskWr.Escribir
        AddBlkWr(nPLC, Direcc)
        Return True
    End Function

    ''' <summary>
    ''' Sending starts at the next scan step. Returns False when communication is stopped, True
    ''' once sending is started.
    ''' </summary>
    Public Function EnviarAhora() As Boolean
        ' Nothing is sent here. The flag makes the next BarridoCfg serve the write queues before
        ' any reads.
        If GL.Sts.ComunicacionActiva = False Then Return False
        GL.Sts.COM.WrPendiente = True
        Return True

    End Function

#Region "Privados"

    ''' <summary>
    ''' Resets every row to NoLeer with "1" in the other columns, then overlays each entry of
    ''' controller nPLC on the row that matches its block number. Rows without an entry therefore
    ''' show defaults rather than another controller's values.
    ''' </summary>
    Private Sub ViewCfg(ByVal nPLC As Integer)

        Dim Cl As Object
        Dim i As Integer
        Dim RD As Str_BlkRd

        Cl = New DataGridViewComboBoxCell
        With frmCfg.dgvBLKs
            For i = 0 To MAX_BLK
                Cl = .Rows(i).Cells(1)
                Cl.value = [Enum].GetName(GetType(Modelo_Accion_BloquesRd), Modelo_Accion_BloquesRd.NoLeer)
                .Rows(i).Cells(2).Value = "1"
                .Rows(i).Cells(3).value = "1"
                .Rows(i).Cells(4).value = "1"
                .Rows(i).Cells(5).value = "1"
            Next

            For i = 0 To GL.COM.PLCBlk(nPLC).Count - 1
                RD = GL.COM.PLCBlk(nPLC)(i)
                ' Masking with 3 drops the Leido flag so the name matches one of the combo items.
                ' The row is addressed by nBlk, so each entry's block number must be 0..MAX_BLK.
                .Item(1, RD.nBlk).Value = [Enum].GetName(GetType(Modelo_Accion_BloquesRd), RD.Modo And 3)


                .Item(2, RD.nBlk).Value = RD.IdPLC
                .Item(3, RD.nBlk).Value = RD.ComSet.ToString
                .Item(4, RD.nBlk).Value = RD.Re_Lect.ToString
                .Item(5, RD.nBlk).Value = RD.Re_Escr.ToString


            Next

            frmCfg.HuboCambios = False

        End With

    End Sub
    ''' <summary>
    ''' Copies port set nComS into the dialog's three fields.
    ''' </summary>
    Private Sub ViewComSet(ByVal nComS As Integer)
        With frmCfg
            .cbBaudios.Text = GL.Ports(nComS).Baudios.ToString
            .cbCOM.Text = GL.Ports(nComS).Port.ToString
            .cbPortPLC.Text = GL.Ports(nComS).PortPLC
        End With

    End Sub

    ''' <summary>
    ''' Queues the 16-byte block that holds Direcc, e.g. address 37 is in block 2. Each block is
    ''' queued at most once, in first-request order, and later writes to it only update the image.
    ''' </summary>
    Private Sub AddBlkWr(ByVal nPLC As Integer, ByVal Direcc As Integer)
        Dim nBlk As Integer

        nBlk = Direcc \ 16
        If GL.COM.Blk2Wr(nPLC).IndexOf(nBlk) < 0 Then
            GL.COM.Blk2Wr(nPLC).Add(nBlk)
        End If

    End Sub

    ''' <summary>
    ''' One scan step. It either sends a single frame and arms TmrTOut, or restarts TmrDoEvents and
    ''' returns, so exactly one timer is left running on each path.
    ''' </summary>
    Private Sub BarridoCfg()
        Dim nPLC_Aux As Integer
        Dim Iaux As Integer
        Dim nWPLC As Integer
        Dim TOut As Integer
        Dim Hay As Boolean

        Dim B As Str_BlkRd

        'Se esta re-configurando? salir de inmediato y apagar la máquina de estados
        'para que empiece cuando configuremos... 
        If GL.Sts.ReconfigurandoCfg = True Then
            ' While the dialog rebuilds a list, the step is skipped and retried on the next tick.
            TmrDoEvents.Start()
            Exit Sub
        End If
        'Analizamos si hay alguna escritura pendiente en vez de que haya que leer...
        If GL.Sts.COM.WrPendiente = True Then

            ' Writes go first, starting with the lowest-numbered controller that has a queued
            ' block.
            For nPLC_Aux = 0 To MAX_PLC
                If GL.COM.Blk2Wr(nPLC_Aux).Count <> 0 Then
                    GL.Sts.COM.nWPLC = nPLC_Aux
                    Exit For
                End If
            Next

            ' No queue is left, so the flag is cleared and reads resume on the next tick.
            If nPLC_Aux > MAX_PLC Then
                GL.Sts.COM.WrPendiente = False
                TmrDoEvents.Start()
                Exit Sub
            End If

            If GL.COM.Blk2Wr(nPLC_Aux).Count <> 0 Then

                nWPLC = GL.Sts.COM.nWPLC
                Iaux = -1

                ' Looks for the read entry with the same block number as the queue head, because
                ' it supplies the controller id and port set for the frame. If several entries
                ' match, the last one wins.
                For nPLC_Aux = 0 To GL.COM.PLCBlk(nWPLC).Count - 1

                    B = GL.COM.PLCBlk(nWPLC)(nPLC_Aux)
                    If B.nBlk = GL.COM.Blk2Wr(nWPLC)(0) Then Iaux = nPLC_Aux
                Next

                GL.Sts.COM.WItem = Iaux
                ' A queued block that has no entry in the list cannot be addressed, so it is
                ' discarded and its staged bytes are never sent.
                If Iaux = -1 Then
                    GL.COM.Blk2Wr(nWPLC).RemoveAt(0)
                    TmrDoEvents.Start()
                    Exit Sub
                End If

                EmpaquetaWr(nWPLC, Iaux)

                ' Timeout scales with the baud rate: 480000 / 4800 = 100 ms, and at 19200 baud 25
                ' ms.
                TOut = 480000 / COM.BaudRate

                TmrTOut.Interval = TOut
                TmrTOut.Start()
                Exit Sub
            Else
                GL.Sts.COM.WrPendiente = False
            End If
        End If

        Do
            ' Skips controllers with empty lists. Passing the last controller wraps to 0 and waits
            ' for the next tick instead of looping forever when no list has entries.
            If GL.COM.PLCBlk(GL.Sts.COM.nPLC).Count = 0 Then
                Hay = False

                GL.Sts.COM.nPLC += 1
                If GL.Sts.COM.nPLC > MAX_PLC Then
                    GL.Sts.COM.nPLC = 0
                    GL.Sts.COM.Item = 0
                    TmrDoEvents.Start()
                    Exit Sub
                End If
            Else
                Hay = True
                Exit Do
            End If

        Loop

        ' A new read is sent only when no transfer is pending. Otherwise the pending state is
        ' dropped, the scan moves to the next entry, and the step ends.
        If Hay = True And GL.Sts.COM.Sts = Modelo_Sts_TxRx.Nada Then
            B = GL.COM.PLCBlk(GL.Sts.COM.nPLC)(GL.Sts.COM.Item)
            ' Bit tests: an entry flagged read-once that has already been read successfully is
            ' skipped without sending anything.
            If (B.Modo And Modelo_Accion_BloquesRd.Leer_1_vez) = Modelo_Accion_BloquesRd.Leer_1_vez Then
                'Si es de modo lectura 1 vez, entonces miro si 'ya está leido.


                If (B.Modo And Modelo_Accion_BloquesRd.Leido) = Modelo_Accion_BloquesRd.Leido Then

                    GL.Sts.COM.Sts = Modelo_Sts_TxRx.Nada
                    GoToNext()
                    TmrDoEvents.Start()
                    Exit Sub
                End If
            End If
            GL.Sts.COM.Sts = Modelo_Sts_TxRx.RxLectura
            EmpaquetaCOM()
        Else
            GL.Sts.COM.Sts = Modelo_Sts_TxRx.Nada

            GoToNext()
            TmrDoEvents.Start()
            Exit Sub
        End If

        ' Same scaling as the write timeout, 100 ms at 4800 baud.
        TOut = 480000 / COM.BaudRate 'Simulando 4800 [bauds] - 20 pares [nibbles] o sea que para 960 [bits] tengo 0.2 [seg]




        TmrTOut.Interval = TOut
        TmrTOut.Start()

    End Sub

    ''' <summary>
    ''' Builds a 20-byte read request for the entry at the scan position: controller id, command,
    ''' block number, 16 zero bytes and a checksum.
    ''' </summary>
    Private Sub EmpaquetaCOM()
        Dim i As Integer
        Dim Addr As Integer
        Dim TX(19) As Byte

        TX(0) = GL.COM.PLCBlk(GL.Sts.COM.nPLC)(GL.Sts.COM.Item).IdPLC
        Addr = GL.COM.PLCBlk(GL.Sts.COM.nPLC)(GL.Sts.COM.Item).nBlk

        ' The block number is split between the command and one byte, e.g. block 300 gives command
        ' 27 and byte 44, and block 200 gives 11 and 200. Blocks from 512 up make CByte overflow.
        If Addr > 255 Then
            TX(1) = 27 'INstruccion COM Bloques +256
            TX(2) = CByte(Addr - 256)
        Else
            TX(1) = 11 'INstruccion COM Bloques +0
            TX(2) = CByte(Addr)
        End If

        ' XOR of bytes 0 to 18, so the XOR of all 20 bytes is 0, the same test AnalizaRx applies
        ' to replies.
        For i = 0 To 18
            TX(19) = TX(19) Xor TX(i)
        Next

        RaiseEvent Interrogando(GL.Sts.COM.nPLC, TX(0), TX(2))
        ' RxLectura must be set before TxVector, which uses it to take the port set from the scan
        ' entry, and it tells AnalizaRx to pass the reply to AsumeRx.
        GL.Sts.COM.Sts = Modelo_Sts_TxRx.RxLectura

        TxVector(TX, GL.Sts.COM.nPLC)

        GL.Sts.COM.Sts = Modelo_Sts_TxRx.RxLectura

    End Sub

    ''' <summary>
    ''' Builds a 20-byte write frame for the head of controller nPLC's queue. Entry nIt, found by
    ''' BarridoCfg, supplies the controller id.
    ''' </summary>
    Private Sub EmpaquetaWr(ByVal nPLC As Integer, ByVal nIt As Integer)
        Dim i As Integer
        Dim Addr As Integer
        Dim Addr512 As Integer
        Dim TX(19) As Byte

        TX(0) = GL.COM.PLCBlk(nPLC)(nIt).IdPLC

        ' Queue entries are block numbers, so block 300 covers image bytes 4800 to 4815 and is
        ' sent with command 26 and byte 44.
        Addr512 = GL.COM.Blk2Wr(nPLC)(0)
        Addr = Addr512 * 16

        If Addr512 > 255 Then
            TX(1) = 26 'INstruccion COM Escritura Bloques +256
            TX(2) = CByte(Addr512 - 256)
        Else
            TX(1) = 10 'INstruccion COM Escritura Bloques +0
            TX(2) = CByte(Addr512)
        End If

        ' Bytes staged for writing are sent with their new value, and the rest with their last
        ' read value, so the whole block is written back.
        For i = 0 To 15
            If GL.MEM(nPLC).Wr(Addr + i).Msk = Modelo_Modo_MskWr.Escribir Then
                TX(3 + i) = GL.MEM(nPLC).Wr(Addr + i).Valor
            Else
                TX(3 + i) = GL.MEM(nPLC).Rd(Addr + i).Valor
            End If
        Next

        For i = 0 To 18
            TX(19) = TX(19) Xor TX(i)
        Next

        RaiseEvent Escribiendo(nPLC, TX(0), TX(2))
        ' TxEscritura makes TxVector take the port set from WItem. Afterwards RxEscritura sends
        ' the reply to AsumeTx.
        GL.Sts.COM.Sts = Modelo_Sts_TxRx.TxEscritura

        TxVector(TX, nPLC)

        GL.Sts.COM.Sts = Modelo_Sts_TxRx.RxEscritura

    End Sub
    ''' <summary>
    ''' Sends one frame on the port set of the current transfer. The port is closed and reopened
    ''' only when its number, baud rate or parity differ from that set.
    ''' </summary>
    Private Sub TxVector(ByVal Tx() As Byte, ByVal nPLC As Integer)
        Dim nComSet As Integer

        'configuramos
        ' A write goes out on the port set of its own block entry, a read on that of the scan's.
        nComSet = GL.COM.PLCBlk(nPLC)(If(GL.Sts.COM.Sts = Modelo_Sts_TxRx.TxEscritura, GL.Sts.COM.WItem, GL.Sts.COM.Item)).ComSet - 1
        ' ComSet is one-based, so ComSet 1 uses GL.Ports(0).
        Dim nComReal As Integer

        nComReal = GL.Ports(nComSet).Port
        ' PortName is expected in the form "COMn", so the digits after "COM" are compared with the
        ' set's port number.
        If COM.PortName.Substring(3).Trim <> nComReal.ToString Then
            If COM.IsOpen Then COM.Close()
        End If

        If COM.BaudRate <> GL.Ports(nComSet).Baudios Then
            If COM.IsOpen Then COM.Close()
        End If

        Dim Pty As String
        ' First letter of the parity name: "E" for Even, "N" for None.
        Pty = COM.Parity.ToString.Substring(0, 1).ToUpper



        ' Side "A" needs even parity and side "B" needs none. Any other side never forces a reopen
        ' but gets no parity when the port is opened.
        If GL.Ports(nComSet).PortPLC = "A" Then
            If Pty <> "E" Then
                If COM.IsOpen Then COM.Close()
            End If
        End If
        If GL.Ports(nComSet).PortPLC = "B" Then
            If Pty <> "N" Then
                If COM.IsOpen Then COM.Close()
            End If
        End If

        If COM.IsOpen = False Then
            COM.BaudRate = GL.Ports(nComSet).Baudios
            COM.DataBits = 8
            COM.PortName = "COM" + nComReal.ToString
            If GL.Ports(nComSet).PortPLC = "A" Then
                COM.Parity = IO.Ports.Parity.Even
            Else
                COM.Parity = IO.Ports.Parity.None
            End If
            ' If the port cannot be opened, ErrorPuerto reports it and nothing is sent. TmrTOut is
            ' still armed by the caller, so a read ends as a timed-out attempt.
            Try
                COM.Open()
            Catch ex As Exception
                RaiseEvent ErrorPuerto(nComReal, ex.Message)
                Exit Sub
            End Try
        End If
        'Aqui es UART por DMA... no es solo un txString
        COM.Write(Tx, 0, 20)


    End Sub

    ''' <summary>
    ''' Reads whatever has arrived and checks it as one 20-byte reply. Only the first 20 bytes are
    ''' used.
    ''' </summary>
    Private Sub AnalizaRx()
        Dim i As Integer
        Dim B(), cs As Byte
        Dim Error_AlgunByte As Boolean

        Error_AlgunByte = False
        If COM.BytesToRead <> 0 Then
            ReDim B(COM.BytesToRead - 1)
            COM.Read(B, 0, B.Length)

            cs = 0
            ' A reply shorter than 20 bytes goes to neither handler. The state stays as it was,
            ' and the next BarridoCfg finds it still set and moves on.
            If B.Length < 20 Then
                Error_AlgunByte = True
            Else : For i = 0 To 19
                    cs = cs Xor B(i)
                Next

                ' A bad checksum is passed on as an error rather than dropped, so the handler can
                ' count the retry.
                If cs <> 0 Then Error_AlgunByte = True
                Select Case GL.Sts.COM.Sts
                    Case Modelo_Sts_TxRx.Nada
                        Beep()
                    Case Modelo_Sts_TxRx.RxEscritura
                        'y dejo la ansiedad de laburar en modo de escritura...
                        'Debo mirar si el cs2= aa
                        If B(3) <> 170 Then Error_AlgunByte = True
                        ' Also counts as an error when byte 3 is not 170.
                        AsumeTx(B, Error_AlgunByte)
                    Case Modelo_Sts_TxRx.RxLectura
                        AsumeRx(B, Error_AlgunByte)
                    Case Modelo_Sts_TxRx.TxEscritura
                        Beep()
                    Case Modelo_Sts_TxRx.TxLectura
                        Beep()
                End Select


            End If
        End If
        ' Every reply, valid or not, schedules the next scan step.
        TmrDoEvents.Start()

    End Sub

    ''' <summary>
    ''' Handles a read reply, or a timeout when Rx is Nothing. Failed attempts since the last good
    ''' reply are counted per controller and block entry. The block's 16 bytes are marked Malo only
    ''' once the count exceeds Re_Lect; until then they keep their previous status.
    ''' </summary>
    Private Sub AsumeRx(ByVal Rx() As Byte, ByVal Er As Boolean)
        Dim i As Integer
        Dim Addr As Integer
        Dim nPLC As Integer
        Dim nIt As Integer
        Dim B, b2 As Str_BlkRd

        ' The reply belongs to the entry at the scan position, which has not moved since
        ' EmpaquetaCOM.
        nPLC = GL.Sts.COM.nPLC
        nIt = GL.Sts.COM.Item

        If Er = True Then
            GL.Sts.COM.CntIntentosRx(nPLC, nIt) += 1

            'Me fijo si supero los intentos, si superó pongo mala la conexión de los bytes
            If GL.Sts.COM.CntIntentosRx(nPLC, nIt) > GL.COM.PLCBlk(nPLC)(nIt).Re_Lect Then
                ' Once the limit is exceeded, e.g. Re_Lect 2 and the third failure, all 16 bytes
                ' of the block are reported invalid.
                b2 = GL.COM.PLCBlk(nPLC)(nIt)
                Addr = b2.nBlk * 16
                For i = 0 To 15
                    GL.MEM(nPLC).Rd(Addr + i).Sts = Modelo_BuenoMalo.Malo
                Next
            End If

        Else
            ' Bytes 3 to 18 of the reply are the block's 16 data bytes.
            b2 = GL.COM.PLCBlk(nPLC)(nIt)
            Addr = b2.nBlk * 16
            For i = 0 To 15
                GL.MEM(nPLC).Rd(Addr + i).Sts = Modelo_BuenoMalo.Bueno
                GL.MEM(nPLC).Rd(Addr + i).Valor = Rx(i + 3)
            Next
            GL.Sts.COM.CntIntentosRx(nPLC, nIt) = 0

            ' And with &HFFFFFFFF (-1 as Integer) leaves Modo unchanged, so any entry with a
            ' non-zero mode gets the Leido flag. BarridoCfg tests that flag to skip read-once
            ' blocks.
            If (b2.Modo And &HFFFFFFFF) <> 0 Then
                B = GL.COM.PLCBlk(nPLC)(nIt)

                B.Modo = b2.Modo Or Modelo_Accion_BloquesRd.Leido
                GL.COM.PLCBlk(nPLC)(nIt) = B
            End If
        End If

        ' The scan advances after success and after failure, so a failing block is retried only
        ' when its turn comes again.
        GoToNext()

        GL.Sts.COM.Sts = Modelo_Sts_TxRx.Nada
    End Sub

    Private Sub AsumeTx(ByVal Rx() As Byte, ByVal Er As Boolean)
        Dim i As Integer
        Dim Addr As Integer
        Dim nPLC As Integer
        Dim nIt As Integer

        ' The write controller and entry set by BarridoCfg, not the read scan position.
        nPLC = GL.Sts.COM.nWPLC
        nIt = GL.Sts.COM.WItem

        If Er = True Then
            GL.Sts.COM.CntIntentosTx(nPLC, nIt) += 1

            'Me fijo si supero los intentos, si superó pongo mala la conexión de los bytes
            If GL.Sts.COM.CntIntentosTx(nPLC, nIt) > GL.COM.PLCBlk(nPLC)(nIt).Re_Escr Then

                ' Write failures past Re_Escr mark the block's read status Malo. The block stays
                ' queued and is sent again on the next scan.
                Addr = GL.COM.PLCBlk(nPLC)(nIt).nBlk * 16
                For i = 0 To 15
                    GL.MEM(nPLC).Rd(Addr + i).Sts = Modelo_BuenoMalo.Malo
                Next
            End If

        Else
            ' On success the 16 staged flags are cleared and the head is removed, so the next
            ' block in the queue is sent next.
            Addr = GL.COM.Blk2Wr(nPLC)(0) * 16
            For i = 0 To 15
                GL.MEM(nPLC).Wr(Addr + i).Msk = Modelo_Modo_MskWr.Conservar
            Next
            GL.COM.Blk2Wr(nPLC).RemoveAt(0)

            GL.Sts.COM.CntIntentosTx(nPLC, nIt) = 0

            ' Addr is reused as a total of queued blocks across all controllers. WrPendiente stays
            ' set while any controller still has one.
            Addr = 0
            For i = 0 To MAX_PLC
                Addr += GL.COM.Blk2Wr(i).Count
            Next

            If Addr = 0 Then GL.Sts.COM.WrPendiente = False
        End If


        GL.Sts.COM.Sts = Modelo_Sts_TxRx.Nada
    End Sub

    ''' <summary>
    ''' Moves to the next entry, or to the first entry of the next controller, wrapping after
    ''' MAX_PLC. For example, with three entries Item 2 becomes Item 0 of nPLC+1.
    ''' </summary>
    Private Sub GoToNext()
        GL.Sts.COM.Item += 1
        If GL.Sts.COM.Item >= GL.COM.PLCBlk(GL.Sts.COM.nPLC).Count Then
            GL.Sts.COM.Item = 0
            GL.Sts.COM.nPLC += 1

            If GL.Sts.COM.nPLC > MAX_PLC Then GL.Sts.COM.nPLC = 0
        End If

    End Sub

#End Region

#Region "Manejo de los eventos de formCFG"

    ''' <summary>
    ''' Stores the dialog's fields into port set nCom_Corresp, then shows set nComS. The port is
    ''' taken from the list position, so index 0 is port 1.
    ''' </summary>
    Private Sub frmCfg_CambioComSet(ByVal nComS As Integer) Handles frmCfg.CambioComSet
        With frmCfg
            GL.Ports(frmCfg.nCom_Corresp).Baudios = CInt(Val(.cbBaudios.Text))
            GL.Ports(frmCfg.nCom_Corresp).Port = .cbCOM.SelectedIndex + 1
            GL.Ports(frmCfg.nCom_Corresp).PortPLC = .cbPortPLC.Text
        End With

        ViewComSet(nComS)
        frmCfg.HuboCambCom = False
    End Sub

    ''' <summary>
    ''' Replaces the list of controller nPLC_Corresp with the grid's rows whose mode is not NoLeer,
    ''' then shows controller nPLC. The flag keeps BarridoCfg off the list while it is rebuilt.
    ''' </summary>
    Private Sub frmCfg_CambioPLCa(ByVal nPLC As Integer) Handles frmCfg.CambioPLCa
        Dim ST As Str_BlkRd

        GL.Sts.ReconfigurandoCfg = True
        ' The scan starts this controller's new list from its first entry, and lets go a reply
        ' still awaited, which refers to the old list.
        If GL.Sts.COM.nPLC = frmCfg.nPLC_Corresp Then
            GL.Sts.COM.Item = 0
            GL.Sts.COM.Sts = Modelo_Sts_TxRx.Nada
        End If
        GL.COM.PLCBlk(frmCfg.nPLC_Corresp).Clear()

        With frmCfg.dgvBLKs
            For i As Integer = 0 To .Rows.Count - 1
                Debug.Print(.Rows(i).Cells(1).Value)
                ' Rows left at NoLeer get no entry, so the list holds only blocks to be read.
                If .Rows(i).Cells(1).Value <> [Enum].GetName(GetType(Modelo_Accion_BloquesRd), Modelo_Accion_BloquesRd.NoLeer) Then

                    ST = New Str_BlkRd

                    ' Column 0 holds the row's block number as set by Configurar.
                    ST.nBlk = .Rows(i).Cells(0).Value
                    Debug.Print(.Rows(i).Cells(2).Value)

                    ' The mode is parsed from its name, so rebuilt entries lose the Leido flag and
                    ' read-once blocks are read again.
                    ST.Modo = [Enum].Parse(GetType(Modelo_Accion_BloquesRd), .Rows(i).Cells(1).Value)
                    ' The id is clamped to 0..255 so a large entry cannot overflow the byte.
                    ST.IdPLC = Limita_a_byte(.Rows(i).Cells(2).Value)
                    ST.ComSet = CInt(.Rows(i).Cells(3).Value)
                    ST.Re_Lect = CInt(.Rows(i).Cells(4).Value)
                    ST.Re_Escr = CInt(.Rows(i).Cells(5).Value)

                    GL.COM.PLCBlk(frmCfg.nPLC_Corresp).Add(ST) 'agregamos

                End If
            Next

        End With

        ' Shows controller nPLC, which may differ from the one just stored.
        ViewCfg(nPLC)
        frmCfg.HuboCambios = False
        GL.Sts.ReconfigurandoCfg = False
    End Sub

    ''' <summary>
    ''' The dialog's Load selects its defaults, so port set 1 is shown once it has loaded.
    ''' </summary>
    Private Sub frmCfg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles frmCfg.Load
        ' Shows port set 0.
        ViewComSet(0)
        frmCfg.HuboCambCom = False
    End Sub

    ''' <summary>
    ''' Saves to RutaApp, since no path is passed.
    ''' </summary>
    Private Sub frmCfg_SalvarAhora() Handles frmCfg.SalvarAhora
        SaveCFG()
    End Sub

#End Region

#Region "Manejo de eventos de ..."
    ''' <summary>
    ''' Stops the tick so it acts as a one-shot. If communication is off, nothing restarts it and
    ''' the loop halts until IniciarComunicacion.
    ''' </summary>
    Private Sub TmrDoEvents_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TmrDoEvents.Elapsed
        TmrDoEvents.Stop()

        If GL.Sts.ComunicacionActiva = False Then Exit Sub
        BarridoCfg()
    End Sub

    ''' <summary>
    ''' No reply began within the timeout. All three timers are stopped so only this path continues.
    ''' </summary>
    Private Sub TmrTOut_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TmrTOut.Elapsed
        TmrTOut.Stop()
        TmrDoEvents.Stop()
        TmrByte.Stop()

        If GL.Sts.ComunicacionActiva = False Then Exit Sub

        ' Only a pending read is handled here, as a failed attempt with no data. A pending write
        ' keeps its state and queue, so BarridoCfg sends the same block again.
        Select Case GL.Sts.COM.Sts

            Case Modelo_Sts_TxRx.Nada
                Beep()
            Case Modelo_Sts_TxRx.RxEscritura
                Beep()
            Case Modelo_Sts_TxRx.RxLectura
                Beep()

                ' Rx is Nothing; AsumeRx reads it only on success, so it is never indexed here.
                AsumeRx(Nothing, True)


            Case Modelo_Sts_TxRx.TxEscritura
                Beep()
            Case Modelo_Sts_TxRx.TxLectura
                Beep()

        End Select

        ' Calls the next scan step directly instead of waiting for TmrDoEvents.
        BarridoCfg()
    End Sub

    ''' <summary>
    ''' The gap after the last chunk has passed, so the reply is taken as complete and analysed.
    ''' </summary>
    Private Sub TmrByte_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles TmrByte.Elapsed
        TmrByte.Stop()
        TmrTOut.Stop()
        TmrDoEvents.Stop()

        If GL.Sts.ComunicacionActiva = False Then Exit Sub
        AnalizaRx()

    End Sub

    ''' <summary>
    ''' Each arriving chunk restarts TmrByte, so the reply is analysed only after a quiet gap. At
    ''' 4800 baud the gap is 24000 / 4800 = 5 ms, and at any speed at least 1 ms.
    ''' </summary>
    Private Sub COM_DataReceived(ByVal sender As System.Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles COM.DataReceived
        ' Stopping TmrTOut means a reply that has started is never treated as a timeout, however
        ' long it takes to finish.
        TmrTOut.Stop()
        TmrByte.Stop()
        TmrDoEvents.Stop()

        Dim Tout As Integer

        Tout = Math.Max(1, 24000 / COM.BaudRate)

        TmrByte.Interval = Tout
        TmrByte.Start()
    End Sub
#End Region

#Region "Eventos externos"
    ''' <summary>
    ''' Raised before each read frame with the controller index, the controller id and the low byte
    ''' of the block number.
    ''' </summary>
    Public Event Interrogando(ByVal nPLC As Integer, ByVal IdPLC As Integer, ByVal nBlk As Integer)
    ''' <summary>
    ''' Raised before each write frame with the same three values.
    ''' </summary>
    Public Event Escribiendo(ByVal nPLC As Integer, ByVal IdPLC As Integer, ByVal nBlk As Integer)
    Public Event FallaEscritura(ByVal nPLC As Integer, ByVal IdPLC As Integer, ByVal nBlk As Integer)
    ''' <summary>
    ''' Raised by TxVector when the port cannot be opened, with the port number and the exception
    ''' message.
    ''' </summary>
    Public Event ErrorPuerto(ByVal nCOM As Integer, ByVal Msg As String)


#End Region


End Class
