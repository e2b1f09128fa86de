' Provides drive and identifier enums plus standalone conversions between numbers and formatted
' strings. PastDasIntoString cuts a string into groups whose widths are given by a digit pattern.
' The other functions come in inverse pairs: base-26 letter strings (NumToAbc/AbcToNum), base-256
' character strings (NumToA256/A256ToNum) and 20-digit binary strings (DecToBin/BinToDec). No
' state is shared, so the functions can be called in any order.
Namespace RCK02Net
Public Module Main
    Public Enum BASEBORD_HDD_PROC_MAC_LABEL
        E_NONE
        E_BASEBORDNO
        E_HDDSR
        E_PROCESSORID
        E_MACADDRESS
        E_HDDLABEL
    End Enum


    Public Enum AUTO_MANUAL
        E_AUTO_SEEK
        E_MANUAL_AUTO_SEEK
    End Enum
    Public Enum AUTO_BASEBORD_HDD_PROC_MAC
        E_AUTOSEEK
        E_BASEBORDSR
        E_HDDSRNO
        E_PROCESSORSRNO
        E_MACADDRES
    End Enum
    Public Enum HDD_Drive
        ''' <summary>
        ''' Each member's value is the character code of its letter, so C is 67 and Chr of a member
        ''' gives back the drive letter.
        ''' </summary>
        C = Asc("C")
        D = Asc("D")
        E = Asc("E")
        F = Asc("F")
        G = Asc("G")
        H = Asc("H")
        I = Asc("I")
        J = Asc("J")
        K = Asc("K")
        L = Asc("L")
        M = Asc("M")
        n = Asc("N")
        O = Asc("O")
        P = Asc("P")
        Q = Asc("Q")
        R = Asc("R")
        s = Asc("S")
        T = Asc("T")
        U = Asc("U")
        V = Asc("V")
        W = Asc("W")
        x = Asc("X")
        Y = Asc("Y")
        Z = Asc("Z")
    End Enum

    Public Enum IDE_DRIVE_NUMBER
        PRIMARY_MASTER
        PRIMARY_SLAVE
        SECONDARY_MASTER
        SECONDARY_SLAVE
        TERTIARY_MASTER
        TERTIARY_SLAVE
        QUARTIARY_MASTER
        QUARTIARY_SLAVE
    End Enum

    ''' <summary>
    ''' An empty pad character falls back to "-".
    ''' </summary>
    Public Function PastDasIntoString(ByVal ParaString1 As String, ByVal ParaPastFormat As String, Optional ByVal ParaPadChar As String = "") As String
        Dim WrkCountr As Int16
        Dim WrkFormatedMTN As String
        Dim WrkWhatLeft As String
        Dim MaxFormatDigit As Int16
        If ParaPadChar = "" Then
            ParaPadChar = "-"
        End If
        WrkFormatedMTN = ""
        WrkWhatLeft = ParaString1
        ' Each pattern character is read with Val as a group width, so "332" on "ABCDEFGH" builds
        ' "ABC-DEF-GH-". A non-digit gives width 0, which adds a bare separator and consumes
        ' nothing.
        For WrkCountr = 1 To Len(ParaPastFormat)
            WrkFormatedMTN = WrkFormatedMTN & Mid$(WrkWhatLeft, 1, Val(Mid$(ParaPastFormat, WrkCountr, 1))) & ParaPadChar
            WrkWhatLeft = Mid$(WrkWhatLeft, Val(Mid$(ParaPastFormat, WrkCountr, 1)) + 1)
        Next
        ' Text beyond the pattern is appended after the last separator, so "ABCDEFGHIJ" gives
        ' "ABC-DEF-GH-IJ". If nothing is left, the trailing separator is cut off instead.
        If WrkWhatLeft <> "" Then
            WrkFormatedMTN = WrkFormatedMTN & WrkWhatLeft
        Else
            WrkFormatedMTN = Left$(WrkFormatedMTN, Len(WrkFormatedMTN) - 1)
        End If
        PastDasIntoString = WrkFormatedMTN
    End Function

    Public Function NumToAbc(ByVal Value1 As Decimal, Optional ByVal PadWidth As Integer = 0) As String
        Dim divider As Decimal
        Dim WhatLeft As Decimal
        Dim save As Decimal
        Dim ConVRes1 As String = ""
        ' Digits are found greedily from 26^10 down to 26^0, and digit d is written as Chr(65+d).
        ' For example, 27 becomes "BB" (1×26 + 1), and 26 becomes "BA".
        For save = 11 To 1 Step -1
            divider = CType(26 ^ (save - 1), Decimal)
            If Value1 >= divider Then
                WhatLeft = Int(Value1 / divider)
                Value1 = Value1 - (divider * WhatLeft)
                ConVRes1 = ConVRes1 & Chr(CType(65 + WhatLeft, Integer))
            Else
                ' A zero digit becomes "A" only after the first nonzero digit, so there are no
                ' leading A's and a value of 0 returns "".
                If ConVRes1 <> "" Then
                    ConVRes1 = ConVRes1 & "A"
                End If
            End If
        Next save
        If PadWidth = 0 Then
            NumToAbc = ConVRes1
        Else
            ' Left padding with "A" (zero) keeps the value unchanged, but Right$ drops leading
            ' digits when the result is longer than PadWidth.
            NumToAbc = Right$(New String("A", CType(PadWidth, Integer)) & ConVRes1, CType(PadWidth, Integer))
        End If
        Return NumToAbc
    End Function

    Public Function AbcToNum(ByVal String1 As String) As Double
        Dim save As Integer
        Dim ConVRes1 As Decimal
        ' Reversing the string puts the least significant letter first, so position n has weight
        ' 26^(n-1). For example, "BB" gives 1 + 1×26 = 27.
        String1 = StrReverse(String1)
        For save = 1 To Len(String1)
            ConVRes1 = ConVRes1 + ((Asc(Mid(String1, save, 1)) - 65) * 26 ^ (save - 1))
        Next save
        AbcToNum = CType(ConVRes1, Double)
        Return AbcToNum
    End Function

    Public Function DecToBin(ByVal DecVal As Double, ByVal Width As String) As String
        Dim bit(20) As Double
        Dim save As Int16
        Dim DecValX As Double
        Dim Pwr2 As Double
        Dim BinVal As String
        DecValX = DecVal
        Pwr2 = 1
        BinVal = ""
        ' bit(1) to bit(20) hold 1 through 2^19. Element 0 is never used.
        For save = 1 To 20
            bit(save) = Pwr2
            Pwr2 = bit(save) * 2
        Next
        ' Subtracting greedily from 2^19 down always yields 20 characters, which is exact for
        ' whole values from 0 to 2^20-1. Any fractional part is dropped.
        For save = 20 To 1 Step -1
            If DecValX >= bit(save) Then
                DecValX = DecValX - bit(save)
                BinVal = BinVal & "1"
            Else
                BinVal = BinVal & "0"
            End If
        Next
        ' Width is converted from a string and keeps the rightmost digits. For example, 5 with "4"
        ' gives "0101".
        DecToBin = Right$(BinVal, CType(Width, Integer))
        Return DecToBin
    End Function

    Public Function BinToDec(ByVal BinVal As String) As Double
        Dim bit(20) As Double
        Dim save As Int16
        Dim BinVal1 As String
        Dim DecVal As Double
        Dim PowerCounter As Double
        DecVal = 0
        ' Zero-padding to 20 characters lines every input up with bit(20) at the first position.
        ' Inputs longer than 20 keep only their rightmost 20 characters.
        BinVal1 = Right$(New String("0", 20) & BinVal, 20)
        PowerCounter = 1
        For save = 1 To 20
            bit(save) = PowerCounter
            PowerCounter = bit(save) * 2
        Next
        PowerCounter = 1
        ' PowerCounter is reused as a left-to-right character index while save counts down, so the
        ' first character weighs 2^19. For example, "101" gives 4 + 1 = 5.
        For save = 20 To 1 Step -1
            If Mid$(BinVal1, CType(PowerCounter, Integer), 1) = "1" Then
                DecVal = DecVal + bit(save)
            End If
            PowerCounter = PowerCounter + 1
        Next
        BinToDec = DecVal
        Return BinToDec
    End Function

    Public Function NumToA256(ByVal Value1 As Decimal, Optional ByVal PadWidth As Integer = 0) As String
        Dim divider As Decimal
        Dim WhatLeft As Decimal
        Dim save As Decimal
        Dim ConVRes1 As String = ""
        For save = 11 To 1 Step -1
            divider = CType(256 ^ (save - 1), Decimal)
            If Value1 >= divider Then
                WhatLeft = Int(Value1 / divider)
                Value1 = Value1 - (divider * WhatLeft)
                ' This is the same scheme as NumToAbc but in base 256, with digit d written as
                ' Chr(d) and a zero digit written as vbNullChar.
                ConVRes1 = ConVRes1 & Chr(CType(WhatLeft, Integer))
            Else
                If ConVRes1 <> "" Then
                    ConVRes1 = ConVRes1 & vbNullChar
                End If
            End If
        Next save
        If PadWidth = 0 Then
            NumToA256 = ConVRes1
        Else
            NumToA256 = Right$(New String(vbNullChar, CType(PadWidth, Integer)) & ConVRes1, CType(PadWidth, Integer))
        End If
        Return NumToA256
    End Function

    Public Function A256ToNum(ByVal String1 As String) As Double
        Dim save As Integer
        Dim ConVRes1 As Decimal
        String1 = StrReverse(String1)
        For save = 1 To Len(String1)
            ' Each character's code is weighted by 256^(n-1) from the right, which reverses
            ' NumToA256.
            ConVRes1 = ConVRes1 + ((Asc(Mid(String1, save, 1))) * 256 ^ (save - 1))
        Next save
        A256ToNum = CType(ConVRes1, Double)
        Return A256ToNum
    End Function

End Module
End Namespace
