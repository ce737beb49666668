''' <summary>
''' One uninstall, started as the user starts it, with the demo box ticked and a restart flagged as a
''' locked file would, of a copy seeded with a piece for each step and an unrelated neighbour beside
''' it. Each test checks one job of it.
''' </summary>
Public Class UninstallRun
    Implements IDisposable

    ''' <summary>The install path in upper case, as some machines have it.</summary>
    Public Shared ReadOnly InstallPath As String = Drive & "\Program Files\ACT\ACT FOR WINDOWS\"
    Public ReadOnly Form As Form1
    Public ReadOnly Dialogs As New DialogAnswerer
    Public ReadOnly Log As String
    Public ReadOnly Processes() As Process
    ''' <summary>
    ''' Shared by the tool scripts and the unregister test: one line per call, holding the tool's
    ''' file name and then its arguments.
    ''' </summary>
    Public ReadOnly Record As String = Path.Combine(Drive, "record.txt")
    Public ReadOnly AppData As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Public ReadOnly CommonAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Public ReadOnly LocalAppData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Public ReadOnly Temp As String = Environment.GetEnvironmentVariable("TEMP")
    ''' <summary>
    ''' Overwritten before each dialog is answered, so it ends with the progress text shown when the
    ''' last dialog, the closing one, came up.
    ''' </summary>
    Public ProgressAtEnd As String

    Public Sub New()
        ' A product GUID other than the two that turn the policy steps off.
        SeedInstall(sGUID:=OtherGUID, sPath:=InstallPath)
        SeedRegistry()
        ' Each file is one that an unregister step works on. ActEmail.exe is called itself, the
        ' Interop dll goes to RegAsm and AdErrorhandling.dll to RegSvr32. Act.UI.dll also gets a
        ' SharedDLLs entry in SeedRegistry.
        For Each sFile As String In {"ActEmail.exe", "Act.Framework.Interop.dll", "AdErrorhandling.dll", "Act.UI.dll"}
            MakeFile(InstallPath & sFile)
        Next
        ' File.Delete does not throw when the file is missing. Starting from no file keeps the
        ' expected count of 90 calls to this run alone.
        File.Delete(Record)
        For Each sTool As String In {Windir & "/Microsoft.NET/Framework/v2.0.50727/ngen.exe", Windir & "/Microsoft.NET/Framework/v2.0.50727/RegAsm.exe", Windir & "/System32/RegSvr32.exe", InstallPath & "ActEmail.exe"}
            ' A stand-in for the tool that records how it was called.
            File.WriteAllText(MakeFile(sTool), "#!/bin/sh" & vbLf & "echo ""$(basename ""$0"") $*"" >> '" & Record & "'" & vbLf)
            ' chmod is a shell command and takes forward slashes. Without the execute bit the
            ' scripts could not be started.
            Process.Start("chmod", "+x '" & sTool.Replace("\", "/") & "'").WaitForExit()
        Next
        MakeFile("mfc100u.dll")
        ' Each of these must have exited once the uninstall is done.
        Processes = {StartProcess("Act.Scheduler"), StartProcess("Sage.Integration"), StartProcess("MobilitySyncService")}
        SeedFiles()

        Form = StartForm1()
        Form.cbDemo.Checked = True
        ' With the flag set, the run is expected to leave UninstallerBatch.bat, a RunOnce entry
        ' and the reboot reminder.
        Form.bReboot = True
        Dialogs.BeforeAnswer = Sub(oDialog) ProgressAtEnd = Form.lblProgress.Text
        Form.btnUninstall.PerformClick()
        ' Read after the click, when the window is already disposed, so the log is complete.
        Log = File.ReadAllText(Form.sLogFile)
    End Sub

    ''' <summary>
    ''' Each item the uninstall should remove has a neighbour that must survive, named Other or made
    ''' of zeros ending in 1. Each assert in Uninstall_CleansTheRegistry then checks that the
    ''' removal is selective, not just that it happened.
    ''' </summary>
    Private Sub SeedRegistry()
        Dim HKLM As RegistryKey = Registry.LocalMachine
        Dim sInstaller As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\"
        Dim sProduct As String = "1D679BFDE706D804FB585BFCC19990B0"
        ' Nothing is left of an earlier run in the keys that the tests look into.
        For Each sKey As String In {"Installer\Assemblies", "Installer\Products", "Installer\UpgradeCodes"}
            ' The False argument makes a missing key no error, so a run on a machine without these
            ' keys works too.
            Registry.ClassesRoot.DeleteSubKeyTree(sKey, False)
        Next
        For Each sKey As String In {"Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall", sInstaller & "Folders", sInstaller & "UserData",
                                    sInstaller & "UpgradeCodes", "SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDLLs", "SYSTEM\ControlSet001"}
            HKLM.DeleteSubKeyTree(sKey, False)
        Next
        Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Microsoft\Windows\CurrentVersion\Explorer\MenuOrder", False)
        ' CreateSubKey opens the key when it exists, so both values land in the same Global key.
        ' Only the one naming Act.Framework must go.
        Registry.ClassesRoot.CreateSubKey("Installer\Assemblies\Global").SetValue("Act.Framework,version=""15.0""", "")
        Registry.ClassesRoot.CreateSubKey("Installer\Assemblies\Global").SetValue("Other.Framework,version=""1.0""", "")
        Registry.ClassesRoot.CreateSubKey("Installer\Products\" & sProduct).SetValue("ProductName", "ACT! Premium")
        Registry.ClassesRoot.CreateSubKey("Installer\Products\00000000000000000000000000000001").SetValue("ProductName", "Other")
        HKLM.CreateSubKey("Software\Microsoft\Office\Excel\Addins\ACT7.OfficeAddIn")
        ' This uninstall entry goes, together with its Installer folder from SeedFiles. The
        ' OtherGUID entry and its folder stay.
        HKLM.CreateSubKey("Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\{F9919C32-05EB-48AF-BA55-6B75BE45782F}")
        HKLM.CreateSubKey("Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\" & OtherGUID)
        HKLM.CreateSubKey("Software\Wow6432Node\ACT\Other")
        ' Of these three folder values, the test keeps only C:\Other\.
        For Each sFolder As String In {InstallPath, Windir & "\Assembly\GAC\policy.8.0.Act\", "C:\Other\"}
            HKLM.CreateSubKey(sInstaller & "Folders").SetValue(sFolder, "")
        Next
        ' The install path stands at the start of the component's file path.
        HKLM.CreateSubKey(sInstaller & "UserData\S-1-5-18\Components\A1").SetValue("01", InstallPath & "ActSage.exe")
        HKLM.CreateSubKey(sInstaller & "UserData\S-1-5-18\Components\B2").SetValue("01", "C:\Other\Other.exe")
        HKLM.CreateSubKey(sInstaller & "UserData\S-1-5-18\Products\" & sProduct & "\InstallProperties").SetValue("DisplayName", "ACT! Premium")
        ' The same two upgrade codes go under both roots. In each, UC1 names the product key as a
        ' value and is removed, while UC2 names only the other product and stays.
        For Each oUpgrades As RegistryKey In {HKLM.CreateSubKey(sInstaller & "UpgradeCodes"), Registry.ClassesRoot.CreateSubKey("Installer\UpgradeCodes")}
            oUpgrades.CreateSubKey("UC1").SetValue(sProduct, "")
            oUpgrades.CreateSubKey("UC2").SetValue("00000000000000000000000000000001", "")
        Next
        ' Each entry holds a count of 1. The entries for Act.UI.dll and Act9Ext.dll are removed,
        ' and Other.dll stays.
        For Each sDLL As String In {InstallPath & "Act.UI.dll", Windir & "\System32\Act9Ext.dll", "C:\Other\Other.dll"}
            HKLM.CreateSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDLLs").SetValue(sDLL, 1)
        Next
        ' ControlSet001 was emptied above, so after the run OtherService is the only service left.
        ' The event log key under CurrentControlSet is not cleared first.
        HKLM.CreateSubKey("SYSTEM\ControlSet001\Services\ActService")
        HKLM.CreateSubKey("SYSTEM\ControlSet001\Services\OtherService")
        HKLM.CreateSubKey("SYSTEM\CurrentControlSet\Services\Eventlog\Application\Act.Server.Host")
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Office\Word\Addins\ACT7.OfficeAddIn")
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.pad")
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\.txt")
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\MenuOrder\Start Menu\Programs\ACT! 2010")
        Registry.CurrentUser.CreateSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\MenuOrder\Start Menu\Programs\Accessories")
        ' The whole Software\Act key is expected gone after the run, this sub key with it.
        Registry.CurrentUser.CreateSubKey("Software\Act\ACT for Windows 15")
    End Sub

    ''' <summary>
    ''' Each product file is paired with an unrelated one under the same parent, and
    ''' Uninstall_RemovesTheFilesAndFolders names which side goes and which stays.
    ''' </summary>
    Private Sub SeedFiles()
        For Each sFile As String In {Windir & "\Assembly\GAC\policy.8.0.Act\x.dll", Windir & "\Assembly\GAC\policy.8.0.Other\x.dll",
                                     Windir & "\Assembly\GAC_MSIL\Act.Framework\x.dll", Windir & "\Assembly\GAC_MSIL\System.Other\x.dll",
                                     ShellFolder(Registry.LocalMachine, "Common Desktop") & "\ACT! 2010.lnk", ShellFolder(Registry.LocalMachine, "Common Programs") & "\ACT!\ACT!.lnk",
                                     ShellFolder(Registry.CurrentUser, "Desktop") & "\Other.lnk",
                                     CommonAppData & "\ACT!\x.xml", CommonAppData & "\ACT\Mobility\x.xml",
                                     LocalAppData & "\ApplicationHistory\ActSage.exe.ini", LocalAppData & "\ApplicationHistory\Other.exe.ini",
                                     Windir & "\Installer\{F9919C32-05EB-48AF-BA55-6B75BE45782F}\x.msi", Windir & "\Installer\" & OtherGUID & "\x.msi",
                                     Windir & "\System32\Act9Ext.dll", Temp & "\ActSystemCheck.exe", Temp & "\ActInst\x.msi",
                                     ShellFolder(Registry.LocalMachine, "Common Documents") & "\ACT\ACT for Windows\Databases\Act9Demo-database files\x",
                                     ShellFolder(Registry.LocalMachine, "Common Documents") & "\ACT\ACT for Windows\Databases\Act9Demo.pad",
                                     ShellFolder(Registry.LocalMachine, "Common Documents") & "\ACT\ACT for Windows\Databases\Other.pad",
                                     Home & "\ACT\ACT for Windows\Databases\Act9Demo.pad",
                                     AppData & "\ACT\ACT for Windows\Preferences\Prefs.xml",
                                     CommonAppData & "\Sage Software, Inc\Sage ACT!\Help\x.htm"}
            MakeFile(sFile)
        Next
        ' Only the backup made below may be in Preferences when the run starts, so a Prefs.xml
        ' found there afterwards can only have been moved by the run.
        If Directory.Exists(Home & "/ACT/ACT for Windows/Preferences") Then Directory.Delete(Home & "/ACT/ACT for Windows/Preferences", True)
        ' A backup left by an earlier uninstall.
        MakeFile(Home & "\ACT\ACT for Windows\Preferences\Earlier.xml")
        ' Removed so the batch file the test reads is the one this run wrote.
        File.Delete(Home & "/UninstallerBatch.bat")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Dispose()
    End Sub
End Class

Public Class UninstallTests
    Implements IClassFixture(Of UninstallRun)

    Private ReadOnly oRun As UninstallRun
    Private Shared ReadOnly InstallPath As String = UninstallRun.InstallPath

    Public Sub New(oRun As UninstallRun)
        Me.oRun = oRun
    End Sub

    ''' <summary>
    ''' The lists mix files and folders, so a path counts as present in either form.
    ''' </summary>
    Private Shared Function Exists(sPath As String) As Boolean
        Return File.Exists(sPath) Or Directory.Exists(sPath)
    End Function

    <Fact>
    Public Sub Uninstall_StopsTheRunningParts()
        Assert.All(oRun.Processes, Sub(oProcess) Assert.True(oProcess.HasExited))
    End Sub

    <Fact>
    Public Sub Uninstall_UnregistersTheComponents()
        Dim aCalls() As String = File.ReadAllLines(oRun.Record)
        ' Recorded calls give the install path without its trailing backslash, followed by a
        ' backslash and the file name. Trimming here rebuilds that form with a single separator.
        Dim sInstall As String = InstallPath.TrimEnd("\"c)

        Assert.Contains("ngen.exe uninstall Act.Framework", aCalls)
        Assert.Equal(87, aCalls.Count(Function(sCall) sCall.StartsWith("ngen.exe uninstall ")))
        Assert.Contains("ActEmail.exe /unregserver", aCalls)
        Assert.Contains("RegAsm.exe " & sInstall & "\Act.Framework.Interop.dll /unregister", aCalls)
        Assert.Contains("RegSvr32.exe /u /s " & sInstall & "\AdErrorhandling.dll", aCalls)
        ' The 87 ngen calls plus one each for ActEmail.exe, RegAsm and RegSvr32 make 90, so any
        ' extra or missing call fails here.
        Assert.Equal(90, aCalls.Length)
    End Sub

    <Fact>
    Public Sub Uninstall_RemovesTheFilesAndFolders()
        ' Whole folders are named where the run removes the folder itself, InstallPath and
        ' CommonAppData\ACT among them. Mobility is seeded under the latter here and, unlike in
        ' KeepingRun, no MobilitySyncService.exe sits in the install folder.
        For Each sGone As String In {Windir & "\Assembly\GAC\policy.8.0.Act", Windir & "\Assembly\GAC_MSIL\Act.Framework",
                                     ShellFolder(Registry.LocalMachine, "Common Desktop") & "\ACT! 2010.lnk", ShellFolder(Registry.LocalMachine, "Common Programs") & "\ACT!",
                                     oRun.CommonAppData & "\ACT!", oRun.CommonAppData & "\ACT", oRun.LocalAppData & "\ApplicationHistory\ActSage.exe.ini",
                                     Windir & "\Installer\{F9919C32-05EB-48AF-BA55-6B75BE45782F}", Windir & "\System32\Act9Ext.dll",
                                     oRun.Temp & "\ActSystemCheck.exe", oRun.Temp & "\ActInst", InstallPath}
            Assert.False(Exists(sGone), sGone)
        Next
        ' Each kept path is the neighbour of a removed one, so a run that deleted whole parent
        ' folders fails here.
        For Each sKept As String In {Windir & "\Assembly\GAC\policy.8.0.Other", Windir & "\Assembly\GAC_MSIL\System.Other",
                                     ShellFolder(Registry.CurrentUser, "Desktop") & "\Other.lnk", oRun.LocalAppData & "\ApplicationHistory\Other.exe.ini",
                                     Windir & "\Installer\" & OtherGUID}
            Assert.True(Exists(sKept), sKept)
        Next
    End Sub

    <Fact>
    Public Sub Uninstall_RemovesTheDemoDatabasesWhenTicked()
        Dim sDatabases As String = ShellFolder(Registry.LocalMachine, "Common Documents") & "\ACT\ACT for Windows\Databases\"

        ' cbDemo was ticked, so the demo database, its files folder and the copy under Home all
        ' go. Other.pad in the same folder stays.
        Assert.False(Exists(sDatabases & "Act9Demo-database files"))
        Assert.False(Exists(sDatabases & "Act9Demo.pad"))
        Assert.False(Exists(Home & "\ACT\ACT for Windows\Databases\Act9Demo.pad"))
        Assert.True(Exists(sDatabases & "Other.pad"))
    End Sub

    <Fact>
    Public Sub Uninstall_CleansTheRegistry()
        Dim sInstaller As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\"
        Dim HKLM As RegistryKey = Registry.LocalMachine
        Dim HKCR As RegistryKey = Registry.ClassesRoot
        Dim HKCU As RegistryKey = Registry.CurrentUser

        ' Sub key names come back in lower case here while value names keep their case, which is
        ' why the expected arrays mix both forms.
        Assert.Equal({"Other.Framework,version=""1.0"""}, HKCR.OpenSubKey("Installer\Assemblies\Global").GetValueNames())
        Assert.Equal({"00000000000000000000000000000001"}, HKCR.OpenSubKey("Installer\Products").GetSubKeyNames())
        Assert.Null(HKLM.OpenSubKey("Software\Microsoft\Office\Excel\Addins\ACT7.OfficeAddIn"))
        Assert.Equal({OtherGUID.ToLower()}, HKLM.OpenSubKey("Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall").GetSubKeyNames())
        Assert.Equal({"other"}, HKLM.OpenSubKey("Software\Wow6432Node\ACT").GetSubKeyNames())
        Assert.Equal({"C:\Other\"}, HKLM.OpenSubKey(sInstaller & "Folders").GetValueNames())
        Assert.Equal({"b2"}, HKLM.OpenSubKey(sInstaller & "UserData\S-1-5-18\Components").GetSubKeyNames())
        ' The product key was the only one under Products, so the list must be empty.
        Assert.Empty(HKLM.OpenSubKey(sInstaller & "UserData\S-1-5-18\Products").GetSubKeyNames())
        Assert.Equal({"uc2"}, HKLM.OpenSubKey(sInstaller & "UpgradeCodes").GetSubKeyNames())
        Assert.Equal({"uc2"}, HKCR.OpenSubKey("Installer\UpgradeCodes").GetSubKeyNames())
        Assert.Equal({"C:\Other\Other.dll"}, HKLM.OpenSubKey("SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDLLs").GetValueNames())
        Assert.Equal({"otherservice"}, HKLM.OpenSubKey("SYSTEM\ControlSet001\Services").GetSubKeyNames())
        Assert.Null(HKLM.OpenSubKey("SYSTEM\CurrentControlSet\Services\Eventlog\Application\Act.Server.Host"))
        Assert.Null(HKCU.OpenSubKey("Software\Microsoft\Office\Word\Addins\ACT7.OfficeAddIn"))
        Assert.Equal({".txt"}, HKCU.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts").GetSubKeyNames())
        Assert.Equal({"accessories"}, HKCU.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\MenuOrder\Start Menu\Programs").GetSubKeyNames())
        ' The whole key is gone, including ACT!Uninstaller, where StartTests finds the disclaimer
        ' choice stored.
        Assert.Null(HKCU.OpenSubKey("Software\Act"))
    End Sub

    <Fact>
    Public Sub Uninstall_MovesThePreferencesAndRemovesThePersonalData()
        ' Prefs.xml was seeded under AppData. It must now sit beside the earlier backup under
        ' Home, while the AppData folder is gone.
        Assert.True(File.Exists(Home & "\ACT\ACT for Windows\Preferences\Prefs.xml"))
        Assert.False(Exists(oRun.AppData & "\ACT"))
        Assert.False(Exists(oRun.CommonAppData & "\Sage Software, Inc\Sage ACT!"))
    End Sub

    <Fact>
    Public Sub Uninstall_LeavesABatchFileForLockedFiles()
        Dim sBatch As String = Home & "\UninstallerBatch.bat"

        ' The Plugins folder of the install is left for the batch. The RunOnce value named
        ' Uninstaller holds its quoted path, so Windows runs it once at the next logon.
        Assert.Contains("rmdir /s /q """ & InstallPath & "Plugins""", File.ReadAllText(sBatch))
        Assert.Equal("""" & sBatch & """", Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\RunOnce").GetValue("Uninstaller"))
        ' The reminder is in the last dialog, the same closing entry that the next test checks.
        Assert.Contains(Resources.Reboot_Reminder, oRun.Dialogs.Seen.Last())
    End Sub

    <Fact>
    Public Sub Uninstall_EndsWithTheLogAndTheClosingDialog()
        ' The progress label showed ProgressEnd when the closing dialog came up, as the last value
        ' ProgressAtEnd took.
        Assert.Equal(Resources.ProgressEnd, oRun.ProgressAtEnd)
        Assert.EndsWith("Uninstaller completed" & vbLf & "*********************" & vbLf & vbLf, oRun.Log)
        ' The closing entry has an empty field after the title, then the log label and the path of
        ' the log file.
        Assert.StartsWith("closingForm|" & Resources.Closing_Title & "||" & Resources.Label_Log & oRun.Form.sLogFile, oRun.Dialogs.Seen.Last())
        Assert.True(oRun.Form.IsDisposed)
    End Sub

End Class
