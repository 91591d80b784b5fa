''' <summary>
''' The trial check at start and the About dialog. Tests set the trial's start date through the
''' program's own registry functions; no key passes the check.
''' </summary>
Public Class LicenceTests
    Inherits ExpenseFixture

    Private Function DaysAgo(ByVal iDays As Integer) As String
        ' Uses the same format that ValidateKey writes; a negative count gives a date in the
        ' future.
        Return Format(Today.AddDays(-iDays), "yyyy-MM-dd")
    End Function

    <Fact>
    Public Sub FirstRunRecordsTodayAndShowsNoAbout()
        ' A fresh registry file holds no InstallDate, so this start is a real first run;
        ' DataFilePath is then set again in that new registry.
        Environment.SetEnvironmentVariable("COREDLL_REGISTRY", msFolder.Replace("\", "/") & "/first-run")
        SetSetting("DataFilePath", msDataFile)
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        ' Close answers the About dialog should it open; Shown stays empty, so it didn't.
        Answer(Click("Close"))
        Start()
        Assert.Empty(Shown)
        Assert.Equal(DaysAgo(0), GetSetting("InstallDate"))
        Assert.Equal(1, moForm.lvwNotes.Items.Count)
    End Sub

    <Fact>
    Public Sub AboutShowsAtStartWithDaysLeftAndCancelCarriesOn()
        ' 30 - 25 leaves 5 days, and About opens at start.
        SetSetting("InstallDate", DaysAgo(25))
        AddRecord("1/2/2026", "Lunch", -12.5D, 0)
        Dim sState As String = ""
        Answer(Sub(f)
                   sState = DirectCast(f, About).LblLicense.Text
                   Click("Close")(f)
               End Sub)
        Start()
        Assert.Equal({"About"}, Shown)
        Assert.Contains("5 days", sState)
        ' With days left, closing About leaves the main form up with its data.
        Assert.True(moForm.Visible)
        Assert.Equal(1, moForm.lvwNotes.Items.Count)
    End Sub

    <Fact>
    Public Sub CancelWithNoDaysLeftEndsTheProgram()
        SetSetting("InstallDate", DaysAgo(31))
        ' 30 - 31 leaves no days, and Close ends the program, so the run takes place in a process
        ' of its own; it has to exit with code 0.
        Assert.Equal(0, RunChild("Close"))
    End Sub

    <Fact>
    Public Sub RegisterRefusesEveryKeyAndTheTrialGoesOn()
        Start()
        Dim sState As String = ""
        Answer(Sub(f)
                   Dim oAbout As About = DirectCast(f, About)
                   oAbout.TxtKey.Text = "AB12C-DE34F-GH56J"
                   ' The key is refused, and the "Register" message is answered with OK by the
                   ' second step.
                   oAbout.mnuRegister.PerformClick()
                   sState = oAbout.LicenseInfo & " " & oAbout.LblLicense.Text
                   oAbout.mnuClose.PerformClick()
               End Sub, Click("OK"))
        moForm.mnuAbout.PerformClick()
        Assert.Equal({"About", "Register"}, Shown)
        ' LicenseInfo stays at the first day's "30", and the label is unchanged.
        Assert.Equal("30 Trial: 30 days left", sState)
        Assert.Equal("", GetSetting("LicenseKey"))
    End Sub

    <Fact>
    Public Sub TrialDaysCountFromTheRecordedDate()
        SetSetting("InstallDate", DaysAgo(29))
        ' 30 - 29 leaves 1 day; a start three days in the future or text that isn't a date leaves
        ' none.
        Assert.Equal("1", ValidateKey())
        SetSetting("InstallDate", DaysAgo(-3))
        Assert.Equal("0", ValidateKey())
        SetSetting("InstallDate", "not a date")
        Assert.Equal("0", ValidateKey())
    End Sub

End Class
