Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Management
Imports LicenseState
Imports RCK02Net


Namespace HardwareQueries
	''' <summary>
	''' Reads hardware identifiers through WMI and turns each into a string for the licensing code
	''' in modRCKLIC. The processor, network adapter and baseboard values are cleaned, passed
	''' through modRCKLIC or Main conversion routines, then padded or cut to exactly ten characters;
	''' any error gives the fallback ABABABABAB. The volume serial is returned as WMI reports it.
	''' The disk routines first list Win32_DiskDrive entries, then attach Win32_PhysicalMedia
	''' serials to them by position, filtering each serial through CleanSerial. GetMacAddress works
	''' through the shared field modRCKLIC.ComputerId, so it leaves its result there as well as
	''' returning it.
	''' </summary>
	Friend Module HardwareIdentifiers
		'-----------------
		'Get CPU identify
		'-----------------
		Public Function GetProcessorId() As String
			Dim processor As ManagementObject
			Dim squery As SelectQuery
			Dim rProcessorId As String
			Dim searcher As ManagementObjectSearcher
			Dim tmp As String

			tmp = ""
			On Error GoTo err_
			squery = New SelectQuery("Win32_processor")
			searcher = New ManagementObjectSearcher(squery)

			' Each pass overwrites tmp, so on a machine with several processors only the last one
			' enumerated counts.
			For Each processor In searcher.Get
				tmp = processor("processorId").ToString
			Next processor

			' Some firmware reports the text NONE. Clearing it here sends the result to the
			' all-fallback value.
			If Trim(UCase(tmp)) = "NONE" Then
				tmp = ""
			End If

			If tmp <> "" Then
				' This strips every zero, not just leading ones. For example, BFEBFBFF000906EA
				' becomes BFEBFBFF96EA, and Right then keeps at most its last 12 characters.
				tmp = Replace(tmp, "0", "")
				rProcessorId = Right(tmp, 12)
				tmp = modRCKLIC.ConvertHexToAbc(rProcessorId, 0)
			End If
			On Error GoTo 0

			' Left-pads with the fallback and keeps 10 characters. For example, a converted value
			' XYZ gives BABABABXYZ, and an empty tmp gives ABABABABAB.
			GetProcessorId = Right("ABABABABAB" & tmp, 10)
			Exit Function
err_:
			GetProcessorId = "ABABABABAB"

		End Function


		'--------------------
		'Get Network Ram Code
		'--------------------
		Public Function GetMacAddress() As String
			On Error GoTo myError

			Dim MyWMI As System.Management.ManagementClass
			Dim AllNIC As System.Management.ManagementObjectCollection
			Dim OneNIC As System.Management.ManagementObject
			Dim tmp As Decimal
			MyWMI = New System.Management.ManagementClass("Win32_NetworkAdapterConfiguration") 'class name
			AllNIC = MyWMI.GetInstances()                         'Access to WMI
			' Only the first adapter that is IP-enabled and has a MAC address is used. If none
			' matches, ComputerId keeps whatever value it already held.
			For Each OneNIC In AllNIC
				If OneNIC("IPEnabled") = True And OneNIC("MacAddress") <> "" Then
					OneNIC.Dispose()
					modRCKLIC.ComputerId = CStr(OneNIC("MacAddress"))
					Exit For
				End If
			Next
			MyWMI.Dispose()
			If modRCKLIC.ComputerId <> "" Then
				' Removes both separator styles, so 00-1A-2B-3C-4D-5E and 00:1A:2B:3C:4D:5E both
				' become 001A2B3C4D5E before ParseHex reads them.
				modRCKLIC.ComputerId = Replace(modRCKLIC.ComputerId, "-", "")
				modRCKLIC.ComputerId = Replace(modRCKLIC.ComputerId, ":", "")
				tmp = modRCKLIC.ParseHex(modRCKLIC.ComputerId)
				modRCKLIC.ComputerId = Main.NumToAbc(tmp, 0)
			End If
			On Error GoTo 0
			' Uses the same ten-character padding and truncation as GetProcessorId.
			GetMacAddress = Right("ABABABABAB" & modRCKLIC.ComputerId, 10)
			Exit Function
myError:
			GetMacAddress = "ABABABABAB"

		End Function

		'----------------------------
		'Get System Partition Number
		'----------------------------
		Public Function GetVolumeSerial(Optional ByVal n As String = "C") As String
			On Error GoTo myError
			' n is a drive letter without the colon. The default builds the WMI path
			' win32_logicaldisk.deviceid="C:".
			Dim Disk As String = [String].Format("win32_logicaldisk.deviceid=""{0}:""", n)
			Dim oDisk As New System.Management.ManagementObject(Disk)
			' A missing drive, or a drive with no serial, raises an error here or on the next line
			' and yields the fallback.
			oDisk.Get()
			GetVolumeSerial = oDisk("VolumeSerialNumber").ToString()
			Exit Function
myError:
			GetVolumeSerial = "ABABABABAB"
		End Function


		'------------------------
		'Get Mainboard
		'-----------------------
		Public Function GetBaseBoardSerial() As String
			Dim MB As ManagementObject
			Dim squery As SelectQuery
			Dim searcher As ManagementObjectSearcher
			Dim tmp As String
			tmp = ""
			On Error GoTo err_

			squery = New SelectQuery("Win32_BaseBoard")
			searcher = New ManagementObjectSearcher(squery)
			For Each MB In searcher.Get
				tmp = MB("SerialNumber").ToString
			Next MB
			If Trim(UCase(tmp)) = "NONE" Then
				tmp = ""
			End If

			If tmp <> "" Then
				tmp = modRCKLIC.NormalizeToAbc(tmp)
			End If
			On Error GoTo 0

			GetBaseBoardSerial = Right("ABABABABAB" & tmp, 10)
			Exit Function
err_:
			GetBaseBoardSerial = "ABABABABAB"
		End Function

		Public Function GetDiskSerials(ByVal iAutoNext As Boolean, ByRef AllDriveInfo As ArrayList) As String
			Dim rtn As String
			Try
				Dim dCount As ArrayList
				Dim FinalSerial As String
				Dim searcher As ManagementObjectSearcher
				Dim drive As DriveInfo
				Dim item As ManagementObject
				Dim mDriveInfo As DriveInfo

				dCount = New ArrayList
				FinalSerial = "ABABABABAB"
				searcher = New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
				' The first pass only records model and interface type, and fixes the order that
				' the second pass relies on.
				For Each item In searcher.Get()
					drive = New DriveInfo
					drive.Model = item("Model").ToString
					drive.Type = item("InterfaceType").ToString
					dCount.Add(drive)
				Next

				searcher = New ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
				Dim i As Integer = 0
				For Each item In searcher.Get()
					' Media entries are matched to drives purely by index i. If WMI returns more
					' media than drives, this indexing fails, the Catch returns the fallback and
					' AllDriveInfo is left unchanged.
					mDriveInfo = dCount(i)
					If (item("SerialNumber") Is Nothing) Then
						mDriveInfo.SerialNumber = ""
					Else
						mDriveInfo.SerialNumber = CleanSerial(VB.Trim(item("SerialNumber").ToString))
						mDriveInfo.SerialNumber = Microsoft.VisualBasic.Right("ABABABABAB" & mDriveInfo.SerialNumber, 10)

						' With iAutoNext False, the first drive with a serial becomes the result
						' and the loop stops, so later drives get no SerialNumber. With True,
						' every drive is filled in but the return value stays ABABABABAB.
						If Not iAutoNext Then
							FinalSerial = mDriveInfo.SerialNumber
							Exit For
						End If
					End If
					i = i + 1
				Next
				AllDriveInfo = dCount
				rtn = FinalSerial
			Catch ex As Exception
				rtn = "ABABABABAB"
			End Try


			Return rtn
		End Function

		Public Function FindDiskByModel(ByVal iModel As String, ByRef iDiskSerial As String, ByRef iAllDriveInfo As List(Of DriveInfo)) As Boolean
			Dim searcher As ManagementObjectSearcher
			Dim i As Integer = 0
			Dim FOUND_IT As Boolean = False
			Try
				Dim drive As DriveInfo
				Dim item As ManagementObject
				Dim mDriveInfo As DriveInfo
				Dim AllDriveInfo As List(Of DriveInfo) = New List(Of DriveInfo)
				FOUND_IT = False
				searcher = New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
				For Each item In searcher.Get()
					drive = New DriveInfo
					drive.Model = item("Model").ToString
					drive.Type = item("InterfaceType").ToString
					AllDriveInfo.Add(drive)
				Next

				searcher = New ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
				For Each item In searcher.Get()
					' Unlike GetDiskSerials, surplus media entries are skipped here instead of
					' raising an error.
					If AllDriveInfo.Count > i Then
						mDriveInfo = AllDriveInfo(i)
						If (item("SerialNumber") Is Nothing) Then
							mDriveInfo.SerialNumber = ""
						Else
							mDriveInfo.SerialNumber = CleanSerial(VB.Trim(item("SerialNumber").ToString))
							mDriveInfo.SerialNumber = Microsoft.VisualBasic.Right("ABABABABAB" & mDriveInfo.SerialNumber, 10)
							' A match is taken only while iDiskSerial is still empty, so the
							' caller must pass an empty string. The first matching drive then
							' wins, and later matches are ignored.
							If iModel <> "" AndAlso mDriveInfo.Model.Trim() = iModel.Trim() AndAlso iDiskSerial = "" Then
								iDiskSerial = mDriveInfo.SerialNumber
								FOUND_IT = True
							End If
						End If
					End If
					i = i + 1
				Next
				iAllDriveInfo = AllDriveInfo
				Return FOUND_IT
			Catch ex As Exception
				' Errors are shown to the user. The function then returns False, and iAllDriveInfo
				' is not assigned.
				MsgBox(ex.Message)
				Return False
			End Try
		End Function


		Public Function FindDiskBySerial(ByVal iModel As String, ByRef iDiskSerial As String, ByRef iAllDriveInfo As List(Of DriveInfo)) As Boolean
			Dim searcher As ManagementObjectSearcher
			Dim i As Integer = 0
			Dim FOUND_IT As Boolean = False
			Try
				Dim drive As DriveInfo
				Dim item As ManagementObject
				Dim mDriveInfo As DriveInfo
				Dim AllDriveInfo As List(Of DriveInfo) = New List(Of DriveInfo)
				FOUND_IT = False
				searcher = New ManagementObjectSearcher("SELECT * FROM Win32_DiskDrive")
				For Each item In searcher.Get()
					drive = New DriveInfo
					drive.Model = item("Model").ToString
					drive.Type = item("InterfaceType").ToString
					AllDriveInfo.Add(drive)
				Next

				searcher = New ManagementObjectSearcher("SELECT * FROM Win32_PhysicalMedia")
				For Each item In searcher.Get()
					If AllDriveInfo.Count > i Then
						mDriveInfo = AllDriveInfo(i)
						If (item("SerialNumber") Is Nothing) Then
							mDriveInfo.SerialNumber = ""
						Else
							mDriveInfo.SerialNumber = CleanSerial(VB.Trim(item("SerialNumber").ToString))
							mDriveInfo.SerialNumber = Microsoft.VisualBasic.Right("ABABABABAB" & mDriveInfo.SerialNumber, 10)
							' iModel is compared against the padded ten-character serial, so the
							' caller must supply the serial in that same padded form.
							If iModel <> "" AndAlso mDriveInfo.SerialNumber.Trim() = iModel.Trim() AndAlso iDiskSerial = "" Then
								iDiskSerial = mDriveInfo.SerialNumber
								FOUND_IT = True
							End If
						End If
					End If
					i = i + 1
				Next
				iAllDriveInfo = AllDriveInfo
				Return FOUND_IT
			Catch ex As Exception
				MsgBox(ex.Message)
				Return False
			End Try
		End Function

		Private Function CleanSerial(ByVal n As String) As String
			Dim s As String
			Dim i, nLen As Integer

			' Empty input returns at once, without calling NormalizeToAbc.
			If n = "" Then
				CleanSerial = ""
				Exit Function
			End If
			s = ""
			' Uppercasing first means only A to Z and 0 to 9 survive the filter. For example,
			' WD-WCC4 E1 reduces to WDWCC4E1 before normalization.
			n = UCase(n)
			For i = 1 To Len(n)
				If (Asc(Mid(n, i, 1)) >= Asc("A") And Asc(Mid(n, i, 1)) <= Asc("Z")) Or (Asc(Mid(n, i, 1)) >= Asc("0") And Asc(Mid(n, i, 1)) <= Asc("9")) Then
					s = s & Mid(n, i, 1)
				ElseIf Asc(Mid(n, i, 1)) >= Asc("a") And Asc(Mid(n, i, 1)) <= Asc("z") Then
					s = s & UCase(Mid(n, i, 1))
				End If
			Next

			CleanSerial = modRCKLIC.NormalizeToAbc(s)

		End Function

	End Module
End Namespace
