Imports LicenseState

Namespace LicenseCodes
''' <summary>
''' Builds and checks letter-only license codes, and stores shuffled keys in RCKLIC files. Each
''' Encode function packs its fields into letters A to Z, appends a checksum through
''' CheckCodeChecksum, and shifts every letter with ScrambleCode. That shift uses a pseudo-random
''' stream seeded from a two-letter prefix and the product string, and the result is then mapped
''' through the HID_Key alphabet by SubstituteAlphabet. The matching Parse function undoes these
''' steps in reverse order and returns 0, or a negative code for a bad length, non-letters, a
''' checksum mismatch or an out-of-range width. NextRandomValue advances a shared RandomSeed, which
''' ScrambleCode, GenerateRandomKey, ShuffleKeyString and GenerateTwoLetterCode each reseed before
''' drawing, so any draw in between changes later results. The AccessLicenseFile functions write or
''' read a key that has been padded with random characters and shuffled by ShuffleKeyString.
''' </summary>
Module LicenseCodec

    ''' <summary>
    ''' Packs the 10-character serial, the label as a letter (0 gives "A") and Insertion as a letter
    ''' (1 gives "A") into 12 characters; the checksum makes 15, and ScrambleCode prefixes MAC, so a
    ''' two-letter MAC gives the 17 characters ParseSerial17 expects. Only labels 0 to 25 and
    ''' Insertion values 1 to 26 come back unchanged, because ScrambleCode folds every value into 1
    ''' to 26.
    ''' </summary>
    Public Function EncodeSerialWithLabel(ByVal PRD_ID As String, ByVal MAC As String, ByVal serial As String, ByVal label As RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByVal Insertion As Short, ByVal Check As Double, ByVal HID_Key As String) As String
        '英文大写+数字+4444

        Dim v As String

        v = serial
        v = v & Chr(CInt(label) + 65)
        v = v & Chr(Insertion + 64)

        Dim bf As Boolean
        bf = True

        ' In True mode CheckCodeChecksum appends the checksum to v in place through its ByRef
        ' argument; its return value is not used here.
        Call CheckCodeChecksum(True, v)
        bf = True
        ' Scrambling after the checksum covers the checksum characters too, so the parser can
        ' verify them only after unscrambling; PRD_ID and Check must equal the DRV_ID and Check
        ' given to ParseSerial17.
        v = ScrambleCode(bf, PRD_ID, MAC, v, Check)

        ' Substitution is the last step, so it is the first one the parser reverses; HID_Key needs
        ' 26 distinct characters for the mapping to be undone.
        v = SubstituteAlphabet(True, v, HID_Key)

        EncodeSerialWithLabel = v

    End Function

    ''' <summary>
    ''' Reverses EncodeSerialWithLabel and returns -1 when the input without dashes is not 17
    ''' characters, -2 when it is not all A to Z after reverse substitution, -3 on a checksum
    ''' mismatch, and 0 with serial, label and Insertion filled in.
    ''' </summary>
    Public Function ParseSerial17(ByVal input As String, ByVal DRV_ID As String, ByRef serial As String, ByRef label As RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByRef Insertion As Short, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+4444

        Dim v As String
        Dim bf As Boolean
        ' Dashes are removed before the length check, so dash-grouped input is measured without
        ' them.
        v = Replace(input, "-", "")
        If Len(v) <> 17 Then
            ParseSerial17 = -1
            Exit Function
        End If
        v = SubstituteAlphabet(False, v, HID_Key)
        ' Characters absent from HID_Key pass through SubstituteAlphabet unchanged, so input
        ' containing them fails here.
        If IsUpperLetterCode(v) = False Then
            ParseSerial17 = -2
            Exit Function
        End If

        bf = False
        ' With IsRestore False, ScrambleCode takes the first two characters as its seed prefix and
        ' returns only the remaining 15 characters, so the "" passed here is never read.
        v = ScrambleCode(bf, DRV_ID, "", v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParseSerial17 = -3
            Exit Function
        End If

        ' Drops the three checksum characters, leaving serial at 1-10, label at 11 and Insertion
        ' at 12.
        v = Left(v, Len(v) - 3)

        serial = Mid(v, 1, 10)

        ' Subtracting 65 undoes the encoder's +65, so "C" gives label 2.
        label = Asc(Mid(v, 11, 1)) - 65

        ' Insertion uses an offset of 64, so "C" gives 3.
        Insertion = Asc(Mid(v, 12, 1)) - 64

        ParseSerial17 = 0
    End Function

    ''' <summary>
    ''' Same pipeline without a label: 10 serial characters plus the Insertion letter make 11, the
    ''' checksum brings this to 14, and a two-letter MAC prefix gives 16, the length ParseSerial16
    ''' checks.
    ''' </summary>
    Public Function EncodeShortSerial(ByVal PRD_ID As String, ByVal MAC As String, ByVal serial As String, ByVal Insertion As Short, ByVal Check As Double, ByVal HID_Key As String) As String
        '英文大写+数字+4444

        Dim v As String

        v = serial

        v = v & Chr(Insertion + 64)

        Dim bf As Boolean
        bf = True

        Call CheckCodeChecksum(True, v)
        bf = True
        v = ScrambleCode(bf, PRD_ID, MAC, v, Check)

        v = SubstituteAlphabet(True, v, HID_Key)

        EncodeShortSerial = v

    End Function

    ''' <summary>
    ''' Reverses EncodeShortSerial with the same return codes as ParseSerial17; MAC_ID takes the
    ''' role of the encoder's PRD_ID and must equal it.
    ''' </summary>
    Public Function ParseSerial16(ByVal input As String, ByVal MAC_ID As String, ByRef serial As String, ByRef Insertion As Short, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+4444
        Dim v As String
        Dim bf As Boolean

        v = Replace(input, "-", "")
        If Len(v) <> 16 Then
            ParseSerial16 = -1
            Exit Function
        End If

        v = SubstituteAlphabet(False, v, HID_Key)
        If IsUpperLetterCode(v) = False Then
            ParseSerial16 = -2
            Exit Function
        End If

        bf = False
        ' ScrambleCode overwrites the Left(v, 2) argument when IsRestore is False, so the result
        ' is the same as passing "".
        v = ScrambleCode(bf, MAC_ID, Left(v, 2), v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParseSerial16 = -3
            Exit Function
        End If

        v = Left(v, Len(v) - 3)

        serial = Mid(v, 1, 10)

        ' After the checksum is removed only 11 characters remain, and position 11 is the
        ' Insertion letter.
        Insertion = Asc(Mid(v, 11, 1)) - 64

        ParseSerial16 = 0

    End Function

    ''' <summary>
    ''' Adds a three-letter KEY_Protector to the label layout: 10 + 1 + 1 + 3 = 15 characters, 18
    ''' with the checksum and 20 with a two-letter MAC, matching ParseSerial20.
    ''' </summary>
    Public Function EncodeSerialWithSuffix(ByVal PRD_ID As String, ByVal MAC As String, ByVal serial As String, ByVal label As RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByVal Insertion As Short, ByVal Check As Double, ByVal HID_Key As String, Optional ByVal KEY_Protector As String = "AAA") As String
        '英文大写+数字+20位

        Dim v As String

        v = serial
        v = v & Chr(CInt(label) + 65)
        v = v & Chr(Insertion + 64)
        ' Left-pads with "A" and keeps the last three characters, so "B" becomes "AAB" and "WXYZ"
        ' becomes "XYZ"; ParseSerial20 returns the padded form.
        v = v & Right("AAA" & KEY_Protector, 3)

        Dim bf As Boolean
        bf = True

        Call CheckCodeChecksum(True, v)
        bf = True
        v = ScrambleCode(bf, PRD_ID, MAC, v, Check)

        v = SubstituteAlphabet(True, v, HID_Key)

        EncodeSerialWithSuffix = v

    End Function

    ''' <summary>
    ''' Reverses EncodeSerialWithSuffix; DiskID must equal the encoder's PRD_ID, and Check and
    ''' HID_Key must match as well.
    ''' </summary>
    Public Function ParseSerial20(ByVal input As String, ByVal DiskID As String, ByRef serial As String, ByRef label As RCK02Net.Main.BASEBORD_HDD_PROC_MAC_LABEL, ByRef Insertion As Short, ByRef KEY_Protector As String, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+20位

        Dim v As String
        Dim bf As Boolean
        v = Replace(input, "-", "")
        If Len(v) <> 20 Then
            ParseSerial20 = -1
            Exit Function
        End If
        v = SubstituteAlphabet(False, v, HID_Key)
        If IsUpperLetterCode(v) = False Then
            ParseSerial20 = -2
            Exit Function
        End If

        bf = False
        v = ScrambleCode(bf, DiskID, "", v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParseSerial20 = -3
            Exit Function
        End If

        v = Left(v, Len(v) - 3)

        serial = Mid(v, 1, 10)

        label = Asc(Mid(v, 11, 1)) - 65

        Insertion = Asc(Mid(v, 12, 1)) - 64
        ' Characters 13-15 are the KEY_Protector exactly as stored, including any leading "A"
        ' padding.
        KEY_Protector = Mid(v, 13, 3)

        ParseSerial20 = 0
    End Function

    ''' <summary>
    ''' Like EncodeSerialWithSuffix without a label: 10 + 1 + 3 = 14 characters, 17 with the
    ''' checksum and 19 with a two-letter MAC, matching ParseSerial19.
    ''' </summary>
    Public Function EncodeSerialPadded(ByVal PRD_ID As String, ByVal MAC As String, ByVal serial As String, ByVal Insertion As Short, ByVal KEY_Protector As String, ByVal Check As Double, ByVal HID_Key As String) As String
        '英文大写+数字+20位

        Dim v As String

        v = serial
        v = v & Chr(Insertion + 64)
        v = v & Right("AAA" & KEY_Protector, 3)

        Dim bf As Boolean
        bf = True

        Call CheckCodeChecksum(True, v)
        bf = True
        v = ScrambleCode(bf, PRD_ID, MAC, v, Check)

        v = SubstituteAlphabet(True, v, HID_Key)

        EncodeSerialPadded = v
    End Function

    ''' <summary>
    ''' Reverses EncodeSerialPadded; once the checksum is removed, characters 1-10 are the serial,
    ''' 11 is the Insertion letter and 12-14 are the KEY_Protector.
    ''' </summary>
    Public Function ParseSerial19(ByVal input As String, ByVal MAC_ID As String, ByRef serial As String, ByRef Insertion As Short, ByRef KEY_Protector As String, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+20位
        Dim v As String
        Dim bf As Boolean

        v = Replace(input, "-", "")
        If Len(v) <> 19 Then
            ParseSerial19 = -1
            Exit Function
        End If

        v = SubstituteAlphabet(False, v, HID_Key)
        If IsUpperLetterCode(v) = False Then
            ParseSerial19 = -2
            Exit Function
        End If

        bf = False
        v = ScrambleCode(bf, MAC_ID, Left(v, 2), v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParseSerial19 = -3
            Exit Function
        End If

        v = Left(v, Len(v) - 3)

        serial = Mid(v, 1, 10)

        Insertion = Asc(Mid(v, 11, 1)) - 64
        KEY_Protector = Mid(v, 12, 3)
        ParseSerial19 = 0

    End Function

    ''' <summary>
    ''' Puts the Insertion letter first and a 20-character UNQ_ID after it: 21 characters, 24 with
    ''' the checksum and 26 with a two-letter MAC, matching ParseSerial26.
    ''' </summary>
    Public Function EncodeLongSerial(ByVal PRD_ID As String, ByVal MAC As String, ByVal Check As Double, ByVal Insertion As Short, ByVal HID_Key As String, ByVal UNQ_ID As String) As String
        '英文大写+数字+20位
        Dim v As String

        v = Chr(Insertion + 64)
        ' Pads UNQ_ID on the left with "A" and keeps the rightmost 20 characters, so "XYZ" becomes
        ' seventeen "A" followed by "XYZ", and a longer ID keeps only its last 20.
        v = v & Right("AAAAAAAAAAAAAAAAAAAAA" & UNQ_ID, 20)

        Dim bf As Boolean
        bf = True

        Call CheckCodeChecksum(True, v)
        bf = True
        v = ScrambleCode(bf, PRD_ID, MAC, v, Check)

        v = SubstituteAlphabet(True, v, HID_Key)

        EncodeLongSerial = v
    End Function

    ''' <summary>
    ''' Reverses EncodeLongSerial; MAC must equal the encoder's PRD_ID, and the returned UNQ_ID
    ''' keeps its leading "A" padding.
    ''' </summary>
    Public Function ParseSerial26(ByVal input As String, ByVal MAC As String, ByRef Insertion As Short, ByRef UNQ_ID As String, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+20位
        Dim v As String
        Dim bf As Boolean

        v = Replace(input, "-", "")
        If Len(v) <> 26 Then
            ParseSerial26 = -1
            Exit Function
        End If

        v = SubstituteAlphabet(False, v, HID_Key)
        If IsUpperLetterCode(v) = False Then
            ParseSerial26 = -2
            Exit Function
        End If

        bf = False
        v = ScrambleCode(bf, MAC, "", v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParseSerial26 = -3
            Exit Function
        End If

        v = Left(v, Len(v) - 3)

        Insertion = Asc(Mid(v, 1, 1)) - 64
        UNQ_ID = Mid(v, 2, 20)

        ParseSerial26 = 0

    End Function

    ''' <summary>
    ''' Layout is a fixed "A", a 20-character left-padded UNQ_ID and the Insertion letter, 22
    ''' characters in all, 25 with the checksum and 27 with a two-letter MAC.
    ''' </summary>
    Public Function EncodePrefixedSerial(ByVal PRD_ID As String, ByVal MAC As String, ByVal Insertion As Short, ByVal UNQ_ID As String, ByVal Check As Double, ByVal HID_Key As String) As String
        '英文大写+数字+20位

        Dim v As String

        v = "A" & Right("AAAAAAAAAAAAAAAAAAAA" & UNQ_ID, 20)
        v = v & Chr(Insertion + 64)

        Dim bf As Boolean
        bf = True

        Call CheckCodeChecksum(True, v)
        bf = True
        ' Appending "A" to PRD_ID changes both the seed from GetProductCode and the per-position
        ' CharCodeAt values; ParseSerial27 appends the same "A" to its MAC argument.
        v = ScrambleCode(bf, PRD_ID & "A", MAC, v, Check)

        v = SubstituteAlphabet(True, v, HID_Key)

        EncodePrefixedSerial = v

    End Function

    ''' <summary>
    ''' Reverses EncodePrefixedSerial; after the checksum is removed, character 1 is the fixed "A",
    ''' 2-21 are the UNQ_ID and 22 is the Insertion letter.
    ''' </summary>
    Public Function ParseSerial27(ByVal input As String, ByVal MAC As String, ByRef Insertion As Short, ByRef UNQ_ID As String, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+20位
        Dim v As String

        Dim bf As Boolean

        v = ""

        v = Replace(input, "-", "")
        If Len(v) <> 27 Then
            ParseSerial27 = -1
            Exit Function
        End If

        v = SubstituteAlphabet(False, v, HID_Key)
        If IsUpperLetterCode(v) = False Then
            ParseSerial27 = -2
            Exit Function
        End If

        bf = False
        v = ScrambleCode(bf, MAC & "A", Left(v, 2), v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParseSerial27 = -3
            Exit Function
        End If

        v = Left(v, Len(v) - 3)

        UNQ_ID = Mid(v, 2, 20)

        Insertion = Asc(Mid(v, 22, 1)) - 64
        ParseSerial27 = 0
    End Function

    ''' <summary>
    ''' Writes the Insertion letter followed by UNQ_ID padded to UNQ_DIG characters, so the output
    ''' has UNQ_DIG + 6 characters with a two-letter MAC. ErrCode is -1 for a width outside 1 to 30
    ''' and -2 for an ID longer than the width, and in both cases the result is empty.
    ''' </summary>
    Public Function EncodeFixedWidthSerial(ByVal PRD_ID As String, ByVal MAC As String, ByVal Check As Double, ByVal Insertion As Short, ByVal HID_Key As String, ByVal UNQ_ID As String, ByVal UNQ_DIG As Integer, ByRef ErrCode As Integer) As String
        '英文大写+数字+30位（1-30位）
        Dim v As String
        Dim bf As Boolean

        If UNQ_DIG < 1 Or UNQ_DIG > 30 Then
            ErrCode = -1  'unknow col.wid.
            EncodeFixedWidthSerial = ""
            Exit Function
        End If

        If Len(UNQ_ID) > UNQ_DIG Then
            ErrCode = -2  'too long
            EncodeFixedWidthSerial = ""
            Exit Function
        End If

        ErrCode = 0

        v = ""
        v = v & Chr(Insertion + 64)

        ' Pads on the right, unlike the 20-character layouts: "XYZ" with UNQ_DIG 5 becomes
        ' "XYZAA", and ParseVariableSerial returns it padded.
        v = v & UNQ_ID.PadRight(UNQ_DIG, "A"c)

        bf = True
        Call CheckCodeChecksum(True, v)
        bf = True
        v = ScrambleCode(bf, PRD_ID, MAC, v, Check)

        v = SubstituteAlphabet(True, v, HID_Key)

        EncodeFixedWidthSerial = v
    End Function

    ''' <summary>
    ''' Reverses EncodeFixedWidthSerial for the same UNQ_DIG; the width is not stored in the code,
    ''' so the caller must supply it.
    ''' </summary>
    Public Function ParseVariableSerial(ByVal input As String, ByVal DRV_ID As String, ByRef Insertion As Short, ByRef UNQ_ID As String, ByVal UNQ_DIG As Integer, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+30位（UNQ_DIG: 1-30位）

        Dim v As String
        Dim bf As Boolean
        v = Replace(input, "-", "")
        If Len(v) <> UNQ_DIG + 6 Then
            ParseVariableSerial = -1
            Exit Function
        End If

        v = SubstituteAlphabet(False, v, HID_Key)
        If IsUpperLetterCode(v) = False Then
            ParseVariableSerial = -2
            Exit Function
        End If

        ' The width range is checked only after the length and letter checks, so a bad UNQ_DIG
        ' with mismatched input returns -1 or -2 rather than -4.
        If UNQ_DIG < 1 Or UNQ_DIG > 30 Then
            ParseVariableSerial = -4  'unknow col.wid.
            Exit Function
        End If

        bf = False
        v = ScrambleCode(bf, DRV_ID, "", v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParseVariableSerial = -3
            Exit Function
        End If

        v = Left(v, Len(v) - 3)

        Insertion = Asc(Mid(v, 1, 1)) - 64

        UNQ_ID = Mid(v, 2, UNQ_DIG)

        ParseVariableSerial = 0
    End Function

    ''' <summary>
    ''' Layout is "A", exactly UNQ_DIG characters of UNQ_ID and the Insertion letter, giving UNQ_DIG
    ''' + 7 characters with a two-letter MAC; ErrCode -2 means the ID length differs from UNQ_DIG.
    ''' </summary>
    Public Function EncodeVariableWidthSerial(ByVal PRD_ID As String, ByVal MAC As String, ByVal Insertion As Short, ByVal UNQ_ID As String, ByVal UNQ_DIG As Integer, ByVal Check As Double, ByVal HID_Key As String, ByRef ErrCode As Integer) As String
        '英文大写+数字+30位 (1-30)
        Dim v As String
        Dim bf As Boolean

        v = ""

        If UNQ_DIG < 1 Or UNQ_DIG > 30 Then
            ErrCode = -1  'unknow col.wid.
            EncodeVariableWidthSerial = ""
            Exit Function
        End If

        If Len(UNQ_ID) <> UNQ_DIG Then
            ErrCode = -2
            EncodeVariableWidthSerial = ""
            Exit Function
        End If

        ErrCode = 0

        v = v & "A"
        v = v & UNQ_ID.PadRight(UNQ_DIG, "A"c)
        v = v & Chr(Insertion + 64)

        bf = True
        Call CheckCodeChecksum(True, v)
        bf = True
        ' Appends "A" to PRD_ID as EncodePrefixedSerial does; ParsePrefixedVariableSerial appends
        ' it to its MAC argument.
        v = ScrambleCode(bf, PRD_ID & "A", MAC, v, Check)

        v = SubstituteAlphabet(True, v, HID_Key)

        EncodeVariableWidthSerial = v

    End Function

    ''' <summary>
    ''' Reverses EncodeVariableWidthSerial and returns -5 rather than -4 for a bad width. With
    ''' UNQ_DIG 8, a 15-character input loses 2 prefix and 3 checksum characters, leaving the ID at
    ''' 2-9 and Insertion at 10, which is 2 + UNQ_DIG.
    ''' </summary>
    Public Function ParsePrefixedVariableSerial(ByVal input As String, ByVal MAC As String, ByRef Insertion As Short, ByRef UNQ_ID As String, ByVal UNQ_DIG As Integer, ByVal Check As Double, ByVal HID_Key As String) As Short
        '英文大写+数字+30位
        Dim v As String
        Dim bf As Boolean

        v = Replace(input, "-", "")
        If Len(v) <> 7 + UNQ_DIG Then
            ParsePrefixedVariableSerial = -1
            Exit Function
        End If

        v = SubstituteAlphabet(False, v, HID_Key)
        If IsUpperLetterCode(v) = False Then
            ParsePrefixedVariableSerial = -2
            Exit Function
        End If

        If UNQ_DIG < 1 Or UNQ_DIG > 30 Then
            ParsePrefixedVariableSerial = -5  'unknow col.wid.
            Exit Function
        End If

        bf = False
        v = ScrambleCode(bf, MAC & "A", Left(v, 2), v, Check)

        bf = False
        If CheckCodeChecksum(bf, v) = False Then
            ParsePrefixedVariableSerial = -3
            Exit Function
        End If

        v = Left(v, Len(v) - 3)

        UNQ_ID = Mid(v, 2, UNQ_DIG)

        Insertion = Asc(Mid(v, 2 + UNQ_DIG, 1)) - 64

        ParsePrefixedVariableSerial = 0

    End Function

    ''' <summary>
    ''' Draws from Rnd, not RandomSeed: the last two digits of Str(Rnd()) divided by 4 and truncated
    ''' give 0 to 24, and 0 is redrawn, so only "A" to "X" appear. Digits "75", for example, give
    ''' 18, which is "R".
    ''' </summary>
    Public Function RandomLetterPair() As String
        Dim i, temp_int As Integer
        Dim v As String
        v = ""
        For i = 1 To 2
            Do While True
                temp_int = Int(Val(Right(Trim(Str(Rnd())), 2)) / 4)
                If temp_int >= 1 And temp_int <= 26 Then
                    Exit Do
                End If
            Loop
            v = v & Chr(64 + Int(temp_int))
        Next i
        RandomLetterPair = v
    End Function

    ''' <summary>
    ''' Sets the seed to (seed * 214013 + 2531011) modulo 16777216, computed in Double from the
    ''' fractional part of a division, and returns its last two decimal digits, 0 to 99. From seed 0
    ''' the new seed is 2531011 and the result is 11.
    ''' </summary>
    Public Function NextRandomValue() As Integer
        Dim temp, relt_ft As Double
        Dim prime As Double = &H1000000
        temp = RandomSeed * 214013 + 2531011
        temp = temp / prime
        relt_ft = (temp - Int(temp)) * prime

        ' Str of a whole number has no decimal point, so Replace leaves it unchanged and the new
        ' seed is the reduced value.
        RandomSeed = Val(Replace(Str(relt_ft), ".", ""))

        If InStr(1, Str(relt_ft), "E") <> 0 Then
            MsgBox("Random sequence Error (1)", MsgBoxStyle.Critical, MessageTitle)
        End If
        NextRandomValue = Val(Right(Trim(Str(relt_ft)), 2))

    End Function

    ''' <summary>
    ''' Shifts each letter value (A = 1 to Z = 26) forward when IsRestore is True and back when
    ''' False. The shift is the sum of NextRandomValue, prd_code's character at that position and
    ''' the key character at that position. Both directions draw the same stream, because the seed
    ''' depends only on the two-letter prefix and prd_code.
    ''' </summary>
    Public Function ScrambleCode(ByRef IsRestore As Boolean, ByVal prd_code As String, ByVal REG_NBR As String, ByVal input_regclgs As String, Optional ByRef Check As Double = 0) As String
        Dim i, iregclg As Integer
        Dim regclgc, OutRegClg As String
        Dim intabc() As Integer

        OutRegClg = ""
        iregclg = GetProductCode(prd_code)

        ' With Check zero a fixed 24-character string is used; any other Check seeds
        ' GenerateRandomKey, so encoder and parser must pass the same Check.
        If Check = 0 Then
            regclgc = "123456789012345678901234"
        Else
            ' GenerateRandomKey overwrites RandomSeed, so it has to run before the seed below is
            ' set; swapping the two would change the stream drawn in the loops.
            regclgc = GenerateRandomKey(Check)
        End If

        ' When decoding, the first two characters are the prefix added by the encoding call, and
        ' they are split off before the letters are converted.
        If IsRestore = False Then
            REG_NBR = Left(input_regclgs, 2)
            input_regclgs = Mid(input_regclgs, 3)
        End If

        ' Seed example: prefix "AB" with product code 197 gives 65 * 255 + 66 + 197 = 16838.
        RandomSeed = Val(CStr(Asc(Mid(REG_NBR, 1, 1)) * 255)) + Asc(Mid(REG_NBR, 2, 1)) + iregclg

        Call ToLetterValues(input_regclgs, intabc)

        If IsRestore = True Then

            For i = 1 To UBound(intabc)

                ' Every added term is non-negative, so only reduction from above is needed: a sum
                ' of 5 + 135 = 140 drops by 26 five times to 10.
                intabc(i) = intabc(i) + NextRandomValue() + CharCodeAt(prd_code, i) + CharCodeAt(regclgc, i)
                Do While (intabc(i) > 26)
                    intabc(i) = intabc(i) - 26
                Loop
            Next i
        Else

            For i = 1 To UBound(intabc)
                ' Subtracts the same terms in the same order and adds 26 until positive: 10 - 135
                ' = -125 returns to 5.
                intabc(i) = intabc(i) - NextRandomValue() - CharCodeAt(prd_code, i) - CharCodeAt(regclgc, i)
                Do While (intabc(i) <= 0)
                    intabc(i) = intabc(i) + 26
                Loop
            Next i
        End If

        Call FromLetterValues(OutRegClg, intabc)

        ' Only the encoding direction puts the prefix back in front, which is why each parser's
        ' unscrambled string is two characters shorter than its input.
        If IsRestore = True Then
            ScrambleCode = REG_NBR & OutRegClg
        Else
            ScrambleCode = OutRegClg
        End If

    End Function

    ''' <summary>
    ''' Inverse of ToLetterValues: element 0 is skipped and value n becomes the character with code
    ''' n + 64.
    ''' </summary>
    Public Sub FromLetterValues(ByRef strinstr As String, ByRef inta() As Integer)
        Dim i As Integer
        strinstr = ""
        For i = 1 To UBound(inta)
            strinstr = strinstr & Chr(inta(i) + 64)
        Next i
    End Sub

    ''' <summary>
    ''' Fills a 1-based array and leaves element 0 at zero, so ScrambleCode's loops from 1 to UBound
    ''' cover each character once; "A" becomes 1 and "Z" becomes 26.
    ''' </summary>
    Public Sub ToLetterValues(ByRef strinstr As String, ByRef inta() As Integer)
        Dim i As Integer
        ReDim inta(Len(strinstr))

        For i = 1 To Len(strinstr)
            inta(i) = Asc(Mid(strinstr, i, 1)) - 64
        Next i
    End Sub

    ''' <summary>
    ''' Sums (character code - 64) times position, so "AB" gives 1 * 1 + 2 * 2 = 5. In True mode it
    ''' sums the whole string and appends NumToAbc(sum, 3), and the return value stays False. In
    ''' False mode it sums all but the last three characters and compares the total with AbcToNum of
    ''' those three.
    ''' </summary>
    Public Function CheckCodeChecksum(ByRef sdcr_extr As Boolean, ByRef inputstr As String) As Boolean
        Dim i As Integer
        Dim value As Double

        value = 0

        If sdcr_extr = False Then
            ' A string of three or fewer characters has nothing before its checksum and fails.
            If Len(inputstr) <= 3 Then
                CheckCodeChecksum = False
                Exit Function
            End If
        End If

        For i = 1 To Len(inputstr) - IIf(sdcr_extr = True, 0, 3)
            value = value + (Asc(Mid(inputstr, i, 1)) - 64) * i
        Next i
        If sdcr_extr = True Then
            inputstr = inputstr & RCK02Net.Main.NumToAbc(CDec(value), 3)
        Else
            If value = RCK02Net.Main.AbcToNum(Right(inputstr, 3)) Then
                CheckCodeChecksum = True
            Else
                CheckCodeChecksum = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Accepts only "A" to "Z" and "-"; an empty string passes.
    ''' </summary>
    Public Function IsUpperLetterCode(ByRef instr As String) As Boolean
        Dim i As Int16
        Dim l As Int16
        l = Len(instr)
        For i = 1 To l
            If Mid(instr, i, 1) = "-" Then
            ElseIf Asc(Mid(instr, i, 1)) >= 65 And Asc(Mid(instr, i, 1)) <= 90 Then
            Else
                IsUpperLetterCode = False
                Exit Function
            End If
        Next

        IsUpperLetterCode = True
    End Function

    ''' <summary>
    ''' Produces 24 characters from "1"-"9", "0" and "A"-"F". Each draw is reduced by 16 until it is
    ''' at most 16, and a 0 is dropped. A character is kept only if it differs from the last one and
    ''' occurs at most twice so far, so none appears more than three times.
    ''' </summary>
    Public Function GenerateRandomKey(Optional ByRef Check As Double = 0) As String
        Dim rg_return, rg_1_c As String
        Dim rg_1 As Integer
        If Check = 0 Then
            ' With Check zero the seed comes from the date and timer, so the result cannot be
            ' repeated; ScrambleCode never takes this branch, since it uses the fixed string for
            ' zero.
            RandomSeed = Year(Today) * 365 + Month(Today) * 30 + Day(Today) * 24 * 60 * 60 + Timer * 100
        Else
            RandomSeed = Check
        End If

        rg_return = ""

        Do While (Len(rg_return) < 24)
            rg_1 = NextRandomValue()
            Do While (rg_1 > 16)
                rg_1 = rg_1 - 16
            Loop

            If (rg_1 >= 1 And rg_1 <= 16) Then

                If rg_1 >= 1 And rg_1 <= 9 Then
                    rg_1_c = Trim(Str(rg_1))
                ElseIf rg_1 = 10 Then
                    rg_1_c = "0"
                Else
                    ' Draws 11 to 16 map to "A" to "F": 65 + 13 - 11 gives "C".
                    rg_1_c = Chr(65 + rg_1 - 11)
                End If

                If Right(rg_return, 1) <> rg_1_c And CountOccurrences(rg_return, rg_1_c) <= 2 Then
                    rg_return = rg_return & rg_1_c
                End If
            End If
        Loop

        GenerateRandomKey = rg_return
    End Function

    ''' <summary>
    ''' Counts every position where OBJ starts, overlaps included, so "AAA" holds "AA" twice; with
    ''' no match the default 0 is returned.
    ''' </summary>
    Public Function CountOccurrences(ByVal SRT As String, ByVal OBJ As String) As Short
        Dim i, count As Int16

        count = Len(OBJ)
        For i = 1 To Len(SRT)
            If Mid(SRT, i, count) = OBJ Then CountOccurrences = CountOccurrences + 1
        Next i
    End Function

    ''' <summary>
    ''' Returns the code of the character at position, wrapping past the end, so position 8 of a
    ''' six-character text reads character 2; a text of five or fewer characters always gives 0.
    ''' </summary>
    Private Function CharCodeAt(ByVal text As String, ByVal position As Integer) As Integer
        Dim pos As Integer = position
        CharCodeAt = 0
        If Len(text) > 5 Then
            Do While Len(text) < pos
                pos = pos - Len(text)
            Loop
            CharCodeAt = Asc(Mid(text, pos, 1))
        End If
    End Function

    ''' <summary>
    ''' Position-weighted sum of character codes: "AB" gives 65 * 1 + 66 * 2 = 197, and an empty
    ''' string gives 0.
    ''' </summary>
    Public Function GetProductCode(ByVal prd_id As String) As Integer
        Dim i As Int16
        GetProductCode = 0
        For i = 1 To Len(prd_id)
            GetProductCode = GetProductCode + Asc(Mid(prd_id, i, 1)) * i
        Next i
    End Function

    ''' <summary>
    ''' Gives two fixed letters per prd_id by seeding from GetProductCode and keeping draws reduced
    ''' into 1 to 26. For "A", seed 65 becomes 16441856, whose last digits 56 reduce to 4, so the
    ''' first letter is "D".
    ''' </summary>
    Public Function GenerateTwoLetterCode(ByVal prd_id As String) As String
        RandomSeed = GetProductCode(prd_id)
        Dim msstring As String
        msstring = ""
        Dim temp_2 As Integer
        Do While (Len(msstring) <> 2)
            temp_2 = NextRandomValue()
            Do While (temp_2 > 26)
                temp_2 = temp_2 - 26
            Loop
            If temp_2 >= 1 And temp_2 <= 26 Then
                msstring = msstring & Chr(temp_2 + 64)
            End If
        Loop
        GenerateTwoLetterCode = msstring

    End Function

    ''' <summary>
    ''' Returns 0 for a non-empty key of distinct characters from "A"-"Z" and "0"-"9". It returns -1
    ''' at the first other character, -2 when a character repeats later ("ABA" gives -2), and -3 for
    ''' an empty key; length is not checked here.
    ''' </summary>
    Public Function ValidateKeyText(ByVal keyText As String) As Short
        Dim i As Int16
        ValidateKeyText = 0
        For i = 1 To Len(keyText)
            If Not ((Asc(Mid(keyText, i, 1)) >= 65 And Asc(Mid(keyText, i, 1)) <= 90) Or (Asc(Mid(keyText, i, 1)) >= 48 And Asc(Mid(keyText, i, 1)) <= 57)) Then
                ValidateKeyText = -1
                Exit For
            ElseIf InStr(1, Mid(keyText, i + 1), Mid(keyText, i, 1)) > 0 Then
                ValidateKeyText = -2
                Exit For
            End If
        Next i
        If keyText = "" Then ValidateKeyText = -3
    End Function

    ''' <summary>
    ''' With All_letters True, letter n of "A" to "Z" becomes character n of local_extr; with False,
    ''' a character found in local_extr becomes the letter at its position. Other characters pass
    ''' through unchanged, and a repeated key character maps back to its first position only.
    ''' </summary>
    Public Function SubstituteAlphabet(ByVal All_letters As Boolean, ByRef input As String, ByRef local_extr As String) As String
        Dim i, i_inres As Int16
        Dim u, trainf As String
        u = ""
        For i = 65 To 90
            u = u & Chr(i)
        Next i

        trainf = ""

        If All_letters = True Then
            For i = 1 To Len(input)
                i_inres = InStr(1, u, Mid(input, i, 1))
                If i_inres > 0 Then
                    trainf = trainf & Mid(local_extr, i_inres, 1)
                Else
                    trainf = trainf & Mid(input, i, 1)
                End If
            Next i
        Else
            For i = 1 To Len(input)
                i_inres = InStr(1, local_extr, Mid(input, i, 1))
                If i_inres > 0 Then
                    trainf = trainf & Mid(u, i_inres, 1)
                Else
                    trainf = trainf & Mid(input, i, 1)
                End If
            Next i
        End If

        SubstituteAlphabet = trainf
    End Function

    ''' <summary>
    ''' Permutes s1 with 50 swaps whose positions come from NextRandomValue, seeded by a
    ''' two-character prefix. With CS True the prefix is s2 or a new RandomLetterPair and is put in
    ''' front; with CS False it is read from the start and removed. Decoding repeats the swaps in
    ''' reverse order, and each swap is its own inverse.
    ''' </summary>
    Public Function ShuffleKeyString(ByVal CS As Boolean, ByVal s1 As String, Optional ByRef s2 As String = "") As String
        Dim i As Int16
        Dim reltS, ChrStr As String
        Dim strCol1 As New Collection

        reltS = s1
        If reltS = "" Then
            ShuffleKeyString = ""
            Exit Function
        End If

        If CS = True Then
            If s2 = "" Then
                ChrStr = RandomLetterPair()
            Else
                ChrStr = s2
            End If
        Else
            ChrStr = Left(reltS, 2)
            reltS = Mid(reltS, 3)
        End If

        Dim l As Int16
        l = Len(reltS)
        ' Seed example: prefix "AB" gives 65 * 255 + 66 = 16641; unlike ScrambleCode, no product
        ' code is added.
        RandomSeed = Val(CStr(Asc(Mid(ChrStr, 1, 1)) * 255)) + Asc(Mid(ChrStr, 2, 1))

        Dim temp_in As Int16

        ' Draws 101 values into a 1-based Collection, each reduced by the body length until it
        ' fits, with 0 turned into 1, so every position lies in 1 to l.
        For i = 0 To 100
            temp_in = Int(NextRandomValue())
            Do While temp_in > l
                temp_in = temp_in - l
            Loop
            If temp_in = 0 Then temp_in = 1

            strCol1.Add(temp_in)
        Next i
        Dim tempa, tempb As Int16
        If CS = True Then
            ' Swap i pairs item i with item i + 50.
            For i = 1 To 50
                tempa = strCol1.Item(i)
                tempb = strCol1.Item(i + 50)
                reltS = SwapCharacters(reltS, tempa, tempb)
            Next i
            reltS = ChrStr & reltS
        Else
            For i = 50 To 1 Step -1
                tempa = strCol1.Item(i)
                tempb = strCol1.Item(i + 50)
                reltS = SwapCharacters(reltS, tempa, tempb)
            Next i
        End If
        ShuffleKeyString = reltS
    End Function

    ''' <summary>
    ''' Exchanges the characters at 1-based positions m and n by rebuilding the string twice; the
    ''' first rebuild keeps the length, so position n is still correct.
    ''' </summary>
    Public Function SwapCharacters(ByRef instr As String, ByRef m As Int16, ByRef n As Int16) As String
        Dim tempc, tempd As String
        Dim reltS As String
        If m = n Then
            reltS = instr
        Else
            tempc = Mid(instr, m, 1)
            tempd = Mid(instr, n, 1)

            reltS = Left(instr, m - 1) & tempd & Mid(instr, m + 1)
            reltS = Left(reltS, n - 1) & tempc & Mid(reltS, n + 1)
        End If
        SwapCharacters = reltS
    End Function

    ''' <summary>
    ''' Reads the "MIDSD" value through GetOrSaveSetting mode "G", draws a new letter pair up to
    ''' three times while it equals the old one, and passes the result back with mode "S"; three
    ''' equal draws write the old value again.
    ''' </summary>
    Public Sub RefreshStoredRandomKeys()
        Dim n1, n2 As String
        n1 = GetOrSaveSetting("G", "MIDSD", "")
        n2 = RandomLetterPair()
        If n1 = n2 Then
            n2 = RandomLetterPair()
            If n1 = n2 Then
                n2 = RandomLetterPair()
            End If
        End If
        GetOrSaveSetting("S", "MIDSD", n2)
    End Sub

    ''' <summary>
    ''' With CS True, reads RCKLIC1.DLL from CDDIR, decodes it with EncodeLicenseKey1 and deletes
    ''' the file if the result is not 19 characters; with CS False, encodes ChrKey and writes it
    ''' there. Any runtime error jumps to the end and returns ChrKey as it stands then.
    ''' </summary>
    Public Function AccessLicenseFile1(ByVal CS As Boolean, ByVal ChrKey As String, ByVal CDDIR As String) As String
        On Error GoTo SCGetdashdashKeyFromHDD_Exit
        Dim OutDir As String
        ' A trailing backslash is removed so the file path never has a doubled separator.
        If Right(CDDIR, 1) = "\" Then
            OutDir = Left(CDDIR, Len(CDDIR) - 1)
        Else
            OutDir = CDDIR
        End If
        Dim TempInt As Short, TempStr As String
        TempInt = FreeFile()
        If CS = True Then
            ' Check File Length
            If Len(Dir(OutDir & "\RCKLIC1.DLL")) Then
                FileOpen(TempInt, OutDir & "\RCKLIC1.DLL", OpenMode.Input)
                Input(TempInt, ChrKey)
                FileClose(TempInt)
                ChrKey = EncodeLicenseKey1(ChrKey, False)
                If Len(ChrKey) <> 19 Then
                    ' Attributes are reset to normal before Kill removes the file.
                    SetAttr(OutDir & "\RCKLIC1.DLL", vbNormal)
                    Kill(OutDir & "\RCKLIC1.DLL")
                    ChrKey = ""
                End If
            End If
        Else
            TempStr = EncodeLicenseKey1(ChrKey, True)
            FileOpen(TempInt, OutDir & "\RCKLIC1.DLL", OpenMode.Output)
            WriteLine(TempInt, TempStr)
            FileClose(TempInt)
        End If
SCGetdashdashKeyFromHDD_Exit:
        AccessLicenseFile1 = ChrKey    'return key
    End Function

    ''' <summary>
    ''' With CS True, removes dashes, appends 24 GenerateRandomKey characters and shuffles behind a
    ''' random prefix, so a 16-character key becomes 2 + 16 + 24 = 42 characters. With CS False, a
    ''' 42-character input is unshuffled, its first 16 characters are kept and PastDasIntoString
    ''' groups them by "4444"; errors and other lengths give "".
    ''' </summary>
    Public Function EncodeLicenseKey1(ByVal InChkStr As String, ByVal CS As Boolean) As String
        On Error GoTo CommonSCDise_Err
        Dim tstr, rstr As String
        If CS = True Then
            Dim PrefixStr As String
            PrefixStr = RandomLetterPair()
            tstr = Replace(InChkStr, "-", "")
            ' At second 0, GenerateRandomKey seeds from the date and timer instead of the second.
            tstr = tstr & GenerateRandomKey(Second(TimeOfDay))
            rstr = ShuffleKeyString(True, tstr, PrefixStr)

        Else
            If Len(InChkStr) = 42 Then

                tstr = ShuffleKeyString(False, InChkStr, "")
                tstr = Left(tstr, 16)
                rstr = RCK02Net.Main.PastDasIntoString(tstr, "4444", "-") 'Add ----
            Else
                EncodeLicenseKey1 = ""
                Exit Function
            End If
        End If
        EncodeLicenseKey1 = rstr
        Exit Function
CommonSCDise_Err:
        EncodeLicenseKey1 = ""
    End Function

    ''' <summary>
    ''' Same as AccessLicenseFile1, but for RCKLIC2.DLL with EncodeLicenseKey2, expecting 22
    ''' characters after decoding.
    ''' </summary>
    Public Function AccessLicenseFile2(ByVal CS As Boolean, ByVal ChrKey As String, ByVal CDDIR As String) As String
        On Error GoTo SCGetdashdashKeyFromHDD_Exit
        Dim OutDir As String
        If Right(CDDIR, 1) = "\" Then
            OutDir = Left(CDDIR, Len(CDDIR) - 1)
        Else
            OutDir = CDDIR
        End If
        Dim TempInt As Short, TempStr As String
        TempInt = FreeFile()
        If CS = True Then
            ' Check File Length
            If Len(Dir(OutDir & "\RCKLIC2.DLL")) Then
                FileOpen(TempInt, OutDir & "\RCKLIC2.DLL", OpenMode.Input)
                Input(TempInt, ChrKey)
                FileClose(TempInt)
                ChrKey = EncodeLicenseKey2(ChrKey, False)
                If Len(ChrKey) <> 22 Then
                    SetAttr(OutDir & "\RCKLIC2.DLL", vbNormal)
                    Kill(OutDir & "\RCKLIC2.DLL")
                    ChrKey = ""
                End If
            End If
        Else
            TempStr = EncodeLicenseKey2(ChrKey, True)
            FileOpen(TempInt, OutDir & "\RCKLIC2.DLL", OpenMode.Output)
            WriteLine(TempInt, TempStr)
            FileClose(TempInt)
        End If
SCGetdashdashKeyFromHDD_Exit:
        AccessLicenseFile2 = ChrKey    'return key
    End Function

    ''' <summary>
    ''' Same scheme as EncodeLicenseKey1 for a 19-character key: 2 + 19 + 24 = 45 characters are
    ''' stored, and the first 19 are kept on decoding and grouped by "4555".
    ''' </summary>
    Public Function EncodeLicenseKey2(ByVal InChkStr As String, ByVal CS As Boolean) As String
        On Error GoTo CommonSCDise_Err
        Dim tstr, rstr As String
        If CS = True Then
            Dim PrefixStr As String
            PrefixStr = RandomLetterPair()
            tstr = Replace(InChkStr, "-", "")
            tstr = tstr & GenerateRandomKey(Second(TimeOfDay))
            rstr = ShuffleKeyString(True, tstr, PrefixStr)

        Else
            If Len(InChkStr) = 45 Then

                tstr = ShuffleKeyString(False, InChkStr, "")
                tstr = Left(tstr, 19)
                rstr = RCK02Net.Main.PastDasIntoString(tstr, "4555", "-") 'Add ----
            Else
                EncodeLicenseKey2 = ""
                Exit Function
            End If
        End If
        EncodeLicenseKey2 = rstr
        Exit Function
CommonSCDise_Err:
        EncodeLicenseKey2 = ""
    End Function

    ''' <summary>
    ''' Same read and write pattern on "RCKLIC" &amp; Idx &amp; ".DLL", so Idx 3 names RCKLIC3.DLL;
    ''' LicLen is the key length including dashes, and a decoded key of any other length deletes the
    ''' file.
    ''' </summary>
    Public Function AccessLicenseFileByIndex(ByVal CS As Boolean, ByVal ChrKey As String, ByVal CDDIR As String, ByRef Idx As Short, ByRef LicLen As Short) As String
        ' Trim removes the leading space that Str puts before a positive number.
        Dim RClName As String = "RCKLIC" & Trim(Str(Idx)) & ".DLL"
        On Error GoTo SCGetdashdashKeyFromHDD_Exit
        Dim OutDir As String
        If Right(CDDIR, 1) = "\" Then
            OutDir = Left(CDDIR, Len(CDDIR) - 1)
        Else
            OutDir = CDDIR
        End If
        Dim TempInt As Short, TempStr As String
        TempInt = FreeFile()
        If CS = True Then
            ' Check File Length
            If Len(Dir(OutDir & "\" & RClName)) Then
                FileOpen(TempInt, OutDir & "\" & RClName, OpenMode.Input)
                Input(TempInt, ChrKey)
                FileClose(TempInt)
                ChrKey = EncodeIndexedLicenseKey(ChrKey, LicLen, False)
                If Len(ChrKey) <> LicLen Then
                    SetAttr(OutDir & "\" & RClName, vbNormal)
                    Kill(OutDir & "\" & RClName)
                    ChrKey = ""
                End If
            End If
        Else
            TempStr = EncodeIndexedLicenseKey(ChrKey, LicLen, True)
            FileOpen(TempInt, OutDir & "\" & RClName, OpenMode.Output)
            WriteLine(TempInt, TempStr)
            FileClose(TempInt)
        End If
SCGetdashdashKeyFromHDD_Exit:
        AccessLicenseFileByIndex = ChrKey    'return key
    End Function

    ''' <summary>
    ''' Replaces dashes with "*" instead of dropping them, so dashes count toward Offset. Decoding
    ''' requires exactly 2 + Offset + 24 characters, keeps the first Offset and turns "*" back into
    ''' "-"; Offset 19 means 45 stored characters.
    ''' </summary>
    Private Function EncodeIndexedLicenseKey(ByVal InChkStr As String, ByRef Offset As Short, ByVal CS As Boolean) As String
        On Error GoTo CommonSCDise_Err
        Dim tstr, rstr As String
        If CS = True Then
            Dim PrefixStr As String
            PrefixStr = RandomLetterPair()
            tstr = Replace(InChkStr, "-", "*")
            tstr = tstr & GenerateRandomKey(Second(TimeOfDay))
            rstr = ShuffleKeyString(True, tstr, PrefixStr)
        Else
            If Len(InChkStr) <> 2 + Offset + 24 Then
                EncodeIndexedLicenseKey = ""
                Exit Function
            End If
            tstr = ShuffleKeyString(False, InChkStr, "")
            tstr = Left(tstr, Offset)
            rstr = Replace(tstr, "*", "-")
        End If
        EncodeIndexedLicenseKey = rstr
        Exit Function
CommonSCDise_Err:
        EncodeIndexedLicenseKey = ""
    End Function

End Module
End Namespace
