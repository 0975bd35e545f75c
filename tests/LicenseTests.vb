''' <summary>
''' Checks the trial and registration logic by storing trial data the way the program does, then
''' reading it back through CheckLicense or GetTrialInfo. SaveTrial deletes the key file so that no
''' registration is found, writes the values with SaveTrialInfo, and then zeroes the globals. Each
''' later assert can therefore pass only on values read back from storage. The module globals are
''' shared, so each test calls SaveTrial before the call it checks.
''' </summary>
Public Class LicenseTests

    ' Trial data as the program writes it: the settings copy and the registry copies
    Private Sub SaveTrial(ByVal Installed As Date, ByVal Days As Integer, ByVal Resets As Integer)
        ' The key file is kept in the temp folder and deleted first, so the check runs with no
        ' registration present.
        LicenseFilePath = IO.Path.Combine(IO.Path.GetTempPath(), "StickFontTests.key")
        If IO.File.Exists(LicenseFilePath) Then IO.File.Delete(LicenseFilePath)
        NLMEnabled = False
        Registered = False
        InstallDate = Installed
        DaysLeft = Days
        TrialResets = Resets
        TrialRevision = My.Application.Info.Version.Revision
        SaveTrialInfo("StickFont.v3")
        InstallDate = Nothing : DaysLeft = 0 : TrialResets = 0 : TrialActive = False
    End Sub

    <Fact>
    Public Sub FreshTrialReadsBackAsActiveFifteenDays()
        ' One reset used, so a trial read back differs from one made anew (2 resets)
        SaveTrial(Today, 15, 1)
        CheckLicense()
        Assert.True(TrialActive)
        Assert.False(Registered)
        Assert.False(KeyError)
        Assert.Equal(15, DaysLeft)
        Assert.Equal(Today, InstallDate)
        Assert.Equal(1, TrialResets)
    End Sub

    <Fact>
    Public Sub SavedTrialReadsBackThroughGetTrialInfo()
        SaveTrial(Today.AddDays(-3), 12, 1)
        Assert.True(GetTrialInfo("StickFont.v3"))
        Assert.Equal(Today.AddDays(-3), InstallDate)
        Assert.Equal(12, DaysLeft)
        Assert.Equal(1, TrialResets)
    End Sub

    <Fact>
    Public Sub InstallDateTwentyDaysBackEndsTheTrial()
        ' The trial was installed 20 days back and has 15 days, so the check must end it; only
        ' DaysLeft <= 0 is required, not an exact count.
        SaveTrial(Today.AddDays(-20), 15, 2)
        CheckLicense()
        Assert.False(TrialActive)
        Assert.False(Registered)
        Assert.False(KeyError)
        Assert.True(DaysLeft <= 0)
    End Sub

    <Fact>
    Public Sub InventedNameAndKeyAreRefused()
        SaveTrial(Today, 15, 2)
        Assert.False(LicenseRegister("Jane Example", "ABCD-EFGH-JKLM"))
        Assert.False(Registered)
        ' A refused key must not leave a key file behind.
        Assert.False(IO.File.Exists(LicenseFilePath))
    End Sub

    <Fact>
    Public Sub VolumeSerialIsStable()
        Dim SN As String = GetVolumeSN()
        Assert.NotEqual("", SN)
        Assert.Equal(SN, GetVolumeSN())
    End Sub

End Class
