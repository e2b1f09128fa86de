Public Class ConversionTests
    <Fact>
    Public Sub PastDasIntoStringGroupsAndDropsTheTrailingPad()
        Assert.Equal("ABC-DEF-GH", Main.PastDasIntoString("ABCDEFGH", "33"))
        Assert.Equal("ABCD-EFGH", Main.PastDasIntoString("ABCDEFGH", "44"))
    End Sub

    <Fact>
    Public Sub LetterNumbersSkipOrPadLeadingZeros()
        Assert.Equal("BB", Main.NumToAbc(27))
        Assert.Equal("", Main.NumToAbc(0))
        Assert.Equal("AABB", Main.NumToAbc(27, 4))
        Assert.Equal("BB", Main.NumToAbc(703, 2))
        Assert.Equal(27, Main.AbcToNum("AABB"))
    End Sub

    <Fact>
    Public Sub BinaryKeepsTheLowBits()
        Assert.Equal("0101", Main.DecToBin(5, "4"))
        Assert.Equal(5, Main.BinToDec("101"))
        Assert.Equal(1, Main.BinToDec("1" & New String("0"c, 20) & "1"))
    End Sub

    <Fact>
    Public Sub Base256RoundTrips()
        Assert.Equal(Chr(1) & Chr(2), Main.NumToA256(258))
        Assert.Equal(vbNullChar & Chr(1) & Chr(2), Main.NumToA256(258, 3))
        Assert.Equal(258, Main.A256ToNum(vbNullChar & Chr(1) & Chr(2)))
    End Sub
End Class

Public Class OwnLicenceCodeTests
    ' A program ID of the tests' own: the control's own ID is never given to GenActMy1.
    Private Const TestProgramID As String = "00112233445566778899AABB"

    <Fact>
    Public Sub GenMidCKCarriesThisMachinesId()
        Dim control = LoadedControl()
        Dim mid = ModuleMyAct.GenMidCK()
        Assert.Matches("^[A-Z]{2}-[A-Z]{5}-[A-Z]{5}-[A-Z]{5}$", mid)
        Dim id As String = "", type As Main.BASEBORD_HDD_PROC_MAC_LABEL, software As Short
        Assert.Equal(0, ModuleMyAct.UnlockMidMy1(mid, "F1872A2A2C47458E547D46FA", id, type, software))
        Assert.Equal(control.P_UniqueID, id)
        Assert.Equal(1, software)
    End Sub

    <Fact>
    Public Sub ActivationCodeRoundTripsUnderATestProgramId()
        Dim act = ModuleMyAct.GenActMy1(TestProgramID, "KQ", 7, 3, "ABCDEFGHIJ")
        Dim licenceNo, software As Short, id As String = ""
        Assert.Equal(0, ModuleMyAct.UnlockACTMy1(act, TestProgramID, licenceNo, software, id))
        Assert.Equal(7, licenceNo)
        Assert.Equal(3, software)
        Assert.Equal("ABCDEFGHIJ", id)
        Assert.Equal(-1, ModuleMyAct.UnlockACTMy1(act.Substring(1), TestProgramID, licenceNo, software, id))
        Assert.Equal(-2, ModuleMyAct.UnlockACTMy1("1" & act.Substring(1), TestProgramID, licenceNo, software, id))
    End Sub
End Class
