' Gathers the licensing helpers: picking a hardware identifier from the first source that yields
' one, keeping key text in the application's registry settings and in three small files beside the
' executable, and converting numbers between hex text and the letter form made by
' RCK02Net.Main.NumToAbc. On load, each file reader checks the stored text's length, and for two
' of the files also its hex or codec validity, and deletes a file that fails so a later save can
' recreate it. Saves into the system and license files are skipped while a file of 10 bytes or
' more already exists, unless forced. ParseHex and FormatHex are inverses over 12 hex digits and
' sit under the two Abc conversions.
Namespace LicenseState
Friend Module modRCKLIC

    ''' <summary>
    ''' Module-wide state; none of the functions in this module read or write these fields.
    ''' </summary>
    Public SerialNumber As String
    Public ActivationCode As String
    Public ComputerId As String
    Public UniqueID As String
    Public IdentifierSource As RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL = RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL.E_NONE
    Public HardwareLabel As String
    Public RandomSeed As Double
    Public MessageTitle As String
    Public PendingCode As String = ""
    Public SavedCode As String = ""
    Public LicenseNo As Double = 100

    ''' <summary>
    ''' Tries sources in a fixed order: board, disk, processor, MAC, then volume (automatic mode
    ''' only). A result equal to "ABABABABAB" counts as no identifier and moves on to the next
    ''' source. idSource is set only when a source succeeds. If every source fails, the last result
    ''' is returned and idSource keeps its value. A mode that matches no branch returns "".
    ''' </summary>
    Public Function ResolveHardwareId(ByVal mode_ As RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC, ByRef idSource As RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL) As String
        Dim strAutoSerNo As String = ""
        ' In a single-source mode only the matching block runs, so a failed source's result is
        ' returned by the final Return without trying the others.
        If ((mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK) Or (mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_BASEBORDSR)) Then
            strAutoSerNo = HardwareQueries.HardwareIdentifiers.GetBaseBoardSerial()
            If strAutoSerNo <> "ABABABABAB" Then
                idSource = RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL.E_BASEBORDNO
                Return strAutoSerNo
            End If
        End If

        If ((mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_HDDSRNO) Or
            (mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_HDDSRNO)) Then
            Dim blnHDDAllDrives As Boolean = False
            strAutoSerNo = HardwareQueries.HardwareIdentifiers.GetDiskSerials(blnHDDAllDrives, Nothing)
            If strAutoSerNo <> "ABABABABAB" Then
                idSource = RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL.E_HDDSR
                Return strAutoSerNo
            End If
        End If
        If ((mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_PROCESSORSRNO) Or
            (mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_PROCESSORSRNO)) Then
            strAutoSerNo = HardwareQueries.HardwareIdentifiers.GetProcessorId()
            If strAutoSerNo <> "ABABABABAB" Then
                idSource = RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL.E_PROCESSORID
                Return strAutoSerNo
            End If
        End If
        If ((mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK Or mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_MACADDRES) Or
            (mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_MACADDRES)) Then
            strAutoSerNo = HardwareQueries.HardwareIdentifiers.GetMacAddress()
            If strAutoSerNo <> "ABABABABAB" Then
                idSource = RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL.E_MACADDRESS
                Return strAutoSerNo
            End If
        End If


        ' The volume lookup has no mode of its own and is reached only as the last automatic
        ' fallback.
        If (mode_ = RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK) Then
            strAutoSerNo = VolumeSerial.VolumeSerialHelper.GetVolumeId("")
            If strAutoSerNo <> "ABABABABAB" Then
                idSource = RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL.E_HDDLABEL
                Return strAutoSerNo
            End If
        End If

        Return strAutoSerNo
    End Function

    ''' <summary>
    ''' "G" reads the named value under the fixed application and section, giving "" when it is
    ''' absent; any other first argument saves strVALUE and the function then returns "".
    ''' </summary>
    Public Function GetOrSaveSetting(ByVal strGetSet As String, ByVal strProm As String, Optional ByVal strVALUE As String = "") As String
        Dim strREGVALUE As String = ""
        If strGetSet = "G" Then
            strREGVALUE = GetSetting("LanvoDor", "APP", strProm, "")
        Else
            SaveSetting("LanvoDor", "APP", strProm, strVALUE)
        End If
        Return strREGVALUE
    End Function

    ''' <summary>
    ''' With bGet, reads the key from the file into sKey and returns it; without bGet, writes sKey
    ''' only when the file is missing, shorter than 10 bytes, or bForceDel is set, otherwise leaving
    ''' the stored key and returning sKey unchanged.
    ''' </summary>
    Public Function ExchangeSystemFile(ByVal bGet As Boolean, ByRef sKey As String, ByVal bForceDel As Boolean) As String

        Dim strDir As String
        Dim iFile As Short
        Dim bAppendMode As Boolean

        ' A trailing backslash is stripped so the "\" prefix on the file name never yields a
        ' doubled separator.
        If Right$(My.Application.Info.DirectoryPath, 1) = "\" Then
            strDir = Left(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath) - 1)
        Else
            strDir = My.Application.Info.DirectoryPath
        End If

        iFile = FreeFile()

        If bGet Then
            If Len(Dir(strDir & "\RCKSYSP.DLL", FileAttribute.Normal)) <> 0 Then
                FileOpen(iFile, strDir & "\RCKSYSP.DLL", OpenMode.Input)
                ' Input reads back the first field written by WriteLine, which stores the string
                ' in quotes; if the file is absent, sKey keeps the caller's value.
                Input(iFile, sKey)
                FileClose(CInt(iFile))
                ' A valid entry is 26 characters with characters 3 to 26 all uppercase hex; the
                ' first two characters are not checked.
                If Len(sKey) = 26 Then
                    If IsHexString(Mid(sKey, 3)) = False Then
                        ' Attributes are reset to normal before Kill so that a read-only flag does
                        ' not make the delete fail.
                        SetAttr(strDir & "\RCKSYSP.DLL", vbNormal)
                        Kill(strDir & "\RCKSYSP.DLL")
                        sKey = ""
                    End If
                Else
                    SetAttr(strDir & "\RCKSYSP.DLL", vbNormal)
                    Kill(strDir & "\RCKSYSP.DLL")
                    sKey = ""
                End If
            End If
        Else

            bAppendMode = False
            If Trim(Dir(strDir & "\RCKSYSP.DLL", FileAttribute.Normal)) <> "" Then
                ' A file under 10 bytes cannot hold a full key and is treated as empty, so it gets
                ' overwritten.
                If FileLen(strDir & "\RCKSYSP.DLL") < 10 Then
                    bAppendMode = True
                End If
            End If

            If (bAppendMode = True) Or (Trim(Dir(strDir & "\RCKSYSP.DLL", FileAttribute.Normal)) = "") Or bForceDel Then
                FileOpen(iFile, strDir & "\RCKSYSP.DLL", OpenMode.Output)
                WriteLine(iFile, sKey)
                FileClose(CInt(iFile))
            End If

        End If

        Return sKey

    End Function

    ''' <summary>
    ''' Same layout as ExchangeSystemFile, but the stored key must be 28 characters and pass
    ''' LicenseCodec validation after ShuffleKeyString(False, ...), and a save always overwrites the
    ''' file regardless of its size or bForceDel.
    ''' </summary>
    Public Function ExchangeSecondaryFile(ByVal bGet As Boolean, ByRef sKey As String, ByVal bForceDel As Boolean) As String

        Dim strDir As String
        Dim iFile As Short
        Dim bAppendMode As Boolean

        If Right$(My.Application.Info.DirectoryPath, 1) = "\" Then
            strDir = Left(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath) - 1)
        Else
            strDir = My.Application.Info.DirectoryPath
        End If

        iFile = FreeFile()

        If bGet Then
            If Len(Dir(strDir & "\RCKSYSS.DLL", FileAttribute.Normal)) <> 0 Then
                FileOpen(iFile, strDir & "\RCKSYSS.DLL", OpenMode.Input)
                Input(iFile, sKey)
                FileClose(CInt(iFile))
                If Len(sKey) = 28 Then
                    ' Any nonzero result from ValidateKeyText counts as invalid and discards the
                    ' file.
                    If LicenseCodes.LicenseCodec.ValidateKeyText(LicenseCodes.LicenseCodec.ShuffleKeyString(False, sKey, "")) <> 0 Then
                        SetAttr(strDir & "\RCKSYSS.DLL", vbNormal)
                        Kill(strDir & "\RCKSYSS.DLL")
                        sKey = ""
                    End If
                Else
                    SetAttr(strDir & "\RCKSYSS.DLL", vbNormal)
                    Kill(strDir & "\RCKSYSS.DLL")
                    sKey = ""
                End If
            End If
        Else
            bAppendMode = False
            If Trim(Dir(strDir & "\RCKSYSS.DLL", FileAttribute.Normal)) <> "" Then
                If FileLen(strDir & "\RCKSYSS.DLL") < 10 Then
                    bAppendMode = True
                End If
            End If

            FileOpen(iFile, strDir & "\RCKSYSS.DLL", OpenMode.Output)
            WriteLine(iFile, sKey)
            FileClose(CInt(iFile))

        End If

        Return sKey

    End Function

    ''' <summary>
    ''' sKey is passed ByVal here, so a key read from the file reaches the caller only through the
    ''' return value; a valid entry is exactly 22 characters with no content check.
    ''' </summary>
    Public Function ExchangeLicenseFile(ByVal bGet As Boolean, ByVal sKey As String, ByVal bForceDel As Boolean) As String

        Dim strDir As String
        Dim iFile As Short
        Dim bAppendMode As Boolean

        If Right$(My.Application.Info.DirectoryPath, 1) = "\" Then
            strDir = Left(My.Application.Info.DirectoryPath, Len(My.Application.Info.DirectoryPath) - 1)
        Else
            strDir = My.Application.Info.DirectoryPath
        End If

        iFile = FreeFile()

        If bGet Then
            If Len(Dir(strDir & "\RCKLIC.TXT", FileAttribute.Normal)) <> 0 Then
                FileOpen(iFile, strDir & "\RCKLIC.TXT", OpenMode.Input)
                Input(iFile, sKey)
                FileClose(CInt(iFile))
                If Len(sKey) <> 22 Then
                    SetAttr(strDir & "\RCKLIC.TXT", vbNormal)
                    Kill(strDir & "\RCKLIC.TXT")
                    sKey = ""
                End If
            End If
        Else

            bAppendMode = False
            If Trim(Dir(strDir & "\RCKLIC.TXT", FileAttribute.Normal)) <> "" Then
                If FileLen(strDir & "\RCKLIC.TXT") < 10 Then
                    bAppendMode = True
                End If
            End If

            If (bAppendMode = True) Or (Trim(Dir(strDir & "\RCKLIC.TXT", FileAttribute.Normal)) = "") Or bForceDel Then
                FileOpen(iFile, strDir & "\RCKLIC.TXT", OpenMode.Output)
                WriteLine(iFile, sKey)
                FileClose(CInt(iFile))
            End If

        End If

        Return sKey

    End Function


    ''' <summary>
    ''' Uses a binary compare, so lowercase a-f fail; an empty string has no characters to reject
    ''' and returns True.
    ''' </summary>
    Public Function IsHexString(ByRef s As String) As Boolean
        Dim i As Short
        For i = 1 To Len(s)
            If InStr(1, "0123456789ABCDEF", Mid(s, i, 1), vbBinaryCompare) = 0 Then
                IsHexString = False
                Exit Function
            End If
        Next
        IsHexString = True
    End Function

    ''' <summary>
    ''' The hex text is parsed to a Double and handed to NumToAbc along with dbNoOfPins.
    ''' </summary>
    Public Function ConvertHexToAbc(ByVal strAbcString As String, Optional ByRef dbNoOfPins As Double = 12) As String
        Dim dbNumber As Double = ParseHex(strAbcString)
        Dim strURL As String
        strURL = RCK02Net.Main.NumToAbc(New Decimal(dbNumber), dbNoOfPins)
        Return strURL
    End Function


    ''' <summary>
    ''' The reverse of ConvertHexToAbc: the letter text goes to a number through AbcToNum, and
    ''' FormatHex left-pads or trims it to dbNoOfPins hex digits, 12 by default.
    ''' </summary>
    Public Function ConvertAbcToHex(ByRef strURL As String, Optional ByRef dbNoOfPins As Double = 12) As String
        Dim strAbc As String
        Dim dbNumber As Decimal
        dbNumber = New Decimal(RCK02Net.Main.AbcToNum(strURL))
        strAbc = FormatHex(dbNumber, dbNoOfPins)
        Return strAbc
    End Function

    ''' <summary>
    ''' Walks the 12 hex places from 16^11 down to 1, so only values below 16^12 are covered. The
    ''' digit table has no "0": a place value m of 1 to 15 picks character m, and a zero place adds
    ''' "0" only after the first nonzero digit, which drops leading zeros. Example: 255 gives "F" at
    ''' 16 (m = 15, remainder 15) and "F" at 1, so "FF"; with iLen 12 this becomes "0000000000FF".
    ''' Zero gives "" when iLen is 0.
    ''' </summary>
    Public Function FormatHex(ByVal dbNumberD As Decimal, Optional ByVal iLen As Integer = 0) As String
        Dim dbNumber As Decimal = dbNumberD
        Dim dbPower As Decimal
        Dim sValue As String
        Dim sResult As String
        Dim n As Integer
        Dim m As Decimal

        sResult = ""
        sValue = "123456789ABCDEF"
        For n = 12 To 1 Step -1
            dbPower = CDec(16 ^ (n - 1))

            If dbNumber >= dbPower Then
                m = Int(dbNumber / dbPower)
                dbNumber = dbNumber - dbPower * m
                sResult = sResult & Mid$(sValue, CInt(m), 1)
            Else
                If sResult <> "" Then
                    sResult = sResult & "0"
                End If
            End If
        Next

        If iLen = 0 Then
            FormatHex = sResult
        Else
            ' Right$ pads short results with zeros and keeps only the last iLen characters of
            ' longer ones.
            FormatHex = Right$(New String("0"c, iLen) & sResult, iLen)
        End If
    End Function

    Public Function ParseHex(ByRef strChar As String) As Double
        Dim dbPower(12) As Double
        Dim sValue As String
        Dim strPadded As String
        Dim n As Short
        Dim iPos As Double
        Dim dbResult As Double
        Dim dbCurrentValue As Double

        sValue = "123456789ABCDEF"
        dbResult = 0

        ' Left-pads to 12 characters; longer input keeps only its last 12 characters.
        strPadded = Right$(New String("0"c, 12) & strChar, 12)

        ' dbPower(n) ends up as 16^(n-1), so index 12 holds the weight of the leftmost padded
        ' character.
        dbCurrentValue = 1
        For n = 1 To 12
            dbPower(n) = dbCurrentValue
            dbCurrentValue = dbPower(n) * 16
        Next

        dbCurrentValue = 1
        ' dbCurrentValue is reused as the character position 1 to 12 while n counts the weight
        ' down. Example: "FF" pads to "0000000000FF", so positions 11 and 12 add 15*16 and 15*1,
        ' giving 255.
        For n = 12 To 1 Step -1
            If Mid$(strPadded, CInt(dbCurrentValue), 1) <> "0" Then
                ' A character outside "1"-"F", lowercase included, gives InStr 0 and adds nothing.
                iPos = InStr(1, sValue, Mid$(strPadded, CInt(dbCurrentValue), 1), vbBinaryCompare)
                dbResult = dbResult + dbPower(n) * iPos
            End If
            dbCurrentValue = dbCurrentValue + 1
        Next
        ParseHex = dbResult
    End Function

    ''' <summary>
    ''' The first marker file found in the application folder picks a single identifier source,
    ''' checked in the order M, B, H, P; with none present the search is automatic.
    ''' </summary>
    Public Function DetectSetupSource() As RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC
        If Len(Dir(My.Application.Info.DirectoryPath & "\RCKM.SET", FileAttribute.Normal)) <> 0 Then
            Return RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_MACADDRES
        ElseIf Len(Dir(My.Application.Info.DirectoryPath & "\RCKB.SET", FileAttribute.Normal)) <> 0 Then
            Return RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_BASEBORDSR
        ElseIf Len(Dir(My.Application.Info.DirectoryPath & "\RCKH.SET", FileAttribute.Normal)) <> 0 Then
            Return RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_HDDSRNO
        ElseIf Len(Dir(My.Application.Info.DirectoryPath & "\RCKP.SET", FileAttribute.Normal)) <> 0 Then
            Return RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_PROCESSORSRNO
        Else
            Return RCK02Net.Main.AUTO_BASEBORD_HDD_PROC_MAC.E_AUTOSEEK
        End If
    End Function

    ''' <summary>
    ''' Splits the input into digits and letters, keeping each group in its original order,
    ''' upper-casing the letters and dropping everything else. The letters come first, followed by
    ''' the NumToAbc form of the digits. Example: "ab-12c3" gives letters "ABC" and digits "123", so
    ''' the result is "ABC" followed by NumToAbc(123, 0).
    ''' </summary>
    Public Function NormalizeToAbc(ByRef strSerNo As String) As String

        Dim iIndex As Integer
        Dim strNewSerNo As String
        Dim strEachChar As String
        Dim strCharsOnly As String
        Dim dbNumber As Double

        strNewSerNo = ""
        strCharsOnly = ""
        strEachChar = ""

        For iIndex = 1 To Len(strSerNo)
            strEachChar = Mid(strSerNo, iIndex, 1)
            If CDbl(Asc(strEachChar)) >= 48 And CDbl(Asc(strEachChar)) <= 57 Then
                strNewSerNo = strNewSerNo & strEachChar
            ElseIf strEachChar >= "A" And strEachChar <= "Z" Then
                strCharsOnly = strCharsOnly & strEachChar
            ElseIf strEachChar >= "a" And strEachChar <= "z" Then
                strCharsOnly = strCharsOnly & UCase(strEachChar)
            End If
        Next

        ' At most the first 15 digits are used, and these stay below 2^53, so the Double holds
        ' them exactly; with no digits, Val("") gives 0.
        dbNumber = Val(Mid(strNewSerNo, 1, 15))

        Return strCharsOnly & RCK02Net.Main.NumToAbc(New Decimal(dbNumber), 0)

    End Function

End Module
End Namespace
