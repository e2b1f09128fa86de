Public Class DemoScreenTests
    <Fact>
    Public Sub LoadingShowsTheDemoScreenThenRunsAsDemo()
        Dim control As New RCK02
        Using dialogs As New DialogAnswerer()
            control.Load_RCKProperty()
            Dim shown = dialogs.Shown.Single()
            Assert.Equal("FrmDemoScreen", shown("Form"))
            Assert.Equal("Copy Controller Ver 2.0", shown("lblCopyControlerVer"))
            Assert.Contains("demo", shown("LblDemoCopy"))
        End Using
        Assert.Equal("DEMO", control.P_LicenseNo)
        Assert.Equal("0123456789ABCDEF01234567", control.P_ProgramID)
        Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWXYZ", control.P_Sequence)
    End Sub

    <Fact>
    Public Sub AboutBoxIsTheDemoScreenWithoutTheDemoLine()
        Dim control = LoadedControl()
        Using dialogs As New DialogAnswerer()
            control.ShowAboutBox()
            Dim shown = dialogs.Shown.Single()
            Assert.Equal("FrmDemoScreen", shown("Form"))
            Assert.Equal("Copy Controller Ver 2.0", shown("lblCopyControlerVer"))
            Assert.Equal("", shown("LblDemoCopy"))
        End Using
    End Sub
End Class

Public Class ActivationFormTests
    ' Shows the form, types the code, presses OK or Cancel, and returns the MID that the form showed.
    Private Shared Function ShowAnswering(ByVal typed As String, ByVal pressOK As Boolean) As String
        Dim seenMid As String = Nothing
        Using New DialogAnswerer(Sub(open)
                                     Dim form = DirectCast(open, Activation.ActivationForm)
                                     seenMid = form.txtMidCode.Text
                                     form.txtActCode.Text = typed
                                     If pressOK Then form.btnOK.PerformClick() Else form.btnCancel.PerformClick()
                                 End Sub)
            Using form As New Activation.ActivationForm
                form.ShowDialog()
            End Using
        End Using
        Return seenMid
    End Function

    <Fact>
    Public Sub OkStoresTheTypedCodeAndTheCheckRefusesAMadeUpOne()
        modRCKLIC.PendingCode = ModuleMyAct.GenMidCK()
        Assert.Equal(modRCKLIC.PendingCode, ShowAnswering("ABCD-EFGHI-JKLMN-OPQRS", True))
        Assert.Equal("ABCD-EFGHI-JKLMN-OPQRS", modRCKLIC.SavedCode)
        Assert.False(ModuleMyAct.MyMidCalcul())
    End Sub

    <Fact>
    Public Sub CancelStoresNothing()
        modRCKLIC.SavedCode = "KEPT"
        ShowAnswering("TYPED", False)
        Assert.Equal("KEPT", modRCKLIC.SavedCode)
    End Sub
End Class
