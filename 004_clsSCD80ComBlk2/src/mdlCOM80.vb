' Holds the shared state for serial communication with up to eight PLCs: per-PLC lists of read
' blocks and of block numbers to write, a byte image of each PLC's memory with read status and
' write mask, and retry counters per PLC and block. InicializaVariables must run before any of
' this is used, because until then every array and list in GL is Nothing.
Imports System.Runtime.InteropServices
Module mdlCOM80

    Public Const MAX_MEM As Integer = 8191
    ''' <summary>
    ''' Integer division gives 8191 \ 16 = 511, so block indices 0 to 511 cover 512 groups of 16
    ''' addresses, that is 0 to 8191.
    ''' </summary>
    Public Const MAX_BLK As Integer = MAX_MEM \ 16
    Public Const MAX_PLC As Integer = 7
    ''' <summary>
    ''' Tied to MAX_PLC, so Ports gets one entry per PLC index.
    ''' </summary>
    Public Const MAX_COM As Integer = MAX_PLC

    Friend GL As Globales

    Friend Structure Globales

        Public COM As Str_COM
        Public Ports() As Str_PuertoSerie

        Public Sts As Str_Sts

        Public MEM() As Str_Memorias
        Public RutaApp As String

    End Structure
    Friend Structure Str_COM
        Public TotPLC As Integer
        Friend PLCBlk() As List(Of Str_BlkRd)
        Friend Blk2Wr() As List(Of Integer)
    End Structure

    Friend Structure Str_PuertoSerie
        Public Port As Integer
        Public Baudios As Integer
        Public PortPLC As String
    End Structure


    Friend Structure Str_Sts
        Public ComunicacionActiva As Boolean
        Public ReconfigurandoCfg As Boolean
        Public COM As Str_StsCOM
    End Structure

    Friend Structure Str_StsCOM
        Public nPLC As Integer
        Public Item As Integer
        Public nWPLC As Integer
        Public WItem As Integer

        Public Sts As Modelo_Sts_TxRx
        Public WrPendiente As Boolean
        ''' <summary>
        ''' Indexed as (PLC, block), sized 0..MAX_PLC by 0..MAX_BLK in InicializaVariables.
        ''' </summary>
        Public CntIntentosRx(,) As Integer
        Public CntIntentosTx(,) As Integer
    End Structure
    Friend Enum Modelo_Sts_TxRx
        Nada = 0
        TxLectura
        TxEscritura
        RxLectura
        RxEscritura
    End Enum

    Friend Structure Str_Memorias
        Public Rd() As Str_MemRd
        Public Wr() As Str_MenWrite
    End Structure
    Public Enum Modelo_BuenoMalo
        NoIniciado = 0
        Bueno
        Malo
    End Enum
    Public Enum Modelo_Modo_MskWr As Byte
        Conservar = 0
        Escribir
    End Enum
    Friend Structure Str_BlkRd
        Public Modo As Modelo_Accion_BloquesRd

        Public nBlk As Integer
        Public ComSet As Integer
        Public IdPLC As Byte
        Public Re_Lect As Integer
        Public Re_Escr As Integer

    End Structure
    Public Enum Modelo_Accion_BloquesRd
        NoLeer = 0
        LeerSiempre
        Leer_1_vez
        ''' <summary>
        ''' Leido is set explicitly to 4 rather than following on from Leer_1_vez at 2.
        ''' </summary>
        Leido = 4
    End Enum

    ''' <summary>
    ''' All fields share the same eight bytes, and each starts at the byte offset of its number, so
    ''' Short1 spans Byte1 and Byte2, Int1 spans Byte1 to Byte4, and Lng spans all eight.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)> _
    Public Structure Modelo_Union
        <FieldOffset(0)> Public Byte0 As Byte
        <FieldOffset(1)> Public Byte1 As Byte
        <FieldOffset(2)> Public Byte2 As Byte
        <FieldOffset(3)> Public Byte3 As Byte
        <FieldOffset(4)> Public Byte4 As Byte
        <FieldOffset(5)> Public Byte5 As Byte
        <FieldOffset(6)> Public Byte6 As Byte
        <FieldOffset(7)> Public Byte7 As Byte

        <FieldOffset(0)> Public Short0 As Short
        <FieldOffset(1)> Public Short1 As Short
        <FieldOffset(2)> Public Short2 As Short
        <FieldOffset(3)> Public Short3 As Short

        <FieldOffset(0)> Public uShrt0 As UShort
        <FieldOffset(1)> Public uShrt1 As UShort
        <FieldOffset(2)> Public uShrt2 As UShort
        <FieldOffset(3)> Public uShrt3 As UShort

        <FieldOffset(0)> Public Int0 As Integer
        <FieldOffset(1)> Public Int1 As Integer

        <FieldOffset(0)> Public uInt0 As UInteger
        <FieldOffset(1)> Public uInt1 As UInteger

        <FieldOffset(0)> Public Lng As Long
        <FieldOffset(0)> Public uLng As ULong

    End Structure


    Friend Structure Str_MemRd
        Public Valor As Byte
        Public Sts As Modelo_BuenoMalo
    End Structure

    Friend Structure Str_MenWrite
        Public Valor As Byte
        Public Msk As Modelo_Modo_MskWr
    End Structure

    ''' <summary>
    ''' ReDim bounds are inclusive, so this makes 8 ports, 8 memory images of 8192 Rd and 8192 Wr
    ''' entries, and 8 by 512 retry counters; without Preserve, calling it again clears all existing
    ''' contents.
    ''' </summary>
    Friend Sub InicializaVariables()
        ReDim GL.Ports(MAX_COM)
        ReDim GL.MEM(MAX_PLC)

        ReDim GL.Sts.COM.CntIntentosRx(MAX_PLC, MAX_BLK)
        ReDim GL.Sts.COM.CntIntentosTx(MAX_PLC, MAX_BLK)

        ReDim GL.COM.PLCBlk(MAX_PLC)
        ReDim GL.COM.Blk2Wr(MAX_PLC)

        For n As Integer = 0 To MAX_PLC
            ' ReDim leaves list elements as Nothing, so each list is created here.
            GL.COM.PLCBlk(n) = New List(Of Str_BlkRd)
            GL.COM.Blk2Wr(n) = New List(Of Integer)
            ' New entries start at zero, which means Sts is NoIniciado and Msk is Conservar.
            ReDim GL.MEM(n).Rd(MAX_MEM)
            ReDim GL.MEM(n).Wr(MAX_MEM)
        Next
    End Sub

End Module
