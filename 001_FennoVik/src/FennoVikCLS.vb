Partial Public Class FennoVikCLS
    ''' <summary>
    ''' Each FennoVikCLS instance owns its own INI reader, path helper and cipher. IniFile must be
    ''' set on Ini before any read or write.
    ''' </summary>
    Public Ini As New clsIni
    Public Rutas As New clsRutas
    Public Cript As New CriptaCls

    Public Class clsIni
        ''' <summary>
        ''' These are the ANSI Win32 profile functions. FlushPrivateProfileString binds the same
        ''' write entry point with Integer parameters so that zeros can be passed as null section,
        ''' key and value.
        ''' </summary>
        Public Declare Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Public Declare Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        Private Declare Function FlushPrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As Integer, ByVal lpKeyName As Integer, ByVal lpString As Integer, ByVal lpFileName As String) As Integer
        ''' <summary>
        ''' Holds the INI path behind the IniFile property, and every API call in GetIni and PutIni
        ''' passes it.
        ''' </summary>
        Private LC As Modelo_Locales
        Public Property IniFile() As String
            Get
                Return LC.IniFile
            End Get
            Set(ByVal value As String)
                LC.IniFile = value
            End Set
        End Property
        ''' <summary>
        ''' Reads into a 255-space buffer and cuts it to the count of characters the API reports. A
        ''' count of zero, from a missing key or an empty value, falls back to Deflt.
        ''' </summary>
        Public Function GetIni(ByVal Section As String, ByVal Item As String, ByVal Deflt As String) As String
            Dim Sn As String
            Dim Length As Integer
            Sn = Space(255)
            Length = GetPrivateProfileString(Section, Item, Deflt, Sn, 255, LC.IniFile)
            If Length Then
                Sn = Left(Sn, Length)
            Else
                Sn = Deflt
            End If
            Return Sn
        End Function
        Public Sub PutIni(ByVal Section As String, ByVal Item As String, ByVal Value As String)
            WritePrivateProfileString(Section, Item, Value, LC.IniFile)
            Flush()
        End Sub
        ''' <summary>
        ''' Calling the write function with null section, key and value makes Windows flush its
        ''' cached copy of the INI file, so each PutIni change reaches the file at once.
        ''' </summary>
        Private Sub Flush()
            FlushPrivateProfileString(0, 0, 0, LC.IniFile)
        End Sub
        Private Structure Modelo_Locales
            Dim IniFile As String
        End Structure
    End Class
    Public Class clsRutas
        ''' <summary>
        ''' The list is split on commas, and the final entry, a space, is replaced by the double
        ''' quote. The checked set is the listed symbols plus the double quote, and finding any one
        ''' of them makes the name invalid.
        ''' </summary>
        Public Function IsValidForFilename(ByVal FN As String) As Boolean
            Dim CarsA As Array
            Dim LC As Integer
            Dim Cars As String = "\,/,:,*,$,;,&,%,#,|,!,¡,?,¿,<,>,^, "
            CarsA = Split(Cars, ",")
            CarsA(UBound(CarsA)) = """"c
            For LC = 0 To UBound(CarsA)
                If InStr(FN, CarsA(LC)) Then Return False
            Next
            Return True
        End Function
        Public Function CutExt(ByVal FileName As String) As String
            Return System.IO.Path.GetFileNameWithoutExtension(FileName)
        End Function
        Public Function CutPath(ByVal FullPath As String) As String
            Return System.IO.Path.GetFileName(FullPath)
        End Function
        ''' <summary>
        ''' A relative name is resolved against the current directory first, so "a.txt" yields the
        ''' current directory.
        ''' </summary>
        Public Function GetPath(ByVal FullPathFile As String) As String
            Return System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(FullPathFile))
        End Function

        ''' <summary>
        ''' Splits the resolved full path on backslashes, so the first element is the drive, such as
        ''' "C:".
        ''' </summary>
        Public Function GetPathArray(ByVal FullPath As String) As String()
            Return Split(System.IO.Path.GetFullPath(FullPath), "\")
        End Function
        Public Function GetExt(ByVal FullName As String) As String
            Return System.IO.Path.GetExtension(FullName)
        End Function
    End Class
    Public Class CriptaCls
        ''' <summary>
        ''' Di is the plain alphabet that both ciphers index into. Re is the substitution table that
        ''' the Offset overloads read from position Offset onward.
        ''' </summary>
        Private Const Di As String = "aAbBcCdDeEfFgGhHiIjJkKlLmMnNñÑoOpPqQrRsStTuUvVwWxXyYzZ0123456789,;.:-_=º& ()áéíóú@#/\<>$%!¡*+[]~{}ç¨¯´¿?'€¬°±²³µ¶·¸¹º»¼½¾ÀÁÂÃÄÅÆÈÉÊËÌÍÎÏÐÒÓÔÕÖ×ØÙÚÛÜÝÞ"
        Private Const Re As String = "[2wÑ5Mél*NAb>BC-cñ4SD:.e,Edg;hiH_Ijk8KLJn6m0OpPoºá7óíúzqr RQZtTsu3VvWUxYXyG$)(=Ff\#@<a/!¡&%1~+9]ç¿?{´¨}¯€Í'ÞÝÛÆÜ×ØÙÚ¬ÖÒÓÔÕÐÌÎÏÈÉÊÂÃÄÅË¼½¾ÀÁµ¶·¸¹º»°±²³"

        Enum E_Mothod
            Cambio  '=0
            Rotacion  '=1
        End Enum
        Dim EMethod As E_Mothod = E_Mothod.Cambio

        ' ''<summary>
        ' ''Calcula la Rotación para cada Caracter de Clave
        ' ''</summary>
        ' ''<param name="Clave">Clave de Encriptación</param>
        ' ''<returns>Matriz de Rotaciones de cada Caracter</returns>
        Private Function Rotaciones(ByVal Clave As String) As Integer()
            ' Each lower-cased key character becomes a shift from 0 to 31 by keeping the low five
            ' bits of its code. For example, "a" (97) gives 1 and "b" gives 2.
            Dim CCl() As Char = Clave.ToLower.ToCharArray
            Dim LC As Integer
            Dim Sal(CCl.Length - 1) As Integer

            For LC = 0 To CCl.Length - 1
                Sal(LC) = Asc(CCl(LC))
                Sal(LC) = Sal(LC) And 31
            Next
            Return Sal
        End Function

        ''' <summary>
        ''' Moves each character forward in Di by the shift of the key character at the same
        ''' position, repeating the key and wrapping past the end of Di. With key "a", "a" (index 0)
        ''' becomes "A". An empty key returns the text unchanged.
        ''' </summary>
        Public Function EnCrypt(ByVal Ch As String, ByVal Clave As String) As String
            Dim Rot() As Integer
            Dim ChA As Array
            Dim Pc As Integer
            Dim Pd As Integer
            Dim Sal As String
            Dim LC As Integer

            If Clave = "" Then
                Return Ch
            Else
                Rot = Rotaciones(Clave)
                ChA = Ch.ToCharArray
                Pc = 0
                Sal = ""

                For LC = 0 To Ch.ToCharArray.Length - 1
                    Pd = Di.IndexOf(ChA(LC)) + Rot(Pc)
                    If Pd >= Di.Length Then Pd -= Di.Length
                    Sal &= Di.Substring(Pd, 1)
                    Pc += 1
                    If Pc >= Rot.Length Then Pc = 0
                Next
                Return Sal
            End If
        End Function
        ''' <summary>
        ''' Inverse of the key-based EnCrypt: it subtracts the same cycle of shifts and wraps below
        ''' zero, so "A" with key "a" returns "a".
        ''' </summary>
        Public Function UnCrypt(ByVal Ch As String, ByVal Clave As String) As String
            Dim Rot() As Integer
            Dim ChA As Array
            Dim Pc As Integer
            Dim Pd As Integer
            Dim Sal As String
            Dim LC As Integer

            If Clave = "" Then
                Return Ch
            Else
                Rot = Rotaciones(Clave)
                ChA = Ch.ToCharArray
                Pc = 0
                Sal = ""

                For LC = 0 To Ch.ToCharArray.Length - 1
                    Pd = Di.IndexOf(ChA(LC)) - Rot(Pc)
                    If Pd < 0 Then Pd += Di.Length
                    Sal &= Di.Substring(Pd, 1)
                    Pc += 1
                    If Pc >= Rot.Length Then Pc = 0
                Next
                Return Sal
            End If
        End Function
        ''' <summary>
        ''' DD starts with Re from position Offset onward, followed by all of Re, which gives 64
        ''' possible starting points. Di's character at EI maps to DD's character at EI. Characters
        ''' not in Di are dropped, and empty input returns Nothing.
        ''' </summary>
        Public Function EnCrypt(ByVal Ch As String, Optional ByVal Offset As Byte = 0) As String
            Dim TC As String
            Dim TS As String
            Dim EI As Integer
            Dim TL As Long

            Offset = Offset And 63
            Dim DD As String
            DD = Right(Re, Re.Length - Offset) & Re
            For TL = 1 To Ch.Length
                TS = Mid$(Ch, TL, 1)

                For EI = 1 To Len(Di)
                    If TS = Mid(Di, EI, 1) Then
                        TC &= Mid(DD, EI, 1)
                        Exit For
                    End If
                Next EI
            Next TL
            Return TC
        End Function
        ''' <summary>
        ''' Inverse of the Offset EnCrypt: it finds the character among the first Di.Length
        ''' characters of the same DD and returns the Di character at that position.
        ''' </summary>
        Public Function UnCrypt(ByVal Ch As String, Optional ByVal Offset As Byte = 0) As String
            Dim TC As String
            Dim TS As String
            Dim EI As Integer
            Dim TL As Long
            Offset = Offset And 63
            Dim DD As String
            DD = Right(Re, Re.Length - Offset) & Re
            For TL = 1 To Ch.Length
                TS = Mid$(Ch, TL, 1)

                For EI = 1 To Di.Length
                    If TS = Mid(DD, EI, 1) Then
                        TC &= Mid(Di, EI, 1)
                        Exit For
                    End If
                Next EI
            Next TL
            Return TC
        End Function
        ''' <summary>
        ''' Pads Ch with spaces up to Sp characters. An Sp below Len(Ch) hands Space a negative
        ''' count, which it rejects.
        ''' </summary>
        Public Function AddSpaces(ByVal Ch As String, ByVal Sp As Integer)
            Return Ch & Space(Sp - Len(Ch))
        End Function
    End Class
End Class
