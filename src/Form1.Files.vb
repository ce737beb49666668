' Removes a desktop application's traces from a Windows machine and writes each step to the shared
' log writer `swLog`. It unregisters components with the system tools (ngen, the component's own
' `/unregserver`, RegAsm, RegSvr32), then `DeleteACTFolders` clears folders, GAC entries,
' shortcuts and the install folder. Settings come from members of the form: paths (`sWindir`,
' `sSystem32`, `sProgramFiles`, `sInstallPath`), lists (`aNativeImages`, `aGUIDs`, `aNames`) and
' flags (`bDelACT6`, `bAct6Exists`, `bSAC`, `bPolicy`). The unregister steps check that their
' files exist under `sInstallPath`, so they only do anything if they run before `DeleteACTFolders`
' removes that folder. A failure on one item is caught and logged, and the work moves on to the
' next item.
Imports Microsoft.Win32
Imports System.IO


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes native images for each name in `aNativeImages` by running the .NET 2.0 ngen.exe as
    ''' `ngen uninstall &lt;name&gt;`, hidden, one run at a time. If that ngen.exe is not present,
    ''' nothing is run and nothing is logged.
    ''' </summary>
    Public Sub UninstallNativeImages()
        Dim parameter As String
        Dim oProcess As New System.Diagnostics.Process()
        Dim sNgen As String
        Dim sFile As String
        Dim ex As Exception

        sNgen = Me.sWindir + "\Microsoft.NET\Framework\v2.0.50727\ngen.exe"
        If (IO.File.Exists(sNgen)) Then
            ' One Process object is reused for every file, so only the arguments change per run;
            ' WaitForExit keeps the runs from overlapping.
            oProcess.StartInfo.FileName = sNgen
            For Each sFile In aNativeImages
                Try
                    parameter = "uninstall " + sFile
                    oProcess.StartInfo.Arguments = parameter
                    oProcess.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
                    oProcess.Start()
                    oProcess.WaitForExit()
                    ' The success line is written once ngen has exited, whatever its exit code
                    ' was.
                    swLog.WriteLine("Un-ngening file " + sFile)
                Catch ex
                    ' A failed start is logged and the loop goes on to the next image.
                    swLog.WriteLine("Issue deleting native images " + ex.Message)
                End Try
            Next

            oProcess.Close()
        End If
    End Sub


    ''' <summary>
    ''' Runs `ActEmail.exe /unregserver` from `sInstallPath` so the executable drops its COM server
    ''' registration. It only runs when mfc100u.dll is present in the system directory and the
    ''' executable still exists.
    ''' </summary>
    Public Sub UnRegisterACTEmail()
        Dim sACTEmail As String
        Dim sSystem As String
        Dim oProcess As New System.Diagnostics.Process()

        sSystem = Environment.SystemDirectory
        If IO.File.Exists(Path.Combine(sSystem, "mfc100u.dll")) Then
            sACTEmail = sInstallPath + "\ActEmail.exe"

            If IO.File.Exists(sACTEmail) Then
                Try
                    oProcess.StartInfo.FileName = sACTEmail
                    oProcess.StartInfo.Arguments = "/unregserver"
                    oProcess.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
                    oProcess.Start()
                    oProcess.WaitForExit()
                    swLog.WriteLine("Unregistered file " + sACTEmail)
                Catch ex As Exception
                    swLog.WriteLine("Issue unregistering " + sACTEmail + " " + ex.Message)
                End Try

                ' Close is outside the Try, so it also runs after a logged start failure.
                oProcess.Close()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs RegAsm /unregister on the two interop assemblies so their COM registrations are
    ''' removed. Assemblies missing from `sInstallPath` are skipped without a log line.
    ''' </summary>
    Public Sub RegAsmUninstall()
        Dim sCommand As String
        Dim sRegasm As String
        Dim oProcess As New System.Diagnostics.Process()
        Dim sFiles() As String = New System.String() {"Act.Framework.Interop.dll", "Act.Application.Interop.dll"}
        Dim sFile As String
        Dim ex As Exception

        'uninstall with regasm.exe *first*
        sRegasm = Me.sWindir + "\Microsoft.NET\Framework\v2.0.50727\RegAsm.exe"
        If (File.Exists(sRegasm)) Then
            oProcess.StartInfo.FileName = sRegasm
            For Each sFile In sFiles
                Try
                    If (File.Exists(sInstallPath + "\" + sFile)) Then
                        ' The path is quoted so spaces in the install path stay in one argument,
                        ' e.g. `"C:\Program Files\X\Act.Framework.Interop.dll" /unregister`.
                        sCommand = """" + sInstallPath + "\" + sFile + """" + " /unregister"
                        oProcess.StartInfo.Arguments = sCommand
                        oProcess.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
                        oProcess.Start()
                        oProcess.WaitForExit()
                        swLog.WriteLine("Regasm unregistered file " + sFile)
                    End If

                Catch ex
                    swLog.WriteLine("Issue unregistering via RegAsm " + ex.Message)
                End Try
            Next

            oProcess.Close()
        End If
    End Sub

    ''' <summary>
    ''' Runs RegSvr32 with /u (unregister) and /s (silent, no message boxes) on the two COM DLLs, so
    ''' nothing waits for user input while the form runs.
    ''' </summary>
    Public Sub RegSrvUninstall()
        Dim sCommand As String
        Dim sRegSvr As String
        Dim oProcess As New System.Diagnostics.Process()
        Dim sFiles() As String = New System.String() {"AdErrorhandling.dll", "Adchronopher.dll"}
        Dim sFile As String
        Dim ex As Exception

        'uninstall with regsvr32.exe *first*
        sRegSvr = Me.sSystem32 + "\RegSvr32.exe"
        If (File.Exists(sRegSvr)) Then
            oProcess.StartInfo.FileName = sRegSvr
            For Each sFile In sFiles
                Try
                    If (File.Exists(sInstallPath + "\" + sFile)) Then
                        ' The DLL path comes after the switches and is quoted so spaces in the
                        ' install path are kept, e.g. `/u /s "C:\Program
                        ' Files\X\Adchronopher.dll"`.
                        sCommand = "/u /s " + """" + sInstallPath + "\" + sFile + """"
                        oProcess.StartInfo.Arguments = sCommand
                        oProcess.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Hidden
                        oProcess.Start()
                        oProcess.WaitForExit()
                        swLog.WriteLine("RegSvr32 unregistered file " + sFile)
                    End If

                Catch ex
                    swLog.WriteLine("Issue unregistering via RegSvr32 " + ex.Message)
                End Try
            Next

            oProcess.Close()
        End If
    End Sub


    ''' <summary>
    ''' Main cleanup pass, run in a fixed order: policy and GAC assemblies, icons and menus, shared
    ''' data files and folders, installer caches, system32 and TEMP leftovers, and last the install
    ''' folder. Each delete is wrapped on its own, so one failure does not stop the pass.
    ''' </summary>
    Public Sub DeleteACTFolders()
        Dim sFiles() As String
        Dim sFoldersNeedDelete As String = ""
        Dim sTempFiles() As String
        Dim lastSeparator As Integer

        'ACT6 deletion if we need to
        If ((Me.bDelACT6 And Me.bAct6Exists)) Then
            ' For an ACT6 removal the last segment of `sInstallPath` is cut off, and the field
            ' itself is changed. For example, `C:\Apps\ACT\ACT6` becomes `C:\Apps\ACT`, and every
            ' later use in this run sees the parent folder.
            Me.sInstallPath = Me.sInstallPath.Trim
            lastSeparator = Me.sInstallPath.LastIndexOf("\")
            Me.sInstallPath = Me.sInstallPath.Substring(0, lastSeparator)
        End If

        'Delete files
        'files in policy folders
        If (Me.sVersionNumeric < 10.4) Then
            ' Publisher policy assemblies are only looked for when the recorded version is below
            ' 10.4.
            DeletePolicyFiles()
        End If

        'files under GAC
        DeleteGAC()

        DeleteIconsMenus()

        'files in ACT! folders
        lblProgress.Text = My.Resources.ProgressFolders
        ' DoEvents lets the label repaint before the long, blocking file work that follows.
        Application.DoEvents()

        Dim sInstallPathInstallFolder As String
        ' When the path holds the upper-case text "ACT FOR WINDOWS", the folder to remove is its
        ' parent. For example, `C:\PROGRAM FILES\ACT\ACT FOR WINDOWS` gives `C:\PROGRAM
        ' FILES\ACT`.
        If (sInstallPath.Contains("Act for Windows".ToUpper)) Then
            lastSeparator = sInstallPath.LastIndexOf("\")
            sInstallPathInstallFolder = sInstallPath.Substring(0, lastSeparator)
        Else
            sInstallPathInstallFolder = sInstallPath
        End If

        Dim sCommonAppData As String

        sCommonAppData = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData)

        swLog.WriteLine("Common AppData folder is " + sCommonAppData)
        Dim sFilesWithPath As String
        Dim sFilesToDelete As String
        Dim sWalk As String


        ' These two names are looked for as plain files directly under the common application data
        ' folder.
        sFiles = New System.String() {"ActSchedulerItems", "ScheduledItems"}

        For Each sWalk In sFiles
            sFilesToDelete = sWalk
            sFilesWithPath = Path.Combine(sCommonAppData, sFilesToDelete)
            If File.Exists(sFilesWithPath) Then
                Try
                    File.Delete(sFilesWithPath)
                    swLog.WriteLine("Deleting file " + sCommonAppData + "\" + sFilesToDelete)
                Catch ex As Exception
                    swLog.WriteLine("Error deleting " + sCommonAppData + "\" + sFilesToDelete + " " + ex.Message)
                End Try
            End If
        Next

        ' For a non-SAC install every listed vendor folder is removed whole. A SAC install keeps
        ' any subfolder of ACT whose path holds "Mobility".
        If (Not Me.bSAC) Then
            Dim sActFolders() As String = New System.String() {"\Best Software\ACT!", "\ACT!", "\DravaVio\ACT!", "\Sage Software SB, Inc", "\ACT"}

            'Delete ACT! folders
            For Each sFolders In sActFolders
                ' The leading backslash is trimmed because Path.Combine returns a rooted second
                ' argument unchanged. Without the trim, `\ACT` would be taken from the drive root
                ' rather than from the application data folder.
                sFoldersNeedDelete = Path.Combine(sCommonAppData, sFolders.TrimStart("\"c))
                If (Directory.Exists(sFoldersNeedDelete)) Then
                    Try
                        Directory.Delete(sFoldersNeedDelete, True)
                        swLog.WriteLine("Deleting folder " + sFoldersNeedDelete)
                    Catch ex As Exception
                        swLog.WriteLine("Error deleting folder " + sFoldersNeedDelete + " " + ex.Message)
                    End Try

                End If
            Next
        Else  'This is a SAC install.
            'we need to iterate and not delete the Mobility folder
            For Each sFolders In Directory.GetDirectories(Path.Combine(sCommonAppData, "ACT"))
                If (Not sFolders.Contains("Mobility")) Then
                    ' GetDirectories already returns full paths, so Path.Combine hands back
                    ' `sFolders` unchanged. The "Mobility" test is case-sensitive and checks the
                    ' whole path.
                    sFoldersNeedDelete = Path.Combine(sCommonAppData, sFolders)
                    If (Directory.Exists(sFoldersNeedDelete)) Then
                        Try
                            Directory.Delete(sFoldersNeedDelete, True)
                            swLog.WriteLine("Deleting folder " + sFoldersNeedDelete)
                        Catch ex As Exception
                            swLog.WriteLine("Error deleting folder " + sFoldersNeedDelete + " " + ex.Message)
                        End Try

                    End If

                End If
            Next
        End If

        'Delete the ApplicationHistory files
        sFolders = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData)
        swLog.WriteLine("Local AppData folder is " + sFolders)
        sFolders = sFolders + "\ApplicationHistory"
        If (Directory.Exists(sFolders)) Then
            ' DeleteFiles removes only files whose names begin with one of its known names; the
            ' folder itself stays.
            DeleteFiles(sFolders)
        End If

        'remove files in installshield folder
        'may be removed already... if OK exception will be ignored
        sFolders = Me.sProgramFiles
        Dim sISFolders As String = sFolders + "\InstallShield Installation Information"
        ' Each product code in `aGUIDs` maps to a braced folder, e.g. `...\InstallShield
        ' Installation Information\{guid}`.
        For Each sOneGUID In Me.aGUIDs
            sFolders = sISFolders + "\{" + sOneGUID + "}"
            If (Directory.Exists(sFolders)) Then
                Try
                    Directory.Delete(sFolders, True)
                    swLog.WriteLine("Deleting folder " + sFolders)
                Catch ex As Exception
                    swLog.WriteLine("Error deleting folder " + sFolders + " " + ex.Message)
                End Try
            End If
        Next

        'remove files in Windows Installer
        Dim sInstallerFolder As String = Me.sWindir + "\Installer"
        ' The same braced product-code folders are removed from the Windows Installer cache under
        ' `sWindir`.
        For Each sOneGUID In Me.aGUIDs
            sFolders = sInstallerFolder + "\{" + sOneGUID + "}"
            If (Directory.Exists(sFolders)) Then
                Try
                    Directory.Delete(sFolders, True)
                    swLog.WriteLine("Deleting folder " + sFolders)
                Catch ex As Exception
                    swLog.WriteLine("Error deleting folder " + sFolders + " " + ex.Message)
                End Try

            End If

        Next

        'files in system32
        Dim sFile As String
        sFiles = New System.String() {"Act7AB32.dll", "Act7Ext.dll", "Act9AB32.dll", "Act9Ext.dll"}
        sFolders = Me.sSystem32
        sFilesToDelete = String.Empty
        For Each sFile In sFiles
            Try
                sFilesToDelete = sFolders + "\" + sFile
                ' No existence check is made here. File.Delete does not throw for a missing file,
                ' so an absent file is still logged as deleted.
                File.Delete(sFilesToDelete)
                swLog.WriteLine("Deleting file " + sFilesToDelete)
            Catch ex As Exception
                swLog.WriteLine("Error deleting file " + sFilesToDelete + " " + ex.Message)
            End Try
        Next

        'temp installation files
        sTempFiles = New System.String() {"ActSystemCheck.exe", "InstallChecker.dll"}
        ' The TEMP environment variable is used here, and `sFolders` still holds it when the
        ' ActInst folder is built below.
        sFolders = Environment.GetEnvironmentVariable("TEMP")
        For Each sFile In sTempFiles
            Try
                sFilesToDelete = sFolders + "\" + sFile
                File.Delete(sFilesToDelete)
                swLog.WriteLine("Deleting file " + sFilesToDelete)
            Catch ex As Exception
                swLog.WriteLine("Error deleting file " + sFilesToDelete + " " + ex.Message)
            End Try
        Next

        'remove installation folders
        sFolders = sFolders + "\ActInst"
        If Directory.Exists(sFolders) Then
            Try
                Directory.Delete(sFolders, True)
                swLog.WriteLine("Deleting folder " + sFolders)
            Catch ex As Exception
                swLog.WriteLine("Error deleting folder " + sFolders + " " + ex.Message)
            End Try

        End If

        ' The install folder is removed last, after everything else that lives inside it has been
        ' handled.
        If Directory.Exists(sInstallPathInstallFolder) Then
            Try
                Directory.Delete(sInstallPathInstallFolder, True)
            Catch ex As UnauthorizedAccessException
                swLog.WriteLine("Unauthorized Access Exception deleting " + sInstallPathInstallFolder + ". Reboot needed.")
                ' Access denied usually means a file is still locked, so `bReboot` is set for the
                ' caller to act on. Other errors are only logged.
                Me.bReboot = True
            Catch ex2 As IOException
                swLog.WriteLine("IOException deleting " + sInstallPathInstallFolder + " " + ex2.Message)
            Catch ex2 As Exception
                swLog.WriteLine("Generic Exception deleting " + sInstallPathInstallFolder + " " + ex2.Message)
            End Try

        End If
        swLog.WriteLine("")
        ' A blank line separates this pass in the log, and Flush writes it out at once.
        swLog.Flush()

    End Sub


    ''' <summary>
    ''' Deletes the files directly inside `sPath` whose trimmed name starts with one of the listed
    ''' names. Prefix matching means `Act7.exe` also catches `Act7.exe.config`; subfolders are not
    ''' visited.
    ''' </summary>
    Public Sub DeleteFiles(ByVal sPath As String)
        Dim oFolderInfo As DirectoryInfo = New DirectoryInfo(sPath)
        Dim oFilesInfo() As FileInfo = oFolderInfo.GetFiles
        Dim oFile As FileInfo
        Dim sFileWalk As String
        Dim sFileDelete As String
        Dim sFilesName() As String = New System.String() {"ActSage.exe", "ActDiag.exe", "Act7.exe", "Act7Diag.exe", "Act8.exe",
                                                          "Act8Diag.exe", "ActEmail.exe", "Act.Scheduler.exe", "Act.Scheduler.UI.exe", "APL.exe",
                                                          "EmailConverter.exe", "regasm.exe", "InstallUtil.exe", "Act.Framework.Synchronization.Service", "GetWebEdt.exe",
                                                          "SecurityCmdLnApp", "SecurityApp.exe", "SQLHotFix818.exe", "ACT_APL.exe"}

        For Each oFile In oFilesInfo
            Dim sFileOnlyName As String = oFile.Name
            sFileDelete = String.Empty
            sFileOnlyName = sFileOnlyName.Trim

            For Each sFileWalk In sFilesName
                ' ActDiag.exe is kept unless an ACT6 removal was requested. The check skips every
                ' pattern for that file, including the prefix `ActDiag.exe`.
                If ((sFileOnlyName = "ActDiag.exe") And (Not Me.bDelACT6)) Then 'can't delete
                    Continue For
                End If
                If (sFileOnlyName.StartsWith(sFileWalk)) Then
                    Try
                        sFileDelete = sPath + "\" + sFileOnlyName
                        ' This guards against a built path equal to the folder path itself, so the
                        ' folder is never passed to File.Delete.
                        If (sFileDelete.CompareTo(sPath) <> 0) Then
                            File.Delete(sFileDelete)
                            swLog.WriteLine("Deleting file " + sFileDelete)
                        End If

                    Catch ex As Exception
                        swLog.WriteLine("Error deleting file " + sFileDelete + " " + ex.Message)

                    End Try

                End If
            Next
        Next
        swLog.WriteLine("")
        swLog.Flush()
    End Sub


    ''' <summary>
    ''' Removes publisher policy folders from the GAC, GAC_32 and GAC_MSIL folders under
    ''' `sWindir\Assembly`, and only when `bPolicy` is set. The process's current directory is saved
    ''' and restored around the work.
    ''' </summary>
    Private Sub DeletePolicyFiles()
        Dim sCurrentDirectory As String
        Dim sGACFolder As String
        Dim sOneGAC As String
        Dim ex As Exception

        sCurrentDirectory = Directory.GetCurrentDirectory()
        Dim sGACs() As String = New System.String() {"GAC", "GAC_32", "GAC_MSIL"}

        Dim sPolicyNames() As String = New System.String() {"policy.7.0.Act", "policy.7.0.Infragistics.Act", "policy.7.1.Act", "policy.7.1.Infragistics.Act",
                                                  "policy.7.2.Act", "policy.7.2.Infragistics.Act", "policy.7.3.Act", "policy.7.3.Infragistics.Act",
                                                  "policy.7.4.Act", "policy.7.4.Infragistics.Act", "policy.8.0.Act", "policy.8.0.Infragistics.Act",
                                                  "policy.8.1.Act", "policy.8.1.Infragistics.Act", "policy.8.2.Act", "policy.8.2.Infragistics.Act",
                                                  "policy.9.0.Act", "policy.9.0.Infragistics.Act", "policy.9.1.Act", "policy.9.1.Infragistics.Act",
                                                  "policy.10.0.Act", "policy.10.0.Infragistics.Act", "policy.10.1.Act", "policy.10.1.Infragistics.Act",
                                                  "policy.10.2.Act", "policy.10.2.Infragistics.Act", "policy.10.3.Act", "policy.10.3.Infragistics.Act"}

        If (Me.bPolicy) Then
            For Each sOneGAC In sGACs
                sGACFolder = sWindir + "\Assembly\" + sOneGAC

                Try
                    ' If a GAC folder cannot be entered, Exit For stops the whole GAC loop, so the
                    ' remaining GAC folders are not looked at either.
                    Directory.SetCurrentDirectory(sGACFolder)
                Catch ex
                    Exit For
                End Try

                Dim sDirectorys() As String = Directory.GetDirectories(sGACFolder)
                Dim sOneDirectory As String
                For Each sOneDirectory In sDirectorys
                    Dim sTemp As String
                    Dim sWalk As String
                    For Each sWalk In sPolicyNames

                        ' Cutting the GAC folder prefix leaves only the folder name. For example,
                        ' `C:\Windows\Assembly\GAC_MSIL\policy.8.0.Act.Framework` becomes
                        ' `policy.8.0.Act.Framework`, and that matches `policy.8.0.Act` without
                        ' regard to case.
                        sTemp = sOneDirectory.Replace((sGACFolder + Path.DirectorySeparatorChar), " ")

                        sTemp = sTemp.Trim

                        If (UCase(sTemp).StartsWith(UCase(sWalk))) Then

                            Try
                                System.IO.Directory.Delete(sOneDirectory, True)
                                swLog.WriteLine("Deleted " + sOneDirectory + " in " + sOneGAC + " GAC Folder")
                            Catch ex
                                swLog.WriteLine("Error deleting GAC " + sOneDirectory + " " + ex.Message)

                            End Try
                        End If
                    Next
                Next
            Next
        End If

        ' The working directory saved at the start is restored whether or not any GAC folder was
        ' processed.
        Directory.SetCurrentDirectory(sCurrentDirectory)
    End Sub


    ''' <summary>
    ''' Removes GAC folders whose full path contains one of the product assembly names, ignoring
    ''' case, in each of the three GAC folders. The current directory is saved first and restored at
    ''' the end.
    ''' </summary>
    Private Sub DeleteGAC()

        Dim sDirectorys() As String
        Dim sCurrentDirectory As String
        Dim sGACFolder As String
        Dim sOneDirectory As String
        Dim ex As Exception

        sCurrentDirectory = Directory.GetCurrentDirectory()
        Dim sGACs() As String = New System.String() {"GAC", "GAC_32", "GAC_MSIL"}
        Dim sOneGAC As String

        Dim sActNames() As String = New System.String() {"ActEmailConnectorMetaData", "Act.Application.Interop", "Act.CompositeExtensions",
                                                         "ActCustom", "Act.Data", "Act.Devices", "Act.Framework",
                                                         "Act.Office", "Act.Outlook", "Act.PluginFactory", "Act.Server", "Act.Shared",
                                                         "Act.UI", "actmigration", "ActOutlookAddin", "autocomplete", "Infragistics.Act"}
        Dim sWalk As String

        For Each sOneGAC In sGACs
            ' Versions below 15 look in the older `Assembly` GAC; version 15 and above look in the
            ' .NET 4 GAC under `Microsoft.NET\assembly`.
            If (sVersionNumeric < 15) Then
                sGACFolder = sWindir + "\Assembly\" + sOneGAC
            Else
                sGACFolder = sWindir + "\Microsoft.NET\assembly\" + sOneGAC

            End If

            If (Directory.Exists(sGACFolder)) Then
                Directory.SetCurrentDirectory(sGACFolder)
                sDirectorys = Directory.GetDirectories(sGACFolder)

                For Each sOneDirectory In sDirectorys
                    For Each sWalk In sActNames
                        ' The match is on the whole upper-cased path, so a name anywhere in the
                        ' path counts. For example, `...\GAC_MSIL\Act.Data.Common` matches
                        ' `Act.Data`.
                        If (UCase(sOneDirectory).Contains(UCase(sWalk))) Then

                            Try
                                System.IO.Directory.Delete(sOneDirectory, True)
                                swLog.WriteLine("Deleted " + sOneDirectory + " in " + sOneGAC + " GAC Folder")
                            Catch ex
                                swLog.WriteLine("Error deleting GAC " + sOneDirectory + " " + ex.Message)
                                ' After a failed delete the remaining names are still tried. After
                                ' a success, Exit For moves on to the next folder, so a folder is
                                ' deleted at most once.
                                Continue For
                            End Try
                            Exit For

                        End If

                    Next
                Next

                Array.Clear(sDirectorys, 0, sDirectorys.Length)

            End If
        Next
        Directory.SetCurrentDirectory(sCurrentDirectory)
    End Sub


    ''' <summary>
    ''' Reads the desktop, programs, startup and Quick Launch locations from the Shell Folders
    ''' registry keys of both the machine and the current user. In each location it then deletes,
    ''' for every name in `aNames`, either a folder of that name or a shortcut `&lt;name&gt;.lnk`.
    ''' </summary>
    Private Sub DeleteIconsMenus()
        Dim oReg As RegistryKey
        Dim sKey As String
        Dim sValue As String
        Dim sICONsMENUs(7) As String
        Dim sFileToDelete As String
        Dim ex As Exception

        lblProgress.Text = My.Resources.ProgressIcons
        Application.DoEvents()

        sKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

        'machine hive
        oReg = Registry.LocalMachine.OpenSubKey(sKey)
        sValue = "Common Desktop"

        ' OpenSubKey returns Nothing when the key is missing, and GetValue returns Nothing when
        ' the value is missing. CStr of Nothing gives Nothing, which the empty-string test below
        ' treats as blank.
        Dim sCommonDesktop As String = CStr(oReg.GetValue(sValue))
        oReg.Close()

        sKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

        'machine hive
        oReg = Registry.LocalMachine.OpenSubKey(sKey)
        sValue = "Common Programs"

        Dim sCommonPrograms As String = CStr(oReg.GetValue(sValue))
        oReg.Close()

        sKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

        'machine hive
        oReg = Registry.LocalMachine.OpenSubKey(sKey)
        sValue = "Common Startup"

        Dim sCommonStartup As String = CStr(oReg.GetValue(sValue))
        oReg.Close()

        sKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

        'User Hive
        oReg = Registry.CurrentUser.OpenSubKey(sKey)
        sValue = "Desktop"

        Dim sUserDesktop As String = CStr(oReg.GetValue(sValue))
        oReg.Close()


        sKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

        'User Hive
        oReg = Registry.CurrentUser.OpenSubKey(sKey)
        sValue = "Programs"

        Dim sUserPrograms As String = CStr(oReg.GetValue(sValue))
        oReg.Close()

        sKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

        'User Hive
        oReg = Registry.CurrentUser.OpenSubKey(sKey)
        sValue = "Startup"

        Dim sUserStartup As String = CStr(oReg.GetValue(sValue))
        oReg.Close()

        sKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"

        'User Hive
        oReg = Registry.CurrentUser.OpenSubKey(sKey)
        sValue = "AppData"

        Dim sQuickLaunch As String = CStr(oReg.GetValue(sValue))
        ' Quick Launch has no entry of its own here, so it is built from the user's AppData folder
        ' plus the fixed Internet Explorer subpath.
        sQuickLaunch = sQuickLaunch + "\Microsoft\Internet Explorer\Quick Launch"

        oReg.Close()

        'common desktop
        sICONsMENUs(0) = sCommonDesktop
        'common programs
        sICONsMENUs(1) = sCommonPrograms

        'quick launch IE7
        sICONsMENUs(2) = sQuickLaunch
        'user desktop

        sICONsMENUs(3) = sUserDesktop
        'user programs

        sICONsMENUs(4) = sUserPrograms
        'user startup
        sICONsMENUs(5) = sUserStartup
        'common startup

        sICONsMENUs(6) = sCommonStartup

        ' The array holds eight slots but only seven are filled. In Visual Basic, a Nothing string
        ' equals "", so the unused slot and any unread location are skipped by the test below.
        For Each sKey In sICONsMENUs
            If (sKey <> "") Then
                For Each sValue In Me.aNames
                    ' The plain "ACT!" name is only removed when an ACT6 removal was requested,
                    ' because other versions can share it.
                    If (Not Me.bDelACT6 And sValue = "ACT!") Then
                        Continue For
                    End If
                    sFileToDelete = sKey + "\" + sValue
                    ' A folder with the name wins over a shortcut. For example, a program-menu
                    ' folder `...\Programs\<name>` is removed whole, and `<name>.lnk` is only
                    ' tried when no such folder exists. A folder that is removed is not logged;
                    ' only failures are.
                    If (Directory.Exists(sFileToDelete)) Then
                        Try
                            Directory.Delete(sFileToDelete, True)
                        Catch ex
                            swLog.WriteLine("Error deleting  " + sFileToDelete + " " + ex.Message)
                        End Try

                    ElseIf (File.Exists(sFileToDelete + ".lnk")) Then
                        Try
                            File.Delete(sFileToDelete + ".lnk")
                            swLog.WriteLine("Deleting file " + sFileToDelete + ".lnk")
                        Catch ex
                            swLog.WriteLine("Error deleting " + sFileToDelete + ".lnk " + ex.Message)
                        End Try
                    End If
                Next
            End If

        Next
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

End Class
