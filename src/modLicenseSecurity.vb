Option Strict Off
Option Explicit On
Imports System.Math
Imports Microsoft.Win32
Imports System.Management
Imports System.Security.Cryptography
Imports System.IO
Module modLicenseSecurity

	Public UserName As String
	Public Registered As Boolean
	Public KeyError As Boolean
	Public Const TrialLength As Integer = 15 ' days
	Public InstallDate As Date
	Public DaysLeft As Integer
	Public TrialActive As Boolean
	Public TrialRevision, TrialResets As Integer

	Private TableSN(1024) As Byte

	Public IDBase As Integer
	Public cKey As Double
	Public KeyID As Double

	Public txtIDBaseN As String
	Public txtCodeKeyBaseN As String
	Public KeyNum As Double

	Public PCode As modLicense.prodCode
	Public PType As Integer
	Public MajorVer As Integer
	Public MinorVer As Integer
	Public UserID As Integer
	Public SNKey As String


	Public Function GetVolumeSN() As String

		' Switch for converting the drive type number
		' to a sensible string.
		Dim strDriveType() As String = New String(6) {"Unknown", "NoRootDirectory", "RemoveableDisk", "LocalDisk", "NetworkDrive", "CompactDisk", "RamDisk"}

		Dim FirstDrive As Boolean
		Dim sDriveLetters() As String
		Dim mObj As ManagementObject
		Dim strPath As String : Dim prop As PropertyData

		' Figure out what drives exist on this machine.
		sDriveLetters = Environment.GetLogicalDrives()
		FirstDrive = False

		' Loop through for each drive letter:
		For Each strDrive As String In sDriveLetters
			strPath = "Win32_LogicalDisk='" & Left(strDrive, 2) & "'"
			mObj = New ManagementObject(strPath)

			Dim PropEnum = mObj.Properties.GetEnumerator()
			Do While PropEnum.MoveNext()
				prop = PropEnum.Current
				If Not prop.Value Is Nothing Then

					If prop.Name.ToUpper.Contains("CAPTION") Then
						If prop.Value.ToString = "C:" Then FirstDrive = True
					End If
					If prop.Name.ToUpper.Contains("SERIALNUMBER") Then
						If FirstDrive Then Return prop.Value.ToString
					End If
				End If
			Loop

		Next
		Return ""
	End Function

	Public Function ESTR(ByVal strString As String) As String
		'encrypts a string for storage and/or website use
		Dim strChar As String : Dim i As Integer
		Dim strResult As String
		Dim lngValue As Integer

		lngValue = Abs(Fix(Math.Sin(Len(strString) * 4 * 0.0174532925199433) * 256))
		lngValue = lngValue Mod 256
		strResult = ""
		For i = 1 To Len(strString) 'for each character in string
			strChar = Hex(AscW(Mid(strString, i, 1)) Xor AscW(Mid(eKeyStr, lngValue + 1, 1)))
			If Len(strChar) = 1 Then strChar = "0" & strChar
			strResult = strResult & LCase(strChar)
			lngValue = (lngValue + 1) Mod 256
			If i < Len(strString) Then strResult = strResult & " "
		Next i
		Return strResult

	End Function

	Public Function USTR(ByVal strString As String) As String
		'unencrypts a string

		Dim i As Integer

		Dim lenstr As String : Dim lngValue As Integer : Dim strResult As String

		lngValue = Abs(Fix(Math.Sin(CInt((Len(strString) + 1) / 3) * 4 * 0.0174532925199433) * 256))
		lngValue = lngValue Mod 256
		strResult = ""
		For i = 1 To CInt((Len(strString) + 1) / 3)
			lenstr = Base16To10(UCase(Mid$(strString, i * 3 - 2, 2)))
			strResult = strResult & ChrW(CInt(CLng(lenstr) Xor AscW(Mid$(eKeyStr, lngValue + 1, 1))))
			lngValue = (lngValue + 1) Mod 256
		Next i
		Return strResult

	End Function

	Public Function CheckTrialLicense(ByVal AppNameID As String) As String
		'checks for existence of any stored trial license
		'returns "True" if it is, "False" otherwise (technically running in evaluation/trial mode)

		Dim gLicString As String
		Dim AppID As String = GetAppNameID(AppNameID)
		Dim stringregvalue As String = ""
		gLicString = GetSetting(AppNameID, USTR("da de 3d 59 31 2d 59"), USTR("ee fc c5 bb b2 98 a6 ed cd eb 8b cf 3f"), "")
		If Len(gLicString) = 95 Then
			Return True
		End If


		'Check the registry for the license
		Try
			Dim stringregkey As String = "HKEY_LOCAL_MACHINE\Software\Classes\{" & AppID & "}"
			stringregvalue = My.Computer.Registry.GetValue(stringregkey, "Default", Nothing)

		Catch ex As Exception

		End Try
		If Not IsNothing(stringregvalue) Then
			Return True
		End If

		'Check the registry for the license 
		Try
			Dim stringregkey As String = "HKEY_LOCAL_MACHINE\Software\{" & AppID & "}"
			stringregvalue = My.Computer.Registry.GetValue(stringregkey, "Default", Nothing)

		Catch ex As Exception

		End Try
		If Not IsNothing(stringregvalue) Then
			Return True
		End If


		Try
			Dim stringregkey As String = "HKEY_LOCAL_MACHINE\Software\Licenses"
			stringregvalue = My.Computer.Registry.GetValue(stringregkey, "{" & AppID & "}", Nothing)

		Catch ex As Exception

		End Try
		If Not IsNothing(stringregvalue) Then
			Return True
		End If


		Return False

	End Function

	Public Function GetTrialInfo(ByVal AppNameID As String) As Boolean
		'looks for the regular trial string 'gLicString' and the product specific trial string in the registry
		'If found, the values are filled in for InstallDate, and TrialDays
		'Success (Return value) tells whether at least one license string was found

		Dim gLicString As String
		Dim AppID As String = GetAppNameID(AppNameID)
		Dim AppLicString As String = ""
		Dim registrykeyvalue As String = ""
		Dim registrykey As String
		Dim TempLongVal1 As Integer
		Dim FillString As String
		Dim FillString2 As String
		Dim working As Integer
		Dim workingS As String : Dim TimeString As String
		Dim Something1, something2 As Boolean
		Dim keyResult As Object
		FillString = ""
		FillString2 = ""
		Something1 = False
		something2 = False
		gLicString = GetSetting(AppNameID, USTR("da de 3d 59 31 2d 59"), USTR("ee fc c5 bb b2 98 a6 ed cd eb 8b cf 3f"), "")
		If Len(gLicString) = 95 Then
			Something1 = True
		End If

		If Not something2 Then
			registrykey = "HKEY_CURRENT_USER\Software\EvnoLio Software LLC\StickFont v1"
			registrykeyvalue = My.Computer.Registry.GetValue(registrykey, "License", "")
			If Not IsNothing(registrykeyvalue) Then
				If registrykeyvalue.Length = 95 Then
					something2 = True
				End If
			End If
		End If

		If Not something2 Then 'second check......
			registrykey = "HKEY_CURRENT_USER\Software\{" & AppID & "}"
			registrykeyvalue = My.Computer.Registry.GetValue(registrykey, "Default", "")
			If Not IsNothing(registrykeyvalue) Then
				If registrykeyvalue.Length = 95 Then
					something2 = True
				End If
			End If
		End If

		'Read trial information from keystring gLicString and the registry string, decrypt, and collision check
		If Something1 Then
			SNKey = GetEncryptKey(GetVolumeSN, 32)
			For working = 1 To 32
				workingS = Base16To10(UCase(Mid$(gLicString, working * 3 - 2, 2)))
				FillString = FillString & ChrW(CInt(CLng(workingS) Xor AscW(Mid$(SNKey, working, 1))))
			Next working
		End If
		If something2 Then
			SNKey = GetEncryptKey((AppNameID), 32)
			For working = 1 To 32
				workingS = Base16To10(UCase(Mid$(registrykeyvalue, working * 3 - 2, 2)))
				FillString2 = FillString2 & ChrW(CInt(CLng(workingS) Xor AscW(Mid$(SNKey, working, 1))))
			Next working
		End If
		SNKey = Space(Len(SNKey))
		SNKey = ""
		If Something1 And something2 And FillString = FillString2 Then 'case- is both a regular trial and a registry/Application specific trial and have identical strings!
			'collision check
			InstallDate = Microsoft.VisualBasic.Left$(FillString, 10)
			DaysLeft = CInt(Val(Mid$(FillString, 13, 3)))
			TrialResets = Val(Mid(FillString, 21, 3))
			TrialRevision = Val(Mid(FillString, 27, 3))
			GetTrialInfo = True
		ElseIf Something1 And Not something2 Then
			'use regular trial gLicString values
			InstallDate = Microsoft.VisualBasic.Left$(FillString, 10)
			DaysLeft = CInt(Val(Mid$(FillString, 13, 3)))
			TrialResets = Val(Mid(FillString, 21, 3))
			TrialRevision = Val(Mid(FillString, 27, 3))
			GetTrialInfo = True
		ElseIf something2 And Not Something1 Then
			'use registry trial value only
			InstallDate = Microsoft.VisualBasic.Left$(FillString2, 10)
			DaysLeft = CInt(Val(Mid$(FillString2, 13, 3)))
			TrialResets = Val(Mid(FillString2, 21, 3))
			TrialRevision = Val(Mid(FillString2, 27, 3))
			GetTrialInfo = True
		ElseIf something2 Then
			'both found but they differ
			'Validity checks on 'output' string
			For working = 1 To Len(FillString2)
				TimeString = Mid$(FillString2, working, 1)
				If (TimeString <> " " And TimeString <> "/") And (TimeString < "0" Or TimeString > "9") Then
					'if output is unreadible, invalid, then return false.....
					GetTrialInfo = False
					Exit Function
				End If
			Next working
			InstallDate = Microsoft.VisualBasic.Left$(FillString2, 10)
			DaysLeft = CInt(Val(Mid$(FillString2, 13, 3)))
			TrialResets = Val(Mid(FillString2, 21, 3))
			TrialRevision = Val(Mid(FillString2, 27, 3))
			GetTrialInfo = True
		Else
			GetTrialInfo = False
			Exit Function
		End If
	End Function

	Public Sub SaveKeyFile(ByVal KeyFile As String)

		'Write key file to disk
		On Error GoTo ErrorSub
		If File.Exists(LicenseFilePath) Then
			Dim regstring As String = File.ReadAllText(LicenseFilePath)
			If regstring <> KeyFile Then File.WriteAllText(LicenseFilePath, KeyFile)
		Else 'does not exist 
			File.WriteAllText(LicenseFilePath, KeyFile)
		End If

		Exit Sub
ErrorSub:
		MsgM = USTR("fd c1 cf e2 c8 fa b0 d7 9e a4 dd ef 93 d9 7a aa 56 eb fa d2 c1 b9 db b0 ab ef de 58 8f 34 db 7f da 9c ba 54 65 30 2b 1c 33 df de 7a 82 59 3a bb 8e 9b 81 8e dd 3a 1a b2 d1 c9 dd eb c8 fa b1 d6 ca f3 c7 fa 8d 9c 1b ba 53 e7 b4 d7 db ae cc bf ac e5 8c 33 ec 2a d7 39 bf e2 c4 7e 55 31 7e 53 2c da c2 28 cc 48 30 ff cd 80 83 de d3 3a 4e bb 9e da d2 eb 8c a8 bb df 83 f7 da fc 84 c8 33 b1 50 a0")
		MsgBox(MsgM, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "StickFont")

	End Sub

	Public Sub SaveTrialInfo(ByVal AppNameID As String)

		'saves the current trial information
		'saving is done in several places: user settings, an app specific registry key and a product registry key
		Dim AppID As String = GetAppNameID(AppNameID)
		Dim LicString As String = ""
		Dim keystring As String
		Dim KeyStringN As String
		Dim regstring As String
		Dim registrykey As String = ""

		Dim workingS As String
		Dim WorkingL As Integer
		Dim workingS7 As Integer

		'Build license "key"
		'********************************************************************
		workingS = Trim(InstallDate)
		LicString = workingS & Space(12 - Len(workingS))
		workingS = Format(DaysLeft, "000")
		LicString = LicString & workingS & Space(8 - workingS.Length)
		workingS = Format(TrialResets, "000")
		LicString = LicString & workingS & Space(6 - workingS.Length)
		workingS = Format(TrialRevision, "000")
		LicString = LicString & workingS & Space(6 - workingS.Length)

		'Save in hex string format.  The settings copy is encrypted with the drive sn, the registry copies with the app name.
		'********************************************************************
		Dim gLicString = GetEncryptKey(GetVolumeSN, 32)
		keystring = ""
		regstring = ""
		For WorkingL = 1 To Len(LicString)
			workingS7 = AscW(Mid$(LicString, WorkingL, 1)) Xor AscW(Mid$(gLicString, WorkingL, 1))
			keystring = keystring & LCase(ConvByte(workingS7))
			If WorkingL < Len(LicString) Then keystring = keystring & " "
		Next WorkingL
		SaveSetting(AppNameID, USTR("da de 3d 59 31 2d 59"), USTR("ee fc c5 bb b2 98 a6 ed cd eb 8b cf 3f"), keystring)

		gLicString = GetEncryptKey(AppNameID, 32)
		KeyStringN = ""
		regstring = ""
		For WorkingL = 1 To Len(LicString)
			workingS7 = AscW(Mid$(LicString, WorkingL, 1)) Xor AscW(Mid$(gLicString, WorkingL, 1))
			KeyStringN = KeyStringN & LCase(ConvByte(workingS7))
			If WorkingL < Len(LicString) Then KeyStringN = KeyStringN & " "
		Next WorkingL

		Dim regkey As Microsoft.Win32.RegistryKey

		'Try to write string to registry as well, have app specific and general calls to help hide the registration....

		Try
			regkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\{" & AppID & "}", True)
			regkey.SetValue("Default", KeyStringN)
		Catch ex As Exception
		End Try


		Try
			regkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EvnoLio Software LLC", True)
			regkey = My.Computer.Registry.CurrentUser.CreateSubKey("Software\EvnoLio Software LLC\StickFont v1", True)
			regkey.SetValue("License", KeyStringN)

		Catch ex As Exception
		End Try


	End Sub

	Private Function GetAppNameID(ByVal AppName As String) As String
		'Encrypt the AppName so that it does not show up in plain text.
		'Returns encrypted string


		Dim AppID As String = ""
		Dim AppID_encrypted As String = ""
		Dim working7 As Integer = 0
		Dim working As Integer
		Dim VeryLowLevelEncryptionKey As String = GetEncryptKey(AppName, Len(AppName))
		For working = 1 To Len(AppName)
			AppID = AppID & ChrW(AscW(Mid$(AppName, working, 1)) Xor AscW(Mid$(VeryLowLevelEncryptionKey, working, 1)))
		Next working
		For working = 1 To Len(AppName)
			AppID_encrypted = AppID_encrypted & ConvByte(AscW(Mid$(AppID, working, 1)))
			working7 += 1
			If working7 Mod 4 = 0 And working < Len(AppName) Then
				AppID_encrypted = AppID_encrypted & USTR("f2")
			End If
		Next working
		Return AppID_encrypted
	End Function

	Private Function ConvByte(ByVal v1 As Integer) As String
		Dim Worker As String
		Worker = Hex(v1)
		If Worker.Length = 2 Then
			Return Worker
		Else
			Return "0" & Worker
		End If
	End Function

	Private Function Base10toN(ByVal v1 As Integer) As String
		'digit string is rather hard to read/type so we eliminate characters like O and I which are confusing
		'whenever a new character is added the old sequence breaks and needs to be reset; the new string must be at the end!
		Dim digits As String = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ"
		Dim i As Integer : Dim result As String
		'Convert 10 base to '34' base
		'if 34^6 or larger, only return 0.....
		If v1 >= 34 ^ 6 Then Return "0"
		result = "" : i = 5
		Do
			Dim temp As Integer = v1 \ 34 ^ i
			result = result & Mid(digits, temp + 1, 1)
			v1 -= temp * CInt(34 ^ i)
			i -= 1
		Loop Until i < 0
		Return result
	End Function

	Private Function BaseNto10(ByVal v1 As String) As Integer 'Converts back to base 10

		'digit string is rather hard to read/type so we eliminate characters like .O.I.
		'whenever a new character is added the old sequence breaks and needs to be reset; the new string must be at the end!
		Dim i As Integer : Dim dval1 As Integer : Dim Result2 As Integer
		Result2 = 0
		For i = 0 To Len(v1) - 1
			dval1 = AscW(Mid$(v1, Len(v1) - i, 1))
			If dval1 < 58 Then dval1 = dval1 - 48
			If dval1 > 78 Then dval1 = dval1 - 57
			If dval1 > 72 Then dval1 = dval1 - 56
			If dval1 > 64 Then dval1 = dval1 - 55
			Result2 = CInt(Result2 + dval1 * (34 ^ i))
		Next i
		Return Result2
	End Function

	Private Function FindKeyResult(ByVal v1 As String, ByVal v2 As String) As String
		'finds the digit string you need to add to v1 to get v2
		Dim TempResult As String : Dim dval1 As Integer : Dim dval2 As Integer : Dim digit As Integer
		Dim v3 As String
		Dim i As Integer
		TempResult = ""
		For i = 1 To Len(v1)
			dval1 = BaseNto10(Mid(v1, i, 1))
			dval2 = BaseNto10(Mid(v2, i, 1))
			digit = (dval2 + 34 * 2 - dval1) Mod 34
			TempResult = TempResult & Right(Base10toN(digit), 1)
		Next i
		Return TempResult
	End Function

	Private Sub GenerateID(ByVal PCode As Integer, ByVal MajorVer As Integer, ByVal MinorVer As Integer, ByVal PType As Integer, ByVal UserID As Integer)
		'generates the encrypted ID number from the elements passed
		Dim TempVal As Integer

		IDBase = 26587773
		TempVal = PType * 27  'adjust key variable to be unique to the ptype
		IDBase = IDBase + TempVal
		TempVal = PCode * (36 - 31)  'adjust variable to be unique to the PCode
		IDBase = IDBase + TempVal
		TempVal = (MajorVer + 1) * 25
		IDBase = IDBase + TempVal
		TempVal = (MinorVer + 1) * 31
		IDBase = IDBase + TempVal
		cKey = (PType And 15) * 16384
		cKey += (MinorVer And 15) * 262144
		cKey += (MajorVer And 31) * 4194304
		cKey += (PCode And 15) * 134217728
		cKey += UserID And 16383
		txtCodeKeyBaseN = Base10toN(CInt(cKey))

	End Sub

	Public Function DeconstructKey(ByVal Key As String) As Boolean
		Dim workingL As Integer : Dim workingS As String : Dim result1 As String : Dim result2 As String
		Dim TempSeqKey As String
		Dim IDExtract As Double

		TempSeqKey = Key
		TempSeqKey = StripKey(TempSeqKey) 'only has valid KeyChars and Shift chars (CrLf) etc...
		result1 = Mid(TempSeqKey, 9, 1)
		result1 = result1 & Mid(TempSeqKey, 7, 1)
		result1 = result1 & Mid(TempSeqKey, 1, 1)
		result1 = result1 & Mid(TempSeqKey, 4, 1)
		result1 = result1 & Mid(TempSeqKey, 12, 1)
		result1 = result1 & Mid(TempSeqKey, 8, 1)

		txtIDBaseN = Mid(TempSeqKey, 2, 1)
		txtIDBaseN = txtIDBaseN & Mid(TempSeqKey, 6, 1)
		txtIDBaseN = txtIDBaseN & Mid(TempSeqKey, 11, 1)
		txtIDBaseN = txtIDBaseN & Mid(TempSeqKey, 5, 1)
		txtIDBaseN = txtIDBaseN & Mid(TempSeqKey, 10, 1)
		txtIDBaseN = txtIDBaseN & Mid(TempSeqKey, 3, 1)
		'Reverse the string....

		Dim working As Integer
		Dim reversedIDBaseN As String = ""
		For working = Len(txtIDBaseN) To 1 Step -1
			reversedIDBaseN = reversedIDBaseN & Mid(txtIDBaseN, working, 1)
		Next working

		result2 = FindKeyResult(reversedIDBaseN, result1)
		txtCodeKeyBaseN = FindKeyResult(txtIDBaseN, result2)
		cKey = BaseNto10(txtCodeKeyBaseN)
		PCode = CInt((cKey And &H78000000) / &H8000000) : PType = CInt((cKey And &H3C000) / &H4000)
		MinorVer = CInt((cKey And &H3C0000) / &H40000) : MajorVer = CInt((cKey And &H7C00000) / &H400000)
		UserID = CInt(cKey And &H3FFF&)
		If PCode < 1 Or PCode > 15 Then Return False ' data error....
		If PType < 1 Or PType > 15 Then Return False
		GenerateID(PCode, MajorVer, MinorVer, PType, UserID)
		KeyNum = BaseNto10(txtIDBaseN) - IDBase
		If KeyNum Mod 14872 = 0 Then
			KeyNum = KeyNum / 14872 'counter number
			KeyID = BaseNto10(txtIDBaseN)

			Return True
		Else
			Return False
		End If
	End Function
	Public Function GenerateSerial() As String
		Dim returnString As String = ""
		Select Case PCode
			Case modLicense.prodCode.NCPlot
				returnString = "04"
			Case modLicense.prodCode.StickFont
				returnString = "05"
			Case modLicense.prodCode.StickFontEditor
				returnString = "06"
			Case modLicense.prodCode.SketchNC
				returnString = "07"
		End Select
		returnString = returnString & Format(PType, "00") & "-"
		returnString = returnString & Format(MajorVer, "00")
		returnString = returnString & Format(MinorVer, "00") & "-"
		returnString = returnString & Base10To16(KeyID, 8) & "-"
		returnString = returnString & UserID
		Return returnString
	End Function
	Public Function StripKey(ByVal Key As String) As String
		'Removes spaces and invalid characters (CrLfT etc...)

		Dim working As Integer : Dim workingS As String
		Dim ReturnString As String
		Dim ChangedKey As String = Key.ToUpper
		ReturnString = "" : ChangedKey = Replace(ChangedKey, "O", "0")
		ChangedKey = Replace(ChangedKey, "I", "1")
		For working = 1 To Len(ChangedKey)
			workingS = Mid(ChangedKey, working, 1)
			If InStr("ABCDEFGHIJKLMNOPQRSTUVWXYZ0123456789", workingS) > 0 Then ReturnString = ReturnString & workingS
		Next working
		Return ReturnString
	End Function
	Public Function GetUserID(ByVal UserName As String) As Integer
		'Calculates an ID number from the user name as an extra deterrent for illegally crafted keys

		Dim Keystring As String = GetEncryptKey(UserName, Len(UserName))
		Dim working As Integer : Dim workingL As Integer
		Dim ReturnVal As Integer = 0
		For working = 1 To Len(UserName)
			ReturnVal = ReturnVal + (AscW(Mid$(Keystring, working, 1)) * working)
		Next working
		Return CInt(ReturnVal And 16383&)
	End Function
	Public Function GetEncryptKey(ByVal SeedVal As String, ByVal KeyLen As Integer) As String
		'Returns a meaningless but complicated string to be used as an encryption key when keys are not interchangeable
		Dim workingL As Integer : Dim working As Double
		Dim working7 As Double : Dim Operand As Double
		Dim Test As Integer : Dim seed As Double
		For workingL = 0 To 511
			TableSN(workingL) = AscW(Mid$(SeedVal, workingL Mod Len(SeedVal) + 1, 1))
		Next workingL
		BuildNewTable((KeyLen - 1) \ 8)
		For workingL = 0 To KeyLen - 1
			TableSN(workingL) = CByte((TableSN(workingL) Xor TableSN(512 + workingL)))
		Next workingL
		For workingL = 1 To Len(SeedVal)
			seed += Strings.AscW(Mid$(SeedVal, workingL))
		Next

		Dim result As String = ""
		For workingL = 0 To KeyLen
			' Multiply by a constant, then add an arbitrary offset
			seed = seed * 229330 + 2321905
			seed = seed / (2 ^ 32) ' Normalize to (0 <= seed < 1)
			seed = seed - Fix(seed) ' Use fractional part to scramble number
			seed = seed * (2 ^ 32) ' Spread over 32 bits
			Test = CInt(Fix(seed / (2 ^ 16))) And 255
			result = result & ChrW(TableSN(workingL) Xor Test)

		Next
		Return result
	End Function
	Private Sub BuildNewTable(ByVal iCount As Integer)
		Dim N1 As Integer : Dim N2 As Integer : Dim N3 As Integer
		Dim N4 As Integer : Dim M1 As Integer : Dim M3 As Integer
		Dim N5 As Integer : Dim X As Integer
		For N2 = 0 To iCount
			' Get relative locations of top, middle, and bottom rows
			If N2 Then M1 = N2 - 1 Else M1 = &H3F
			N1 = N2
			N3 = (N2 + 1) And &H3F
			For N4 = 0 To &H3F
				' Get relative locations of left, middle, and right columns
				If N4 Then M3 = N4 - 1 Else M3 = &H3F
				N5 = N4
				N1 = (N4 + 1) And &H3F
				' Count neighbors
				X = 0
				If TestBit(M1, M3) Then X += 1
				If TestBit(M1, N5) Then X += 1
				If TestBit(M1, N1) Then X += 1
				If TestBit(N2, M3) Then X += 1
				If TestBit(N2, N1) Then X += 1
				If TestBit(N3, M3) Then X += 1
				If TestBit(N3, N5) Then X += 1
				If TestBit(N3, N1) Then X += 1
				If TestBit(N2, N5) Then
					If X = 2 Or X = 3 Then SetBit(N2, N5) Else ClrBit(N2, N5)
				Else
					If X = 3 Then SetBit(N2, N5) Else ClrBit(N2, N5)
				End If
			Next N4
		Next N2
	End Sub
	Private Function TestBit(ByVal p1 As Integer, ByVal p2 As Integer) As Boolean
		Dim p8 As Integer
		Dim X As Integer
		X = p1 * 64 + p2
		p8 = 2 ^ (X And 7)
		X = X \ 8
		p8 = p8 And TableSN(X)
		Return (p8)
	End Function
	Private Sub SetBit(ByVal p2 As Integer, ByVal p3 As Integer)
		Dim X As Integer
		Dim N1 As Integer
		Dim p8 As Integer
		X = p2 * 64 + p3
		N1 = X And 7
		X = X \ 8
		p8 = CInt(2 ^ N1)
		N1 = TableSN(512 + X)
		N1 = N1 Or p8
		TableSN(512 + X) = CByte(N1)
	End Sub
	Private Sub ClrBit(ByVal p2 As Integer, ByVal p3 As Integer)
		Dim X As Integer
		Dim N1 As Integer
		Dim p8 As Integer
		X = p2 * 64 + p3
		N1 = X And 7
		X = X \ 8
		p8 = Not CInt(2 ^ N1)
		N1 = TableSN(512 + X)
		N1 = N1 And p8
		TableSN(512 + X) = CByte(N1)
	End Sub

End Module
