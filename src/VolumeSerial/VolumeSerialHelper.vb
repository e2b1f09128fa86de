Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices

Namespace VolumeSerial
Friend Module VolumeSerialHelper

    Private Declare Function GetVolumeInformation Lib "kernel32" Alias "GetVolumeInformationA" (ByVal rootPathName As String, ByVal volumeNameBuffer As String, ByVal volumeNameSize As Integer, ByRef volumeSerialNumber As Integer, ByRef maximumComponentLength As Integer, ByRef fileSystemFlags As Integer, ByVal fileSystemNameBuffer As String, ByVal fileSystemNameSize As Integer) As Integer

    Public Function GetVolumeId(Optional ByVal n As String = "") As String
        Dim flags, maxLength, serial, fsNameSize, volumeNameSize As Integer
        Dim valid As Boolean
        Dim drive, pos As Short
        Dim fsName, rootPath, hexSerial, id As String
        Dim volumeName As String = ""
        fsName = ""
        id = ""
        rootPath = ""
        On Error GoTo err
        ' Drives C:, D: and E: are tried in turn unless n names a root, in which case only that
        ' root is tried.
        For drive = 67 To 69
            If n = "" Then
                rootPath = Chr(drive) & ":\"
            Else
                rootPath = n
            End If
            ' The buffers are empty with zero sizes, so only the serial number output is used.
            If GetVolumeInformation(rootPath, volumeName, volumeNameSize, serial, maxLength, flags, fsName, fsNameSize) <> 0 Then
                hexSerial = Hex(serial).PadLeft(8, "0"c)
                For pos = 1 To 8
                    ' Decimal digits 0 to 9 become the letters A to J and the hex letters stay, so
                    ' serial 1A2B3C4D maps to BACBDCED.
                    If Asc(Mid(hexSerial, pos, 1)) >= 48 And Asc(Mid(hexSerial, pos, 1)) <= 57 Then
                        id &= Chr(CInt(65 + Val(Mid(hexSerial, pos, 1))))
                    Else
                        id &= Mid(hexSerial, pos, 1)
                    End If
                Next
                ' Padding on the left and keeping the right ten characters gives ten letters, for
                ' example ABBACBDCED.
                id = Right("ABABABABAB" & id, 10)
                If (Len(id) = 10) Then
                    valid = True
                    For pos = 1 To 10
                        If Not (Asc(Mid(id, pos, 1)) >= 65 And Asc(Mid(id, pos, 1)) <= 90) Then
                            valid = False
                            Exit For
                        End If
                    Next
                    ' A result is accepted only if all ten characters are uppercase letters and it
                    ' differs from the bare pad.
                    If valid And (id <> "ABABABABAB") Then
                        GetVolumeId = id
                        Exit Function
                    End If
                End If
                ' With an explicit root, only one attempt is made, and failure falls through to
                ' the fallback below.
                If (n <> "") Then Exit For
            Else
                If (n <> "") Then Exit For
            End If
        Next
        On Error GoTo 0
' This is reached on any runtime error and whenever no attempt succeeds, and it builds the ID from
' drive C through a separate helper.
err:
        Dim prefix As String = "ABABABABAB"
        Dim driveSerial As String = HardwareQueries.HardwareIdentifiers.GetVolumeSerial("C")
        GetVolumeId = Right(prefix & Global.LicenseState.modRCKLIC.NormalizeToAbc(driveSerial), 10)
    End Function

End Module
End Namespace
