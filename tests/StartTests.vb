''' <summary>
''' The start: what the main window and the log show, and the dialogs before it.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Start_ShowsTheInstallPathAndLogsWhatItFound()
        ' The plain seed; other tests pass a product name, a GUID or a path to vary it.
        SeedInstall()
        Using oDialogs As New DialogAnswerer
            Dim oForm As Form1 = StartForm1()
            Dim sLog As String = ReadLog(oForm)

            Assert.Equal(InstallPath, oForm.tbInstallPath.Text)
            Assert.Equal(Resources.Main_Title, oForm.Text)
            ' Single fails on zero entries or on more than one. So the readme must be the only
            ' dialog of a plain start, with no disclaimer, warning or open-program message.
            Assert.StartsWith("readmeForm|", oDialogs.Seen.Single())
            ' A Workgroup install is taken for Premium.
            Assert.Equal("Premium", oForm.sInstallType)
            Assert.False(oForm.cbACT6.Visible)
            ' Each log line ends in a bare line feed. Putting vbLf after the value checks the
            ' whole value, not just its start.
            Assert.Contains("Windows Directory is " & Windir & vbLf, sLog)
            Assert.Contains("User is an Administrator", sLog)
            Assert.Contains("ACT! product is ACT!Premium", sLog)
            Assert.Contains("Installed version is 10.0.0.213", sLog)
            Assert.Contains("Sub Version is 10.0", sLog)
            Assert.Contains("ACT! product GUID is {6BB3E846-A884-44A9-93C3-10120F998D99}", sLog)
            oForm.btnClose.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Start_TakesAnInstallWithoutAProductGUID()
        SeedInstall(sGUID:=Nothing)
        Using oDialogs As New DialogAnswerer
            Dim oForm As Form1 = StartForm1()

            ' A missing GUID is logged as an empty value, ending the line at once. It does not
            ' stop the start and leaves bPolicy True.
            Assert.Contains("ACT! product GUID is " & vbLf, ReadLog(oForm))
            Assert.True(oForm.bPolicy)
            oForm.btnClose.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Start_WarnsOfAWebProductAndGoesOn()
        SeedInstall("ACT!Premium(Web)")
        Using oDialogs As New DialogAnswerer
            Dim oForm As Form1 = StartForm1()

            ' The warning is the first dialog of the start. The install path checked below shows
            ' the start went on after it.
            Assert.StartsWith("MessageBoxForm|" & Resources.WebTitle & "|" & Resources.WebProduct, oDialogs.Seen(0))
            Assert.Contains("Web Warning", ReadLog(oForm))
            Assert.Equal(InstallPath, oForm.tbInstallPath.Text)
            oForm.btnClose.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Start_CopiesTheLanguageFilesOfTheCulture()
        SeedInstall()
        ' The relative path puts the folder in the working directory, which the Finally block
        ' removes with everything in it.
        MakeFile("de-DE/Act.resources.dll")
        Dim oCulture As CultureInfo = CultureInfo.CurrentCulture
        ' The culture is changed for the current thread only and restored in Finally, so a failed
        ' assert cannot leave later tests running in German.
        CultureInfo.CurrentCulture = New CultureInfo("de-DE")
        Try
            Using oDialogs As New DialogAnswerer
                Dim oForm As Form1 = StartForm1()

                Assert.True(File.Exists(InstallPath & "de-DE\Act.resources.dll"))
                Assert.Contains("Language is de-DE", ReadLog(oForm))
                ' The version is read alike in every culture.
                Assert.Equal(10.0, oForm.sVersionNumeric)
                oForm.btnClose.PerformClick()
            End Using
        Finally
            CultureInfo.CurrentCulture = oCulture
            Directory.Delete("de-DE", True)
        End Try
    End Sub

    <Fact>
    Public Sub Start_WaitsUntilTheOpenProgramsAreClosed()
        SeedInstall()
        Dim oProcesses() As Process = {StartProcess("ActSage"), StartProcess("Excel")}
        Using oDialogs As New DialogAnswerer
            ' The user closes each program, then clicks OK; the check runs again and finds none.
            oDialogs.BeforeAnswer = Sub(oDialog)
                                        For Each oProcess As Process In oProcesses
                                            If Not oProcess.HasExited Then oProcess.Kill() : oProcess.WaitForExit()
                                        Next
                                    End Sub
            Dim oForm As Form1 = StartForm1()

            Assert.StartsWith("MessageBoxForm|" & Resources.Act_Title & "|" & Resources.Act_Open & vbLf & Resources.Close_OK, oDialogs.Seen(0))
            Assert.Contains("ACT is open.", ReadLog(oForm))
            ' Two entries are the open-program message once and the readme of a plain start, so
            ' the check asked only once.
            Assert.Equal(2, oDialogs.Seen.Count)
            oForm.btnClose.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Start_ShowsTheDisclaimerUntilItIsAccepted()
        SeedInstall()
        ' Removing the whole key, with no error if it is missing, makes this start look like one
        ' where the disclaimer was never accepted.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Act", False)
        Using oDialogs As New DialogAnswerer
            StartForm1().btnClose.PerformClick()
            ' Accepting the disclaimer stores ShowDisclaimer as the string False under the current
            ' user's key.
            Assert.Equal("False", Registry.CurrentUser.OpenSubKey("Software\Act\ACT!Uninstaller").GetValue("ShowDisclaimer"))
            StartForm1().btnClose.PerformClick()

            ' Seen keeps every dialog of both starts in order: the disclaimer, with its accept
            ' box, comes before the readme.
            Assert.StartsWith("disclaimerForm|" & Resources.Disclaimer_Title, oDialogs.Seen(0))
            Assert.Contains(Resources.Checkbox_Disclaimer, oDialogs.Seen(0))
            Assert.StartsWith("readmeForm|" & Resources.Readme_Title, oDialogs.Seen(1))
        End Using
    End Sub

    <Fact>
    Public Sub Menu_OpensTheReadmeAndTheDisclaimerToRead()
        SeedInstall()
        Using oDialogs As New DialogAnswerer
            Dim oForm As Form1 = StartForm1()
            oForm.MenuItem1.PerformClick()
            oForm.MenuItem2.PerformClick()

            ' Seen(0) is the readme of the start, so the two menu dialogs are entries 1 and 2.
            ' Without their checkbox text they are shown only to read, and none stays open
            ' afterwards.
            Assert.StartsWith("readmeForm|", oDialogs.Seen(1))
            Assert.DoesNotContain(Resources.Checkbox_Readme, oDialogs.Seen(1))
            Assert.StartsWith("disclaimerForm|", oDialogs.Seen(2))
            Assert.DoesNotContain(Resources.Checkbox_Disclaimer, oDialogs.Seen(2))
            Assert.False(Application.OpenForms.OfType(Of readmeForm).Any() Or Application.OpenForms.OfType(Of disclaimerForm).Any())
            oForm.btnClose.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub ChooseFolder_EnablesTheBoxAndTakesTheChosenFolder()
        SeedInstall()
        Dim sChosen As String = Directory.CreateDirectory(Path.Combine(Drive, "Chosen")).FullName
        Using oDialogs As New DialogAnswerer
            Dim oForm As Form1 = StartForm1()
            ' The folder box and Browse stay off until CheckBox1 is ticked, and go off again when
            ' it is cleared.
            Assert.False(oForm.tbInstallPath.Enabled Or oForm.btnBrowse.Enabled)

            oForm.CheckBox1.Checked = True
            Assert.True(oForm.tbInstallPath.Enabled And oForm.btnBrowse.Enabled)
            ' SelectedPath is set before the click, so the answered browser returns this folder to
            ' the text box.
            oForm.FolderBrowserDialog1.SelectedPath = sChosen
            oForm.btnBrowse.PerformClick()
            Assert.Equal(sChosen, oForm.tbInstallPath.Text)

            oForm.CheckBox1.Checked = False
            Assert.False(oForm.tbInstallPath.Enabled Or oForm.btnBrowse.Enabled)
            oForm.btnClose.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Uninstall_RefusesASystemFolder()
        SeedInstall()
        Using oDialogs As New DialogAnswerer
            Dim oForm As Form1 = StartForm1()
            ' The Windows folder with a trailing backslash, the form in which install paths are
            ' given. The refusal message is Seen(1), after the readme.
            oForm.tbInstallPath.Text = Windir & "\"
            oForm.btnUninstall.PerformClick()

            Assert.StartsWith("MessageBoxForm|" & Resources.SystemTitle & "|" & Resources.ChosenPath & Windir & Resources.OSDir, oDialogs.Seen(1))
            ' Nothing is removed: the label stays at ProgressPath, the window stays open, and the
            ' install folder and its registry key remain.
            Assert.Equal(Resources.ProgressPath, oForm.lblProgress.Text)
            Assert.False(oForm.IsDisposed)
            Assert.True(Directory.Exists(InstallPath))
            Assert.NotNull(Registry.LocalMachine.OpenSubKey("Software\Wow6432Node\ACT\Install"))
            oForm.btnClose.PerformClick()
        End Using
    End Sub

    <Fact>
    Public Sub Close_ClosesTheLogAndTheWindow()
        SeedInstall()
        Using oDialogs As New DialogAnswerer
            Dim oForm As Form1 = StartForm1()
            oForm.btnClose.PerformClick()

            Assert.True(oForm.IsDisposed)
            ' The log is read after the window is disposed, so the closing marker must already be
            ' in the file.
            Assert.EndsWith("Uninstaller completed" & vbLf & "*********************" & vbLf & vbLf, File.ReadAllText(oForm.sLogFile))
        End Using
    End Sub

End Class
