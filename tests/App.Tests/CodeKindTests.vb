Public Class CodeKindTests
    Implements IDisposable

    ' The folder that each test's licence files go to.
    Private ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly control As RCK02 = LoadedControl()

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub Kind1MidAndActivationCodeRoundTrip()
        Dim mid = control.P_GetMID1
        Dim id As String = "", type As Main.BASEBORD_HDD_PROC_MAC_LABEL, software As Short
        Assert.Equal(0, control.M_UnProtectMID1(mid, id, type, software))
        Assert.Equal(control.P_UniqueID, id)
        Assert.Equal(control.P_UniqueID_Type, type)
        Assert.Equal(1, software)

        Dim act = control.M_GetAct1(mid)
        Assert.Equal(0, control.M_UnprotectAct1(act, id, software, folder))
        Assert.True(File.Exists(Path.Combine(folder, "RCKLIC1.DLL")))
        Assert.Equal(act, control.M_GetActCode1FromRCKLIC1_DLL(folder))
    End Sub

    <Fact>
    Public Sub Kind2CarriesTheExtraCharacters()
        Dim mid As String = Nothing
        Assert.Equal(0, control.P_GetMID2(mid, "ABC"))
        Dim id As String = "", type As Main.BASEBORD_HDD_PROC_MAC_LABEL, software As Short, extra As String = ""
        Assert.Equal(0, control.M_UnProtectMID2(mid, id, type, software, extra))
        Assert.Equal("ABC", extra)
        Assert.Equal(control.P_UniqueID, id)

        Dim act = control.M_GetAct2(mid, "XYZ")
        Assert.Equal(0, control.M_UnprotectAct2(act, id, software, extra, folder))
        Assert.Equal("XYZ", extra)
        Assert.Equal(act, control.M_GetActCode2FromRCKLIC2_DLL(folder))
    End Sub

    <Fact>
    Public Sub Kind3CarriesTwentyExtraCharacters()
        Dim mid As String = Nothing, software As Short, extra As String = ""
        Assert.Equal(0, control.P_GetMID3(mid, "ABCDEFGHIJKLMNOPQRST"))
        Assert.Equal(0, control.M_UnProtectMID3(mid, software, extra))
        Assert.Equal("ABCDEFGHIJKLMNOPQRST", extra)
        Assert.Equal(1, software)

        Dim act = control.M_GetAct3(mid, "TSRQPONMLKJIHGFEDCBA")
        Assert.Equal(0, control.M_UnprotectAct3(act, software, extra, folder))
        Assert.Equal("TSRQPONMLKJIHGFEDCBA", extra)
        Assert.Equal(act, control.M_GetActCode3FromRCKLIC3_DLL(folder))
    End Sub

    <Fact>
    Public Sub Kind4CarriesExtraCharactersOfTheCallersWidth()
        Dim mid As String = Nothing, software As Short, extra As String = "", width As Integer = 5
        Assert.Equal(0, control.P_GetMID4(mid, "ABCDE", "5"))
        Assert.Equal(0, control.M_UnProtectMID4(mid, software, extra, width))
        Assert.Equal("ABCDE", extra)

        Dim act = control.M_GetAct4(mid, 5, "XYZ", 3)
        Assert.Equal(0, control.M_UnprotectAct4(act, software, extra, 3, folder))
        Assert.Equal("XYZ", extra)
        Assert.Equal(act, control.M_GetActCode4FromRCKLIC4_DLL(folder, act.Length))
    End Sub

    <Fact>
    Public Sub ResetMIDCode4EmptiesTheKeyAndTheNextMidSavesANewOne()
        Dim mid As String = Nothing
        control.ResetMIDCode4()
        Assert.Equal("", modRCKLIC.GetOrSaveSetting("G", "MIDSD4"))
        control.P_GetMID4(mid, "A", "1")
        Dim key = modRCKLIC.GetOrSaveSetting("G", "MIDSD4")
        Assert.Matches("^[A-Z]{2}$", key)
        Assert.StartsWith(key, mid)
    End Sub

    <Fact>
    Public Sub BadInputsGiveTheirErrorCodes()
        Dim mid = control.P_GetMID1
        Assert.Equal("-1", control.M_GetAct1(mid.Substring(1)))
        Assert.Equal("-2", control.M_GetAct1("1" & mid.Substring(1)))
        Assert.Equal("-3", control.M_GetAct1(mid.Substring(0, 8) & If(mid(8) = "Z"c, "Y", "Z") & mid.Substring(9)))

        Assert.Equal(-1, control.P_GetMID2(mid, "AB"))
        Assert.Equal(-2, control.P_GetMID2(mid, "AB1"))
        Assert.Equal(0, control.P_GetMID2(mid, "ABC"))
        Assert.Equal("-4", control.M_GetAct2(mid, "XY"))
        Assert.Equal("-5", control.M_GetAct2(mid, "XY1"))

        Assert.Equal(-3, control.P_GetMID4(mid, New String("A"c, 31), "31"))
    End Sub
End Class

Public Class ControlRuleTests
    <Fact>
    Public Sub RefusedValuesShowTheirMessageAndChangeNothing()
        Dim control = LoadedControl()
        control.IsFormLoaded = True
        Dim mid = control.P_GetMID1
        Dim refused As New Dictionary(Of String, Action) From {
            {"Between 1 To 26", Sub() control.P_SoftwareID = 27},
            {"24 Character", Sub() control.P_ProgramID = "0123456789ABCDEF"},
            {"Invalid ProgramID", Sub() control.P_ProgramID = "0123456789ABCDEF0123456G"},
            {"must not be repeat", Sub() control.P_Sequence = "AACDEFGHIJKLMNOPQRSTUVWXYZ"},
            {"Program ID in Demo", Sub() control.P_ProgramID = "FEDCBA9876543210FEDCBA98"},
            {"Software ID in Demo", Sub() control.P_SoftwareID = 2}}
        For Each entry In refused
            Using dialogs As New DialogAnswerer()
                entry.Value.Invoke()
                Assert.Contains(entry.Key, dialogs.Shown.Single()("Message"))
            End Using
        Next
        Assert.Equal(mid, control.P_GetMID1)
    End Sub
End Class
