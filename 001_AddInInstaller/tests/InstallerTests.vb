'Runs the installer's jobs in stubs/Installer: the install media in Files, msiexec and notepad.exe
'stand-ins on PATH, the stand-in Word's version from OTP_WORD_VERSION, and the log in the folder C:.
Public Class InstallerTests
    ''' <summary>
    ''' The tests read the installer's log to see which packages were installed and which were
    ''' missing.
    ''' </summary>
    Private ReadOnly logFile As String

    Public Sub New()
        ' Five levels up from the test assembly's folder is stubs/Installer, and making it the
        ' working directory lets relative paths such as Files/missing.msi resolve there.
        Dim setup As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Me.GetType().Assembly.Location), "../../../../../stubs/Installer"))
        ChDir(setup)
        Directory.CreateDirectory("C:")
        logFile = Path.Combine(setup, "C:", "OTInstallLogFile.txt")
        ' Deleting the earlier log keeps lines from other runs out of the counts and matches
        ' below.
        File.Delete(logFile)
        Environment.SetEnvironmentVariable("PATH", Path.Combine(setup, "bin") & ":" & Environment.GetEnvironmentVariable("PATH"))
        Environment.SetEnvironmentVariable("OTP_WORD_VERSION", "14.0")
    End Sub

    'Runs the call and closes every other window it shows (the installer's message boxes), so that a
    'failure cannot hang the test.
    Private Shared Sub ClosingMessageBoxes(ByVal keep As Form, ByVal run As Action)
        Using closer As New Timer With {.Interval = 100}
            ' With keep set to Nothing, every open form is closed; the ticks run on the message
            ' loop, which a modal message box keeps pumping while run is blocked.
            AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form)().Where(Function(f) f IsNot keep).ToList().ForEach(Sub(f) f.Close())
            closer.Start()
            run()
        End Using
    End Sub

    <Fact>
    Public Sub DetectOfficeVersionMapsWordsVersion()
        Dim found As New List(Of Integer)
        ' Traced: 11.0→11, 12.0→12, 13.0→14, 14.0→14, 15.0→0, unset→0.
        For Each version As String In New String() {"11.0", "12.0", "13.0", "14.0", "15.0", Nothing}
            Environment.SetEnvironmentVariable("OTP_WORD_VERSION", version)
            found.Add(DetectOfficeVersion())
        Next
        Assert.Equal(New Integer() {11, 12, 14, 14, 0, 0}, found)
    End Sub

    <Theory>
    <InlineData(11, "FileFormatConverters.exe", "O2003PIA.MSI")>
    <InlineData(12, "FileFormatConverters.exe", "o2007pia.msi")>
    <InlineData(14, "FileFormatConverters2010.exe", "o2010pia.msi")>
    Public Sub InstallAddinInstallsEveryPackageOfTheVersion(ver As Integer, converters As String, pia As String)
        Dim installed As Boolean
        ClosingMessageBoxes(Nothing, Sub() installed = InstallAddin(ver))
        Assert.True(installed)
        ' The suffix is stripped from each success line, so the packages must appear in exactly
        ' this order: the shared prerequisites, then the version's converters and PIA, then the
        ' add-in setup.
        Assert.Equal(New String() {"lockbackRegKey.msi", "extensibilityMSM.msi", "kb907417.exe", converters, pia, "OTPAddInSetup.msi"},
                     File.ReadAllLines(logFile).Where(Function(line) line.EndsWith(" installed successfully.")).Select(Function(line) line.Replace(" installed successfully.", "")))
    End Sub

    <Fact>
    Public Sub MissingPackageIsNotInstalled()
        Assert.False(msiexec(New FileInfo("Files/missing.msi")))
        Assert.False(OpenFile(New FileInfo("Files/missing.exe")))
        ' A missing file makes each installer log this line once and return False.
        Assert.Equal(2, File.ReadAllLines(logFile).Count(Function(line) line = "File does not exist."))
    End Sub

    <Fact>
    Public Sub HomeInstallsTheAddinAndReportsSuccess()
        Dim form As New Home()
        form.Show()
        ' This relies on the constructor setting OTP_WORD_VERSION to 14.0.
        Assert.Equal("Microsoft Office version 14 was found.", form.lblVersion.Text)
        ClosingMessageBoxes(form, AddressOf form.btnInstall.PerformClick)
        Assert.Equal("The add-in was installed successfully.", form.lblStatus.Text)
        Assert.Contains("OTPAddInSetup.msi installed successfully.", File.ReadAllText(logFile))
        form.Close()
    End Sub
End Class
