Imports System.Text
Imports System.IO.File

Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Holds one license record in LC. Setting RutaLic loads and checks the file, Activar applies keys
''' to the record, and SaveLicSts writes it back.
''' </summary>
Public Class ClassLic

	''' <summary>
	''' Values are tested as bit flags in AnalNoAct: PorFecha is 1 and PorUsos is 2, so a stored 3
	''' turns on both expiry checks.
	''' </summary>
	Public Enum E_ModoLic
		Ninguna
		PorFecha
		PorUsos
		ActivacionMedianteClave = 4
	End Enum


	''' <summary>
	''' The declared order is the upgrade order Activar follows, since it only moves a license up
	''' these levels; the value is stored as a 4-byte integer at offset 615 of the license file.
	''' </summary>
	Public Enum E_EstadoActivacion
		NoAct
		ActParcial1
		ActParcial2
		ActParcial3
		FullAct
	End Enum


	''' <summary>
	''' Flags recomputed by FechasToSts and UsosToSts from today's date and the use counters; the
	''' read-only properties expose some of them.
	''' </summary>
	Public Structure S_Estados
		Dim FechaRegSup As Boolean		'	Fecha de registro superior a hoy.
		Dim FechaAviSup As Boolean		'	Fecha de aviso superior a hoy, todavia no se ha superado la fecha de Caducidad.
		Dim FechaCadSup As Boolean		'	Fecha de caducidad superior a hoy, la licencia ha caducado.
		Dim FechaUUsSup As Boolean		'	Fecha de ultimo uso superior a hoy, error sincronizaion.
		Dim RelojGoBack As Boolean		'	Reloj retrasado respecto al ultimo dia de ejecución. Hay alguien que hace trampas.

		Dim UsosAvisoSup As Boolean
		Dim UsosCaducSup As Boolean
		Dim ErrorAcceLic As Boolean

		Dim LastMsg As String
	End Structure


	''' <summary>
	''' Six shorts, 12 bytes in the file. DateToSFecha always zeroes the time fields and
	''' SFechaToDate ignores them, so only whole days count.
	''' </summary>
	Public Structure S_Fecha
		Dim Dia As Short
		Dim Mes As Short
		Dim Year As Short
		Dim Hora As Short
		Dim Minuto As Short
		Dim Segundo As Short
	End Structure


	Private Structure S_Locales
		Dim RutaLic As String
		''' <summary>
		''' Creation time, last-write time and attributes are captured when VerificaLic reads the
		''' file, so SaveLicSts can put them back after rewriting it.
		''' </summary>
		Dim ArchLicFecha As Date
		Dim ArchLicFech2 As Date
		Dim ArchLicAtrib As IO.FileAttributes
		Dim RutaApp As String
		''' <summary>
		''' True only when LicDev.lic in the application folder passes the check in GetLicDevelop;
		''' several setters ignore writes while it is False.
		''' </summary>
		Dim LicDev As Boolean
		Dim FechaRegis As S_Fecha
		Dim FechaAviso As S_Fecha
		Dim FechaCaduc As S_Fecha

		Dim FechaUltUs As S_Fecha

		Dim Modalidad As E_ModoLic

		Dim UsuarioReg As String

		''' <summary>
		''' Eight bytes, each character code XORed with its index 0 to 7; the array is allocated in
		''' New.
		''' </summary>
		Dim ClaveAct() As Byte

		''' <summary>
		''' Extension counter and limit; Activar refuses an extension once ExtCnt reaches ExtMax.
		''' </summary>
		Dim ExtCnt As Short
		Dim ExtMax As Short
		''' <summary>
		''' Use thresholds: UsosToSts sets the warning and expiry flags when UsosUsado reaches each
		''' one, equality included.
		''' </summary>
		Dim UsosAviso As Integer
		Dim UsosCaduc As Integer
		Dim UsosUsado As Integer
		Dim LicCaduc As Boolean

		Dim EstActiv As E_EstadoActivacion

		Dim Sts As S_Estados
	End Structure

	''' <summary>
	''' The whole license state; every property and method reads or writes this single value.
	''' </summary>
	Private LC As S_Locales


	''' <summary>
	''' 256-entry lookup tables indexed by a byte in CRC16, one for each half of the running value.
	''' </summary>
	Private auchCRCHi As Byte() = New Byte() { _
	0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
	&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
	&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40, &H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, _
	&H0, &HC1, &H81, &H40, &H1, &HC0, &H80, &H41, &H1, &HC0, &H80, &H41, &H0, &HC1, &H81, &H40 _
}


	Private auchCRCLo As Byte() = New Byte() { _
	&H0, &HC0, &HC1, &H1, &HC3, &H3, &H2, &HC2, &HC6, &H6, &H7, &HC7, &H5, &HC5, &HC4, &H4, _
	&HCC, &HC, &HD, &HCD, &HF, &HCF, &HCE, &HE, &HA, &HCA, &HCB, &HB, &HC9, &H9, &H8, &HC8, _
	&HD8, &H18, &H19, &HD9, &H1B, &HDB, &HDA, &H1A, &H1E, &HDE, &HDF, &H1F, &HDD, &H1D, &H1C, &HDC, _
	&H14, &HD4, &HD5, &H15, &HD7, &H17, &H16, &HD6, &HD2, &H12, &H13, &HD3, &H11, &HD1, &HD0, &H10, _
	&HF0, &H30, &H31, &HF1, &H33, &HF3, &HF2, &H32, &H36, &HF6, &HF7, &H37, &HF5, &H35, &H34, &HF4, _
	&H3C, &HFC, &HFD, &H3D, &HFF, &H3F, &H3E, &HFE, &HFA, &H3A, &H3B, &HFB, &H39, &HF9, &HF8, &H38, _
	&H28, &HE8, &HE9, &H29, &HEB, &H2B, &H2A, &HEA, &HEE, &H2E, &H2F, &HEF, &H2D, &HED, &HEC, &H2C, _
	&HE4, &H24, &H25, &HE5, &H27, &HE7, &HE6, &H26, &H22, &HE2, &HE3, &H23, &HE1, &H21, &H20, &HE0, _
	&HA0, &H60, &H61, &HA1, &H63, &HA3, &HA2, &H62, &H66, &HA6, &HA7, &H67, &HA5, &H65, &H64, &HA4, _
	&H6C, &HAC, &HAD, &H6D, &HAF, &H6F, &H6E, &HAE, &HAA, &H6A, &H6B, &HAB, &H69, &HA9, &HA8, &H68, _
	&H78, &HB8, &HB9, &H79, &HBB, &H7B, &H7A, &HBA, &HBE, &H7E, &H7F, &HBF, &H7D, &HBD, &HBC, &H7C, _
	&HB4, &H74, &H75, &HB5, &H77, &HB7, &HB6, &H76, &H72, &HB2, &HB3, &H73, &HB1, &H71, &H70, &HB0, _
	&H50, &H90, &H91, &H51, &H93, &H53, &H52, &H92, &H96, &H56, &H57, &H97, &H55, &H95, &H94, &H54, _
	&H9C, &H5C, &H5D, &H9D, &H5F, &H9F, &H9E, &H5E, &H5A, &H9A, &H9B, &H5B, &H99, &H59, &H58, &H98, _
	&H88, &H48, &H49, &H89, &H4B, &H8B, &H8A, &H4A, &H4E, &H8E, &H8F, &H4F, &H8D, &H4D, &H4C, &H8C, _
	&H44, &H84, &H85, &H45, &H87, &H47, &H46, &H86, &H82, &H42, &H43, &H83, &H41, &H81, &H80, &H40 _
}


	Public Event Activacion(ByVal Activado As Boolean)


	Public Property RutaAplicacion() As String
		Get
			Return LC.RutaApp
		End Get
		Set(ByVal Ruta As String)
			LC.RutaApp = Ruta
		End Set
	End Property

	' *****************************************************************
	' Estados de funcionamiento, cuando ya se han realizado todos
	' los ajustes necesarios a la licencia y al momento actual.
	' *****************************************************************
	Public ReadOnly Property LicCaducada() As Boolean
		Get
			Return LC.LicCaduc
		End Get
	End Property

	Public ReadOnly Property Ultmensaje() As String
		Get
			Return LC.Sts.LastMsg
		End Get
	End Property

	Public Property ExtensionesMax() As Short
		Get
			Return LC.ExtMax
		End Get
		Set(ByVal Num As Short)
			LC.ExtMax = Num
		End Set
	End Property

	Public Property ExtensionesUsadas() As Short
		Get
			Return LC.ExtCnt
		End Get
		Set(ByVal Num As Short)
			LC.ExtCnt = Num
		End Set
	End Property


	Public ReadOnly Property ErrArchivoLic() As Boolean
		Get
			Return LC.Sts.ErrorAcceLic
		End Get
	End Property

	Public ReadOnly Property RelojAtrasado() As Boolean
		Get
			Return LC.Sts.RelojGoBack
		End Get
	End Property

	Public ReadOnly Property AvisarVencimientoUsos() As Boolean
		Get
			Return LC.Sts.UsosAvisoSup
		End Get
	End Property

	Public ReadOnly Property AvisarVencimientoFecha() As Boolean
		Get
			Return LC.Sts.FechaAviSup
		End Get
	End Property

	''' <summary>
	''' Like the other guarded setters below, this changes nothing unless the developer license was
	''' verified.
	''' </summary>
	Public Property EstadoAct() As E_EstadoActivacion
		Get
			Return LC.EstActiv
		End Get
		Set(ByVal Es As E_EstadoActivacion)
			If Not LC.LicDev Then
			Else
				LC.EstActiv = Es
			End If
		End Set
	End Property

	Public Property UsosUsado() As Integer
		Get
			Return LC.UsosUsado
		End Get
		Set(ByVal Num As Integer)
			If Not LC.LicDev Then
			Else
				LC.UsosUsado = Num
			End If
		End Set
	End Property

	Public Property UsosCaduc() As Integer
		Get
			Return LC.UsosCaduc
		End Get
		Set(ByVal Num As Integer)
			If Not LC.LicDev Then
			Else
				LC.UsosCaduc = Num
			End If
		End Set
	End Property

	''' <summary>
	''' Unlike UsosCaduc, this setter takes effect without the developer license. The same holds for
	''' FechaAviso, FechaRegistro, Modalidad and the extension counts.
	''' </summary>
	Public Property UsosAviso() As Integer
		Get
			Return LC.UsosAviso
		End Get
		Set(ByVal Num As Integer)
			LC.UsosAviso = Num
		End Set
	End Property

	Public Property FechaUltUso() As Date
		Get
			' Throws if the stored day, month and year do not form a valid Date, as with the
			' default all-zero structure before any license is loaded or set.
			Return SFechaToDate(LC.FechaUltUs)
		End Get
		Set(ByVal Dt As Date)
			If Not LC.LicDev Then
			Else
				LC.FechaUltUs = DateToSFecha(Dt)
			End If
		End Set
	End Property

	Public Property FechaCaduc() As Date
		Get
			Return SFechaToDate(LC.FechaCaduc)
		End Get
		Set(ByVal Dt As Date)
			If Not LC.LicDev Then
			Else
				LC.FechaCaduc = DateToSFecha(Dt)
			End If
		End Set
	End Property

	Public Property FechaAviso() As Date
		Get
			Return SFechaToDate(LC.FechaAviso)
		End Get
		Set(ByVal Dt As Date)
			LC.FechaAviso = DateToSFecha(Dt)
		End Set
	End Property

	Public Property FechaRegistro() As Date
		Get
			Return SFechaToDate(LC.FechaRegis)
		End Get
		Set(ByVal Dt As Date)
			LC.FechaRegis = DateToSFecha(Dt)
		End Set
	End Property

	Public Property RutaLic() As String
		Get
			Return LC.RutaLic
		End Get
		Set(ByVal Ruta As String)
			LC.RutaLic = Ruta
			' Setting the path loads and checks the file at once through VerificaLic, which may
			' count a use and rewrite the file.
			VerificaLic()
		End Set
	End Property

	Public Property UsuarioReg() As String
		Get
			Return LC.UsuarioReg.Trim
		End Get
		Set(ByVal Usu As String)
			' Padded with spaces and then cut, so the stored name is always exactly 512
			' characters, the size of its field in the file: 'Ana' becomes 'Ana' plus 509 spaces.
			Usu &= Space(512)
			LC.UsuarioReg = Usu.Substring(0, 512)
		End Set
	End Property

	Public Property Modalidad() As E_ModoLic
		Get
			Return LC.Modalidad
		End Get
		Set(ByVal Md As E_ModoLic)
			LC.Modalidad = Md
		End Set
	End Property

	Public Property ClaveActivacion() As String
		Get
			' Without the developer license, the stored key is shown as eight spaces.
			If Not LC.LicDev Then Return "        "

			Dim I As Integer, Ss As String
			Dim Ci As String

			Ss = ""
			For I = 0 To 7
				' Undoes the per-index XOR applied when the key was stored.
				Ci = Chr(LC.ClaveAct(I) Xor I)
				Ss &= Ci
			Next
			Return Ss.Trim.ToUpper
		End Get
		Set(ByVal Ss As String)
			Dim I As Integer, Nxt As String

			If Not LC.LicDev Then
			Else
				' Input is padded with spaces or cut to 8 characters, so 'AB12' becomes 'AB12
				' '.
				If Ss.Length <> 8 Then
					Ss &= Space(8)
					Ss = Ss.Substring(0, 8)
				End If
				Ss = Ss.ToUpper
				For I = 0 To 7
					Nxt = Ss.Substring(I, 1)

					' The same index XOR that the getter and Activar reverse.
					LC.ClaveAct(I) = Asc(Nxt) Xor I
				Next
			End If
		End Set
	End Property

	Public Function SaveLicSts() As Boolean

		' Without a path nothing is written and False is returned; VerificaLic stores the negation
		' of this result in ErrorAcceLic.
		If LC.RutaLic = "" Then Return False

		Dim Bf() As Byte
		Dim Fis As IO.FileStream

		Bf = PackLic()

		Fis = New IO.FileStream(LC.RutaLic, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
		Fis.Write(Bf, 0, Bf.Length)
		Fis.Close()
		' Puts back the attributes and times captured by VerificaLic, or the constructor's Now if
		' no file was read, so the rewrite leaves them as they were.
		SetAttributes(LC.RutaLic, LC.ArchLicAtrib)
		SetCreationTime(LC.RutaLic, LC.ArchLicFecha)
		SetLastWriteTime(LC.RutaLic, LC.ArchLicFech2)
		Return True
	End Function

	'	Recibe una clave de activacion o extension del soporte tecnico.
	'	Está creada en función del FEAT indicado.
	'	El otro dato necesario es la CLAVE DE ACTIVACION.
	'	Devuelve estado sobre la activación y extensión.
	Public Function Activar(ByVal Clave As String, Optional ByVal AsumirEsta As Boolean = False) As Boolean

		Dim W16 As Short
		Dim X As Integer, Y As Integer
		Dim CltB As Byte()
		Dim Dt(11) As Byte
		Dim Bf16 As Byte()
		Dim B32 As Base32
		Dim WintFeat As Short
		Dim IntFeat As Integer
		Dim S As String
		Dim DiasPorUsos As Integer, DiasPorTiempo As Integer, DiasAcumul As Integer, DiasExtend As Integer
		Dim DtFechas As Date, DtMax As Date, Dt2 As Date
		Dim Sf As S_Fecha
		Dim UsosPorTiempo As Integer, UsosPorUsos As Integer, UsosAcumul As Integer

		Dim EstActiv0 As E_EstadoActivacion

		'	Comprobaciones iniciales.
		If Clave = "" Then
			LC.Sts.LastMsg = "No hay clave"
			Return False
		End If

		' A fully activated license accepts no more keys, not even extensions, and this path
		' reports success.
		If LC.EstActiv = E_EstadoActivacion.FullAct Then
			LC.Sts.LastMsg = "Ya está activada"
			Return True
		End If

		' Separators are dropped first, so 'ABCD-EFGH-1234-WXYZ' and 'ABCDEFGH1234WXYZ' both reach
		' the 16-character check.
		Clave = Clave.Trim
		Clave = Clave.Replace("-", "")
		Clave = Clave.Replace(".", "")
		Clave = Clave.Replace(" ", "")
		If Clave.Length > 16 Then
			LC.Sts.LastMsg = "Mas de 16 caracteres"
			Return False
		End If
		If Clave.Length < 16 Then
			LC.Sts.LastMsg = "Menos de 16 caracteres"
			Return False
		End If


		If AsumirEsta Then '	Instalación del ejecutable, en esta máquina, convertir STRING en BYTES.
			' In this mode the first 8 characters become the stored key with no CRC check; only
			' the low byte of each UTF-16 char is kept, XORed with its index.
			For X = 0 To 7
				CltB = BitConverter.GetBytes(Clave(X))
				LC.ClaveAct(X) = CltB(0) Xor X
			Next
			Return True
		End If

		'	Ver si coincide con LC.CtaveAct.
		S = ""
		' The stored key is uppercased before the compare, so the first 8 characters of Clave must
		' be upper case to match.
		For X = 0 To 7
			S &= Chr(LC.ClaveAct(X) Xor X)
		Next
		S = S.ToUpper
		If S <> Clave.Substring(0, 8) Then
			LC.Sts.LastMsg = "La clave no coincide"
			Return False
		End If

		B32 = New Base32
		' Characters 9 to 12 are the hex digits of the check value XORed with &HA50F; CInt throws
		' if they are not valid hex.
		Y = CInt("&h" & Clave.Substring(8, 4))
		Y = Y Xor &HA50F

		' Keeps only the low two bytes and reads them as a signed Short to match CRC16's result:
		' 'FFFF' gives &HFFFF Xor &HA50F = &H5AF0, which is 23280, while any value of &H8000 or
		' more becomes negative.
		Bf16 = BitConverter.GetBytes(Y)
		Bf16(2) = 0
		Bf16(3) = 0
		W16 = BitConverter.ToInt16(Bf16, 0)


		' The last four characters are the feature value in Base32, as written by
		' CrearClaveSegunFeat.
		IntFeat = CInt(B32.B32ToLng(Right(Clave, 4)))

		' The CRC input is 12 bytes, the 8 key characters followed by the 4 feature characters,
		' the same bytes CrearClaveSegunFeat hashes.
		For X = 0 To 7
			Dt(X) = Asc(Clave.Substring(X, 1))
		Next
		For X = 0 To 3
			Dt(X + 8) = CByte(Asc(Clave.Substring(X + 12, 1)))
		Next

		If CRC16(Dt) <> W16 Then
			LC.Sts.LastMsg = "Clave erronea"
			Return False
		End If

		DiasPorUsos = 0
		DiasPorTiempo = 0
		'	Estado resultante de la activación.
		EstActiv0 = E_EstadoActivacion.NoAct

		' Bits 10 and up select the kind of key and the low 10 bits carry its amount: feature
		' &H40A gives group &H400 and an amount of 10.
		X = IntFeat And &HFFC00

		Select Case X
			' No extension and no level, so such a key ends in the final False.
			Case &H0

			' This amount moves the warning and expiry dates.
			Case &H400
				'	DiasPorUsos
				DiasPorUsos = IntFeat And &H3FF

			' This amount raises the warning and expiry use counts.
			Case &H800
				DiasPorTiempo = IntFeat And &H3FF

			' Both extensions at once, with the same amount.
			Case &HC00
				DiasPorUsos = IntFeat And &H3FF
				DiasPorTiempo = IntFeat And &H3FF

			' Activation-level keys; an unlisted low value leaves EstActiv0 at NoAct, so the key
			' has no effect.
			Case &HF000
				X = IntFeat And &H3FF
				Select Case X
					Case &H0
						EstActiv0 = E_EstadoActivacion.ActParcial1
					Case &H1
						EstActiv0 = E_EstadoActivacion.ActParcial2
					Case &H2
						EstActiv0 = E_EstadoActivacion.ActParcial3
					Case &H10
						EstActiv0 = E_EstadoActivacion.FullAct
				End Select
			Case Else
				LC.Sts.LastMsg = "Clave inválida"
				Return False
		End Select

		If LC.LicCaduc Then

		End If

		' Any extension consumes one slot of ExtMax, even when both kinds apply.
		If DiasPorUsos <> 0 Or DiasPorTiempo <> 0 Then

			If LC.ExtCnt >= LC.ExtMax Then
				LC.Sts.LastMsg = "No se admiten mas extensiones"
				Return False
			End If

			LC.ExtCnt += 1

			' The gap between warning and expiry dates is kept. With warning on 10 Jan, expiry on
			' 20 Jan, today 15 Jan and 10 days, the start is today, giving a warning on 25 Jan and
			' expiry on 4 Feb.
			If DiasPorUsos <> 0 Then
				'	Calcular nuevas fechas, para extender licencia.
				DtFechas = SFechaToDate(LC.FechaAviso)
				Dt2 = SFechaToDate(LC.FechaCaduc)
				X = DateDiff(DateInterval.Day, DtFechas, Dt2)

				Sf = DateToSFecha(Now)
				DtMax = SFechaToDate(Sf)

				' If the warning date is already past, the extension counts from today instead of
				' from the warning date.
				Y = DateDiff(DateInterval.Day, DtMax, DtFechas)
				If Y < 0 Then
					Y = 0
					DtFechas = DtMax
					Dt2 = DtFechas
				End If
				Y = DiasPorUsos
				DiasAcumul = DiasPorUsos + X

				DtFechas = DateAdd(DateInterval.Day, Y, DtFechas)
				Dt2 = DtFechas
				Dt2 = DateAdd(DateInterval.Day, X, Dt2)

				LC.FechaAviso = DateToSFecha(DtFechas)
				LC.FechaCaduc = DateToSFecha(Dt2)

				LC.Sts.FechaAviSup = False
				LC.Sts.FechaCadSup = False
				LC.LicCaduc = False
			End If

			' With warning at 50 uses, expiry at 60, 55 used and an amount of 20, the warning is
			' passed, so the new limits count from usage: 55+20 = 75 and 10+55+20 = 85. Otherwise
			' both limits simply grow by 20.
			If DiasPorTiempo <> 0 Then

				UsosAcumul = LC.UsosCaduc - LC.UsosAviso
				UsosPorUsos = LC.UsosAviso - LC.UsosUsado

				If UsosPorUsos < 0 Then
					'	avisosupersado y usado superior al aviso.
					DiasPorUsos = LC.UsosUsado
					UsosAcumul = UsosAcumul + LC.UsosUsado
					DiasPorUsos += DiasPorTiempo
					UsosAcumul = UsosAcumul + DiasPorTiempo
					LC.UsosAviso = DiasPorUsos
					LC.UsosCaduc = UsosAcumul
				Else
					'	Aviso y caduc.
					LC.UsosAviso = LC.UsosAviso + DiasPorTiempo
					LC.UsosCaduc = LC.UsosCaduc + DiasPorTiempo
				End If

				LC.Sts.FechaAviSup = False
				LC.Sts.FechaCadSup = False
				LC.LicCaduc = False
			End If

			' The new limits are written to the license file before success is reported.
			SaveLicSts()
			LC.Sts.LastMsg = "Licencia extendida"
			Return True
		End If

		' Each level applies only from a lower current level, so a key for the same or a lower
		' level changes nothing; FullAct applies from any state.
		Select Case EstActiv0
			'	IntFeat, cual es el siguiente estado.
			Case E_EstadoActivacion.ActParcial1
				Select Case LC.EstActiv
					Case E_EstadoActivacion.NoAct
						LC.EstActiv = E_EstadoActivacion.ActParcial1
						SaveLicSts()
						LC.Sts.LastMsg = "Licencia activada niver 1"
				End Select

			Case E_EstadoActivacion.ActParcial2
				Select Case LC.EstActiv
					Case E_EstadoActivacion.NoAct, E_EstadoActivacion.ActParcial1
						LC.EstActiv = E_EstadoActivacion.ActParcial2
						SaveLicSts()
						LC.Sts.LastMsg = "Licencia activada niver 2"
				End Select

			Case E_EstadoActivacion.ActParcial3
				Select Case LC.EstActiv
					Case E_EstadoActivacion.NoAct, E_EstadoActivacion.ActParcial1, E_EstadoActivacion.ActParcial2
						LC.EstActiv = E_EstadoActivacion.ActParcial3
						SaveLicSts()
						LC.Sts.LastMsg = "Licencia activada niver 3"
				End Select

			Case E_EstadoActivacion.FullAct
				LC.EstActiv = E_EstadoActivacion.FullAct
				SaveLicSts()
				LC.Sts.LastMsg = "Licencia activada"
		End Select

		' Activation paths all end here with False; the new level shows in EstadoAct and the
		' message in Ultmensaje.
		Return False
	End Function

	'	Crea la clave de activacion, segun el valor del FEAT recibido.
	'	La misma clave existente se usa, solo crea la clave de control.
	Public Function CrearClave(ByVal Feat As Integer) As String
		' Only a verified developer license may generate keys; otherwise the result is Nothing.
		If Not LC.LicDev Then Return Nothing
		Return CrearClaveSegunFeat(Feat)
	End Function

	Public Shadows Sub Dispose()
		MyBase.Finalize()
	End Sub

	'' *********************************************************
	'' Fecha de instalación del Sistema.
	'' *********************************************************
	Function FechaDisco() As String
		Dim Ss As String

		' CodeBase is a file URI; GetDirectoryName turns it into a path starting with file:\,
		' which is removed before taking the drive root, whose creation time is returned as
		' culture-formatted text.
		Ss = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase)
		Ss = Ss.Replace("file:\", "")
		Ss = IO.Directory.GetDirectoryRoot(Ss)
		Ss = IO.Directory.GetCreationTime(Ss).ToString
		Return Ss
	End Function

	'	Crea la clave de activacion, segun el valor del FEAT recibido.
	'	La misma clave existente se usa, solo crea la clave de control.
	Private Function CrearClaveSegunFeat(ByVal Feat As Integer) As String
		Dim Dt(11) As Byte
		Dim B32 As Base32
		Dim S32 As String
		Dim SCrc As String
		Dim W16 As Integer
		Dim ClaveAct As String

		'	Este feat tiene algun error ?
		'	Sólo hay que ver los bits de la clave de extensiones y activaciones.
		ClaveAct = ClaveActivacion
		' Accepts the same feature values that Activar understands, so a key produced here always
		' decodes to a known action; any other value returns the text 'Error cfg' instead of a
		' key.
		Select Case Feat And &HFFC00
			Case &H0, &H400, &H800, &HC00
				'	Válido

			Case &HF000
				Select Case Feat And &H3FF
					Case &H0, &H1, &H2, &H10
						'	Válido

					Case Else
						Return "Error cfg"
				End Select

			Case Else
				Return "Error cfg"

		End Select

		'	Feat.
		B32 = New Base32
		' The Base32 text is left-padded with zeros and cut to its last 4 characters, the fixed
		' width Activar reads back.
		S32 = B32.LngToB32(Feat, -1)
		B32 = Nothing
		S32 = "0000" & S32
		S32 = Right(S32, 4)

		'	Clave.
		For W16 = 0 To 7
			Dt(W16) = Asc(ClaveAct.Substring(W16, 1))
		Next
		For W16 = 0 To 3
			Dt(W16 + 8) = Asc(S32.Substring(W16, 1))
		Next

		' W16 is an Integer holding the signed CRC, so for -1 the XOR gives &HFFFF5AF0 and Right
		' keeps '5AF0', the low 16 bits.
		W16 = CRC16(Dt)
		W16 = W16 Xor &HA50F
		SCrc = "0000" & Hex(W16)
		SCrc = Right(SCrc, 4)
		' The result has the form KKKK-KKKK-CCCC-FFFF: key, check value, then feature.
		ClaveAct = ClaveAct.Substring(0, 4) & "-" & ClaveAct.Substring(4) & "-"
		ClaveAct &= SCrc & "-" & S32
		ClaveAct = ClaveAct.ToUpper
		Return ClaveAct
	End Function

	Private Function DateToSFecha(ByVal Dt As Date) As S_Fecha
		Dim Sf As S_Fecha

		With Sf
			.Dia = Dt.Day
			.Mes = Dt.Month
			.Year = Dt.Year
			.Hora = 0
			.Minuto = 0
			.Segundo = 0
		End With
		Return Sf
	End Function

	Private Function SFechaToDate(ByVal SF As S_Fecha) As Date
		Dim Dt As Date

		Dt = New Date(SF.Year, SF.Mes, SF.Dia, 0, 0, 0)
		Return Dt
	End Function

	''' <summary>
	''' Runs on every RutaLic assignment. A missing, short or corrupted file marks the license
	''' expired and not activated; otherwise the record is decoded and the flags are recomputed.
	''' </summary>
	Private Sub VerificaLic()
		Dim Crc As Short
		Dim CrcBf() As Byte
		Dim EstActiv0 As E_EstadoActivacion
		Dim X As Integer
		Dim B As Byte

		' Only this case sets ErrorAcceLic to True directly.
		If Not IO.File.Exists(LC.RutaLic) Then
			LC.LicCaduc = True
			LC.EstActiv = E_EstadoActivacion.NoAct
			LC.Sts.ErrorAcceLic = True

		Else
			LC.ArchLicAtrib = GetAttributes(LC.RutaLic)
			LC.ArchLicFecha = GetCreationTime(LC.RutaLic)
			LC.ArchLicFech2 = GetLastWriteTime(LC.RutaLic)
			Dim Bf() As Byte = ReadAllBytes(LC.RutaLic)

			' A file shorter than the fixed record counts as expired and not activated, without
			' setting ErrorAcceLic.
			If Bf.Length < 618 Then
				LC.LicCaduc = True
				LC.EstActiv = E_EstadoActivacion.NoAct

			Else
				' Byte 0 must equal the low byte of ((CRC byte 1 + CRC byte 2) >> 1) + 1; for &H10
				' and &H20 that is (16+32)>>1 = 24, plus 1 gives 25.
				B = Bf(0)
				Crc = CShort(Bf(1)) + CShort(Bf(2))

				Crc >>= 1
				Crc += 1
				CrcBf = BitConverter.GetBytes(Crc)
				If CrcBf(0) <> B Then
					LC.LicCaduc = True
					LC.EstActiv = E_EstadoActivacion.NoAct

				Else
					' The stored CRC is read before decoding. CodeBf leaves bytes 0 to 2 alone,
					' and XOR with the same seeds restores the plain bytes that PackLic
					' checksummed.
					Crc = BitConverter.ToInt16(Bf, 1)
					CodeBf(Bf, B, Bf(1))
					If Crc <> CRC16(Bf, 3) Then
						LC.LicCaduc = True
						LC.EstActiv = E_EstadoActivacion.NoAct

					Else
						' Offsets mirror PackLic: mode 3, dates at 7, 19 and 31, extension counts
						' at 43 and 45, use thresholds at 47 and 51, name 55 to 566, uses 567,
						' last use 571, key 583, state 615.
						LC.Modalidad = BitConverter.ToInt32(Bf, 3)
						LC.FechaRegis = Byte_to_SFecha(Bf, 7)
						LC.FechaAviso = Byte_to_SFecha(Bf, 19)
						LC.FechaCaduc = Byte_to_SFecha(Bf, 31)
						LC.ExtCnt = BitConverter.ToInt16(Bf, 43)
						LC.ExtMax = BitConverter.ToInt16(Bf, 45)
						LC.UsosAviso = BitConverter.ToInt32(Bf, 47)
						LC.UsosCaduc = BitConverter.ToInt32(Bf, 51)
						LC.UsuarioReg = BytesToString(Bf, 55, 566)
						LC.UsosUsado = BitConverter.ToInt32(Bf, 567)
						LC.FechaUltUs = Byte_to_SFecha(Bf, 571)

						For W16 As Integer = 0 To 7
							LC.ClaveAct(W16) = Bf(W16 + 583)
						Next
						LC.EstActiv = BitConverter.ToInt32(Bf, 615)

						' With no license mode, nothing expires and no use is counted or saved.
						If LC.Modalidad = E_ModoLic.Ninguna Then
							LC.LicCaduc = False

						Else
							FechasToSts()
							UsosToSts()

							' The last-use date moves to today only when the clock was not found
							' behind it.
							If Not LC.Sts.RelojGoBack Then LC.FechaUltUs = DateToSFecha(Now)

							LC.LicCaduc = False

							' ActParcial3 has no case, so it stays unexpired and the file is not
							' rewritten; FullAct likewise skips counting and saving.
							Select Case LC.EstActiv
								Case E_EstadoActivacion.NoAct
									AnalNoAct()
									LC.Sts.ErrorAcceLic = Not SaveLicSts()

								Case E_EstadoActivacion.ActParcial1
									AnalNoAct()
									LC.Sts.ErrorAcceLic = Not SaveLicSts()

								Case E_EstadoActivacion.ActParcial2
									AnalNoAct()
									LC.Sts.ErrorAcceLic = Not SaveLicSts()

								Case E_EstadoActivacion.FullAct
									LC.LicCaduc = False

							End Select
						End If
					End If
				End If
			End If
		End If

	End Sub

	Private Sub AnalNoAct()

		' The first counted use stamps the registration date.
		If LC.UsosUsado = 0 Then LC.FechaRegis = DateToSFecha(Now)

		LC.UsosUsado += 1

		' The flags were computed before the increment: with UsosCaduc 10 and 9 uses on load, this
		' run is allowed and saves 10, and the next load expires.
		If LC.Modalidad And E_ModoLic.PorUsos Then
			If LC.Sts.UsosCaducSup Then LC.LicCaduc = True
		End If

		If LC.Modalidad And E_ModoLic.PorFecha Then
			If LC.Sts.FechaCadSup Then LC.LicCaduc = True
		End If
	End Sub

	Private Sub UsosToSts()

		' Both flags are cleared first so a raised limit turns them off again.
		LC.Sts.UsosAvisoSup = False
		LC.Sts.UsosCaducSup = False

		If LC.UsosUsado >= LC.UsosAviso Then LC.Sts.UsosAvisoSup = True

		If LC.UsosUsado >= LC.UsosCaduc Then LC.Sts.UsosCaducSup = True
	End Sub

	''' <summary>
	''' Compares year, then month, then day against today. Warning and expiry flags are set when the
	''' date is today or earlier; the registration flag only when it is strictly earlier.
	''' </summary>
	Private Sub FechasToSts()
		Dim SCf As S_Fecha, Sf As S_Fecha

		Sf.Dia = Now.Day
		Sf.Mes = Now.Month
		Sf.Year = Now.Year
		Sf.Hora = 0
		Sf.Minuto = 0
		Sf.Segundo = 0

		'	FechaAviso.
		SCf = LC.FechaAviso
		If SCf.Year < Sf.Year Then
			LC.Sts.FechaAviSup = True
		Else
			If SCf.Year = Sf.Year Then
				If SCf.Mes < Sf.Mes Then
					LC.Sts.FechaAviSup = True
				Else
					If SCf.Mes = Sf.Mes Then
						If SCf.Dia <= Sf.Dia Then
							LC.Sts.FechaAviSup = True
						Else
							LC.Sts.FechaAviSup = False
						End If
					Else
						LC.Sts.FechaAviSup = False
					End If
				End If

			Else
				LC.Sts.FechaAviSup = False
			End If
		End If

		'	FechaCaducidad.
		SCf = LC.FechaCaduc
		If SCf.Year < Sf.Year Then
			LC.Sts.FechaCadSup = True
		Else
			If SCf.Year = Sf.Year Then
				If SCf.Mes < Sf.Mes Then
					LC.Sts.FechaCadSup = True
				Else
					If SCf.Mes = Sf.Mes Then
						If SCf.Dia <= Sf.Dia Then
							LC.Sts.FechaCadSup = True
						Else
							LC.Sts.FechaCadSup = False
						End If
					Else
						LC.Sts.FechaCadSup = False
					End If
				End If

			Else
				LC.Sts.FechaCadSup = False
			End If
		End If

		'	FechaRegis.
		SCf = LC.FechaRegis

		If SCf.Year < Sf.Year Then
			LC.Sts.FechaRegSup = True
		Else
			If SCf.Year = Sf.Year Then
				If SCf.Mes < Sf.Mes Then
					LC.Sts.FechaRegSup = True
				Else
					If SCf.Mes = Sf.Mes Then
						If SCf.Dia < Sf.Dia Then
							LC.Sts.FechaRegSup = True
						Else
							LC.Sts.FechaRegSup = False
						End If
					Else
						LC.Sts.FechaRegSup = False
					End If
				End If

			Else
				LC.Sts.FechaRegSup = False
			End If
		End If


		'	FechaUltUs.
		LC.Sts.RelojGoBack = False
		SCf = LC.FechaUltUs
		If SCf.Year < Sf.Year Then
			LC.Sts.FechaUUsSup = True
		Else
			If SCf.Year > Sf.Year Then
				LC.Sts.RelojGoBack = True
			Else
				If SCf.Year = Sf.Year Then
					If SCf.Mes < Sf.Mes Then
						LC.Sts.FechaUUsSup = True
					Else
						If SCf.Mes > Sf.Mes Then
							LC.Sts.RelojGoBack = True
						Else
							If SCf.Mes = Sf.Mes Then
								If SCf.Dia < Sf.Dia Then
									LC.Sts.FechaUUsSup = True
								Else
									If SCf.Dia > Sf.Dia Then
										LC.Sts.RelojGoBack = True
										LC.Sts.FechaUUsSup = False
									Else
										LC.Sts.FechaUUsSup = False
									End If
								End If
							Else
								LC.Sts.FechaUUsSup = False
							End If
						End If
					End If

				Else
					LC.Sts.FechaUUsSup = False
				End If
			End If
		End If

	End Sub

	''' <summary>
	''' Both bounds are inclusive, so 55 to 566 reads 512 bytes; the space padding written by
	''' PackLic is trimmed.
	''' </summary>
	Private Function BytesToString(ByVal Bf() As Byte, ByVal Desde As Integer, ByVal Hasta As Integer) As String
		Dim X As Integer

		Dim Ss As String = ""
		For X = Desde To Hasta
			Ss &= Chr(Bf(X))
		Next
		Return Ss.Trim
	End Function

	''' <summary>
	''' Builds the 619-byte record (BfR(618)) that VerificaLic reads. Bytes 0 to 2 are filled last
	''' because they depend on the CRC of the rest.
	''' </summary>
	Private Function PackLic() As Byte()
		Dim Bf() As Byte
		Dim BfR(618) As Byte
		Dim Crc As Short
		Dim Ix As Integer, X As Integer
		Dim Ss As String

		' The payload starts at offset 3, and each field is written in the order and size
		' VerificaLic reads back.
		Ix = 3

		Bf = BitConverter.GetBytes(LC.Modalidad)
		Array.Copy(Bf, 0, BfR, Ix, 4)
		Ix += 4

		Bf = BitConverter.GetBytes(LC.FechaRegis.Dia)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaRegis.Mes)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaRegis.Year)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaRegis.Hora)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaRegis.Minuto)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaRegis.Segundo)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaAviso.Dia)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaAviso.Mes)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaAviso.Year)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaAviso.Hora)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaAviso.Minuto)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaAviso.Segundo)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaCaduc.Dia)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaCaduc.Mes)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaCaduc.Year)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaCaduc.Hora)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaCaduc.Minuto)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaCaduc.Segundo)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.ExtCnt)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.ExtMax)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.UsosAviso)
		Array.Copy(Bf, 0, BfR, Ix, 4)
		Ix += 4

		Bf = BitConverter.GetBytes(LC.UsosCaduc)
		Array.Copy(Bf, 0, BfR, Ix, 4)
		Ix += 4

		' Normalizes the user name to 512 characters so the fixed offsets after it hold.
		If LC.UsuarioReg.Length > 512 Then
			LC.UsuarioReg = LC.UsuarioReg.Substring(0, 512)
		ElseIf LC.UsuarioReg.Length < 512 Then
			LC.UsuarioReg &= Space(512)
			LC.UsuarioReg = LC.UsuarioReg.Substring(0, 512)
		End If

		For X = 0 To 511
			BfR(Ix) = Asc(LC.UsuarioReg.Substring(X, 1))
			Ix += 1
		Next

		Bf = BitConverter.GetBytes(LC.UsosUsado)
		Array.Copy(Bf, 0, BfR, Ix, 4)
		Ix += 4

		Bf = BitConverter.GetBytes(LC.FechaUltUs.Dia)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaUltUs.Mes)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaUltUs.Year)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaUltUs.Hora)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaUltUs.Minuto)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		Bf = BitConverter.GetBytes(LC.FechaUltUs.Segundo)
		Array.Copy(Bf, 0, BfR, Ix, 2)
		Ix += 2

		' The key is copied as stored, still XORed with its index.
		Array.Copy(LC.ClaveAct, 0, BfR, Ix, 8)
		Ix += 8

		' Bytes 591 to 614 are skipped and stay zero.
		Ix += 8

		Ix += 16

		Bf = BitConverter.GetBytes(LC.EstActiv)
		Array.Copy(Bf, 0, BfR, Ix, 4)
		Ix += 4

		' CRC over bytes 3 to 618 of the plain record, stored little-endian in bytes 1 and 2.
		Crc = CRC16(BfR, 3)
		Bf = BitConverter.GetBytes(Crc)
		BfR(1) = Bf(0)
		BfR(2) = Bf(1)

		' Byte 0 is derived from the two CRC bytes, the same check VerificaLic repeats.
		Crc = CShort(Bf(0)) + CShort(Bf(1))
		Crc >>= 1
		Crc += 1
		Bf = BitConverter.GetBytes(Crc)
		BfR(0) = Bf(0)
		' Encodes the payload seeded with byte 0 and the CRC low byte; these stay unencoded so the
		' reader can rebuild the same seeds.
		CodeBf(BfR, Bf(0), BfR(1))

		Return BfR
	End Function

	''' <summary>
	''' Reads six little-endian shorts starting at Ix, 12 bytes in total.
	''' </summary>
	Private Function Byte_to_SFecha(ByVal Bf() As Byte, ByVal Ix As Integer) As S_Fecha
		Dim Sf As S_Fecha

		Sf.Dia = BitConverter.ToInt16(Bf, Ix)
		Ix += 2
		Sf.Mes = BitConverter.ToInt16(Bf, Ix)
		Ix += 2
		Sf.Year = BitConverter.ToInt16(Bf, Ix)
		Ix += 2
		Sf.Hora = BitConverter.ToInt16(Bf, Ix)
		Ix += 2
		Sf.Minuto = BitConverter.ToInt16(Bf, Ix)
		Ix += 2
		Sf.Segundo = BitConverter.ToInt16(Bf, Ix)

		Return Sf
	End Function

	''' <summary>
	''' XORs every byte from index 3, odd indexes with X and even ones with X2. After each byte X
	''' grows by 1 and X2 by 2, wrapping at 256 through the low byte of a Short. With seeds 5 and 9,
	''' byte 3 uses 5, byte 4 uses 11 and byte 5 uses 7. Running it twice with the same seeds
	''' restores the input.
	''' </summary>
	Private Sub CodeBf(ByRef Bf() As Byte, ByVal X As Byte, ByVal X2 As Byte)
		Dim Ix As Integer
		Dim Bf16() As Byte
		Dim W16 As Short

		Ix = 3
		For Ix = Ix To Bf.Length - 1
			If (Ix And 1) = 1 Then
				Bf(Ix) = Bf(Ix) Xor X
			Else
				Bf(Ix) = Bf(Ix) Xor X2
			End If
			W16 = X + 1
			Bf16 = BitConverter.GetBytes(W16)
			X = Bf16(0)
			W16 = X2 + 2
			Bf16 = BitConverter.GetBytes(W16)
			X2 = Bf16(0)
		Next
	End Sub

	''' <summary>
	''' Table-driven over the bytes from FirstByte to the end, starting with &amp;HFF in both
	''' halves. The result is read as a signed Short with Lo as the low byte and Hi as the high
	''' byte, so an empty range returns -1.
	''' </summary>
	Private Function CRC16(ByVal ByteVector() As Byte, Optional ByVal FirstByte As Integer = 0) As Short
		Dim CntBytes As Integer
		Dim BufPtr As Integer
		Dim Lo As Byte, Hi As Byte
		Dim Bf(1) As Byte, B As Byte

		Hi = &HFF
		Lo = &HFF
		BufPtr = FirstByte

		CntBytes = ByteVector.Length - FirstByte
		Do While CntBytes > 0
			CntBytes -= 1
			B = Hi Xor ByteVector(BufPtr)
			BufPtr += 1
			Hi = Lo Xor auchCRCHi(B)
			Lo = auchCRCLo(B)
		Loop

		Bf(0) = Lo
		Bf(1) = Hi

		CRC16 = BitConverter.ToInt16(Bf, 0)
	End Function

	''' <summary>
	''' The folder of the running application with a trailing backslash, the base for LicDev.lic.
	''' </summary>
	Private Sub GetRutaApp()
		Dim Ss As String

		Ss = My.Application.Info.DirectoryPath
		If Not Ss.EndsWith("\") Then Ss &= "\"
		LC.RutaApp = Ss
	End Sub

	''' <summary>
	''' Sets LicDev from LicDev.lic, a text file of hex pairs whose embedded CRC must match the CRC
	''' of its own bytes.
	''' </summary>
	Private Sub GetLicDevelop()
		Dim Sw As IO.StreamReader
		Dim Bf(1023) As Byte
		Dim X As Integer, Y As Integer
		Dim Ss As String
		Dim Crc As Short

		If Not IO.File.Exists(LC.RutaApp & "LicDev.lic") Then
			LC.LicDev = False

		Else
			Sw = New IO.StreamReader(LC.RutaApp & "LicDev.lic", True)
			Ss = Sw.ReadToEnd
			Sw.Close()

			Y = 0
			' Text is read as hex pairs, so 'A01F' gives &HA0 and &H1F; a trailing odd character
			' is ignored.
			For X = 0 To Ss.Length - 2 Step 2
				Bf(Y) = CByte("&h" & Ss.Substring(X, 2))
				Y += 1
			Next
			' The expected CRC sits in byte 158 (high) and byte 19 (low). Both are zeroed before
			' hashing the whole 1024-byte buffer, so unused entries count as zeros.
			X = Bf(158)
			X <<= 8
			X = X Or Bf(19)
			Bf(19) = 0
			Bf(158) = 0
			Crc = CRC16(Bf)
			If Crc <> X Then
				LC.LicDev = False
			Else
				LC.LicDev = True
			End If
		End If
	End Sub

	''' <summary>
	''' The license starts expired and not activated until RutaLic is set; the key array must exist
	''' before anything reads or writes it.
	''' </summary>
	Public Sub New()

		LC.LicCaduc = True
		LC.Sts.ErrorAcceLic = False
		LC.EstActiv = E_EstadoActivacion.NoAct
		LC.ArchLicFecha = Now
		LC.ArchLicFech2 = Now
		ReDim LC.ClaveAct(7)

		' RutaApp must be set first, since GetLicDevelop looks for LicDev.lic there.
		GetRutaApp()
		GetLicDevelop()

	End Sub

End Class
