''' <summary>
''' Keeps a fixed table of 8192 names indexed by address and moves it between memory, the clipboard,
''' .equs files and assembler source. The clipboard form joins the entries with tabs, and the file
''' form puts one entry on each line. Each writer produces exactly the form its reader accepts.
''' ExtraeEquPrg rebuilds the table from "name EQU address" lines, using clsCompacta to close gaps
''' left by repeated spaces.
''' </summary>
Public Class ClassEQU
    ''' <summary>
    ''' An upper bound of 8191 gives 8192 slots, and the loops below depend on that size.
    ''' </summary>
    Private _EQUs(8191) As String
    Private _EquNombre As String
    Private _EquRuta As String
    Event PasarmeListaEQUs(ByVal Sender As ClassEQU)
    Public Event TomarMiLista(ByVal EQs() As String)

    Public Property NombreEQU() As String
        Get
            Return _EquNombre
        End Get
        Set(ByVal value As String)
            _EquNombre = value
        End Set
    End Property
    Public Property RutaEQU() As String
        Get
            Return _EquRuta
        End Get
        Set(ByVal value As String)
            _EquRuta = value
        End Set
    End Property

    ''' <summary>
    ''' Out-of-range indexes read as "" and writes to them are ignored, so a bad address never
    ''' throws.
    ''' </summary>
    Default Public Property EQU(ByVal Ix As Integer) As String
        Get
            If Ix >= _EQUs.Length Then Return ""
            If Ix < 0 Then Return ""
            Return _EQUs(Ix)
        End Get
        Set(ByVal value As String)
            If Ix < 0 Or Ix >= _EQUs.Length Then Exit Property
            _EQUs(Ix) = value
        End Set
    End Property

    Public Property EQUs() As String()
        Get
            Return _EQUs
        End Get
        Set(ByVal value As String())
            ' An array of any other length is silently dropped, which keeps the table at 8192
            ' entries.
            If value.Length <> _EQUs.Length Then Exit Property
            _EQUs = value
        End Set
    End Property

    Public Sub Portapapeles_a_EQUs()
        Dim s As String = ""
        s = Clipboard.GetText(TextDataFormat.Text)
        ' The text is accepted only if it splits into exactly 8192 fields (8191 tabs); otherwise
        ' the table is unchanged.
        EQUs = Split(s, vbTab)
    End Sub
    Public Sub EQUs_a_Portapapeles()
        Dim s As String = ""
        Dim i As Integer
        For i = 0 To 8190
            s &= _EQUs(i) & vbTab
        Next
        ' After the loop i is 8191, so the last entry is added without a trailing tab.
        s &= _EQUs(i)
        Clipboard.SetText(s, TextDataFormat.Text)
    End Sub

    Public Function CargaEQUs(Optional ByVal Ruta As String = "", Optional ByVal Nombre As String = "") As Boolean
        If Ruta = "" Then Ruta = _EquRuta
        If Nombre = "" Then Nombre = _EquNombre
        Dim d As New System.Windows.Forms.OpenFileDialog
        With d
            .FileName = IO.Path.GetFileNameWithoutExtension(Nombre)
            .Filter = "EQUs (*.equs)|*.equs"
            .InitialDirectory = Ruta
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return False
            Dim R As New IO.StreamReader(.FileName, System.Text.Encoding.Default)
            Dim i As Integer = 0
            Do While Not R.EndOfStream
                ' EQUs returns the array itself, so line n is written straight into address n.
                EQUs(i) = R.ReadLine()
                i += 1
                If i = 8192 Then Exit Do
            Loop
            R.Close()
            ' Only a confirmed load updates the remembered name and folder.
            _EquNombre = IO.Path.GetFileName(.FileName)
            _EquRuta = IO.Path.GetDirectoryName(.FileName)
        End With
        Return True
    End Function

    Public Function SalvaEQUs() As Boolean
        Dim D As New Windows.Forms.SaveFileDialog
        With D
            .FileName = IO.Path.GetFileNameWithoutExtension(_EquNombre)
            .Filter = "EQUs (*.equs)|*.equs"
            .InitialDirectory = _EquRuta
            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Return False
            Dim W As New IO.StreamWriter(.FileName, False, System.Text.Encoding.Default)
            For i As Integer = 0 To EQUs.Length - 1
                W.WriteLine(EQUs(i))
            Next
            W.Close()
        End With
        Return True
    End Function

    Public Sub ExtraeEquPrg(ByVal Archivo As String)
        If Not IO.File.Exists(Archivo) Then Exit Sub   ' si no existe, salida.
        ' The table is emptied first, so only names from this file remain.
        Call ClearEQU
        Dim CP As New clsCompacta
        Using R As New IO.StreamReader(Archivo, System.Text.Encoding.Default)
            Do While Not R.EndOfStream
                Dim L As String = R.ReadLine
                L = L.Trim
                L = L.Replace(vbTab, " ")
                Dim Ar() As String = Split(L)        'Debe contener EQU y direccion
                ' Compaction moves words forward but keeps the length, so "LED  EQU 12" becomes
                ' LED, EQU, 12, "" and puts LED at slot 12.
                Ar = CType(CP.CompactaArray(Ar), String())
                If Ar.Length < 3 Then Continue Do         ' solo EQU, ignora cualquier parametro.
                If Ar(0).StartsWith(";") Then Continue Do 'ignora comentarios.
                If Ar(1).ToLower <> "equ" Then Continue Do
                ' The third word, converted with CInt, is the address; a line whose address is not a
                ' number, or lies outside the table, is skipped.
                If Not IsNumeric(Ar(2)) Then Continue Do
                EQU(CInt(Ar(2))) = Ar(0)              ' la primer palabra.
            Loop
        End Using
    End Sub
    Private Sub ClearEQU()
        For i As Integer = 0 To 8191
            _EQUs(i) = ""
        Next

    End Sub
End Class
