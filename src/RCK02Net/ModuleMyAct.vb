Imports Microsoft.VisualBasic.ControlChars
Imports LicenseState
Imports LicenseCodes

Namespace RCK02Net
	Public Module ModuleMyAct
		Function GenMidCK() As String
			Dim tmpSeed, tmpDispID, UniqeDiskSerial As String
			Dim Disk_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL
			tmpSeed = "F1872A2A2C47458E547D46FA"

			Const S_CKMIDSD As String = "CKMIDSD"
			tmpDispID = modRCKLIC.GetOrSaveSetting("G", S_CKMIDSD, "")
			If Len(tmpDispID) <> 2 Then
				tmpDispID = ""
			Else
				If Asc(Mid(tmpDispID, 1, 1)) >= Asc("A") And Asc(Mid(tmpDispID, 1, 1)) <= Asc("Z") And Asc(Mid(tmpDispID, 2, 1)) >= Asc("A") And Asc(Mid(tmpDispID, 2, 1)) <= Asc("Z") Then
				Else
					tmpDispID = ""
				End If
			End If
			If tmpDispID = "" Then
				tmpDispID = LicenseCodec.RandomLetterPair()
				modRCKLIC.GetOrSaveSetting("S", S_CKMIDSD, tmpDispID)
			End If

			UniqeDiskSerial = modRCKLIC.ResolveHardwareId(Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK, Disk_Type)

			GenMidCK = GenMidMy1(tmpSeed, tmpDispID, UniqeDiskSerial, Disk_Type, 1)

			GenMidCK = Main.PastDasIntoString(GenMidCK, "2555", "")
		End Function

		Function MyMidCalcul() As Boolean
			'
			'unlock register
			'
			Dim iSaveSoftwareID As Short
			Dim iSaveLicenseNo As Short
			Dim s As String
			Dim SoftwareID As Short
			Dim UniqeDiskSerial As String
			Dim Disk_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL
			Dim FOUND_IT As Boolean = False
			UniqeDiskSerial = ""
			SoftwareID = 0
			s = ""
			iSaveSoftwareID = 0
			iSaveLicenseNo = 0

			If UnlockMidMy1(modRCKLIC.PendingCode, "F1872A2A2C47458E547D46FA", UniqeDiskSerial, Disk_Type, SoftwareID) = 0 Then
				If UnlockACTMy1(modRCKLIC.SavedCode, "F1872A2A2C47458E547D46FA", iSaveLicenseNo, iSaveSoftwareID, s) = 0 Then
					If UniqeDiskSerial = s And SoftwareID = iSaveSoftwareID Then
						modRCKLIC.LicenseNo = iSaveLicenseNo
						FOUND_IT = True
					End If
				End If
			End If
			Return FOUND_IT
		End Function

		Function GenMidMy1(ByVal ParaProgID As String, ByVal ParaSeed As String, ByVal ParaUniqueID As String, ByVal ParaUniqueID_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL, ByVal ParaSoftwareID As Short) As String
			'建立码
			GenMidMy1 = ""

			GenMidMy1 = GenMidMy1 & ParaUniqueID
			GenMidMy1 = GenMidMy1 & Chr(ParaUniqueID_Type + Asc("A"))
			GenMidMy1 = GenMidMy1 & Chr(ParaSoftwareID + Asc("@"))
			'
			'add crc
			'
			LicenseCodec.CheckCodeChecksum(True, GenMidMy1)
			GenMidMy1 = LicenseCodec.ScrambleCode(True, ParaProgID, ParaSeed, GenMidMy1, 0)
		End Function

		Function UnlockMidMy1(ByVal ParaMid1 As String, ByVal ParaProgID As String, ByRef ParaUniqueID As String, ByRef ParaUniqueID_Type As Main.BASEBORD_HDD_PROC_MAC_LABEL, ByRef ParaSoftwareID As Short) As Short
			'解码
			Dim strMid As String
			strMid = Replace(ParaMid1, "-", "")
			If Len(strMid) <> 17 Then

				UnlockMidMy1 = -1
				Exit Function
			End If
			If Not LicenseCodec.IsUpperLetterCode(strMid) Then
				UnlockMidMy1 = -2
				Exit Function
			End If
			strMid = LicenseCodec.ScrambleCode(False, ParaProgID, "", strMid, 0)
			'
			'move crc
			'
			If Not LicenseCodec.CheckCodeChecksum(False, strMid) Then
				UnlockMidMy1 = -3
				Exit Function
			End If
			strMid = Left(strMid, Len(strMid) - 3) '去掉结尾的校验码

			ParaUniqueID = Mid(strMid, 1, 10)
			ParaUniqueID_Type = Asc(Mid(strMid, 11, 1)) - Asc("A")
			ParaSoftwareID = Asc(Mid(strMid, 12, 1)) - Asc("@")

			UnlockMidMy1 = 0
		End Function

		Function GenActMy1(ByVal ParaProgID As String, ByVal ParaSeed As String, ByVal ParaLicenseNo As Short, ByVal ParaSoftwareID As Short, ByVal ParaUniqueID As String) As String
			Dim piTmpActID As String
			piTmpActID = Main.NumToAbc(ParaLicenseNo, 3)
			piTmpActID = piTmpActID & Chr(ParaSoftwareID + Asc("@"))
			piTmpActID = piTmpActID & ParaUniqueID
			LicenseCodec.CheckCodeChecksum(True, piTmpActID)
			GenActMy1 = LicenseCodec.ScrambleCode(True, ParaProgID, ParaSeed, piTmpActID, 0)
		End Function

		Function UnlockACTMy1(ByVal ParaACT1 As String, ByVal ParaProgIDl As String, ByRef ParaLicenseNo As Short, ByRef ParaSoftwareID As Short, ByRef ParaUniqueID As String) As Short
			Dim strAct1 As String
			strAct1 = Replace(ParaACT1, "-", "")
			If Len(strAct1) <> 19 Then
				UnlockACTMy1 = -1
				Exit Function
			End If
			If Not LicenseCodec.IsUpperLetterCode(strAct1) Then
				UnlockACTMy1 = -2
				Exit Function
			End If
			strAct1 = LicenseCodec.ScrambleCode(False, ParaProgIDl, Left(strAct1, 2), strAct1, 0)
			If Not LicenseCodec.CheckCodeChecksum(False, strAct1) Then
				UnlockACTMy1 = -3
				Exit Function
			End If
			strAct1 = Left(strAct1, Len(strAct1) - 3) '去掉结尾的校验码

			ParaLicenseNo = CShort(Main.AbcToNum(Mid(strAct1, 1, 3)))
			ParaSoftwareID = Asc(Mid(strAct1, 4, 1)) - Asc("@")
			ParaUniqueID = Mid(strAct1, 5, 10)
			UnlockACTMy1 = 0
		End Function
	End Module

#Region "my define"

	Public Module ModulePublic
		Public Class DriveInfo
			Public Property Model As String
			Public Property [Type] As String
			Public Property SerialNumber As String
		End Class
	End Module
#End Region
End Namespace
