' Gathers facts about the machine and the installed application into shared form fields, runs the
' pre-uninstall checks and then drives the uninstall itself. GatherInfo and GetOSInfo fill the
' path, architecture and install-type fields from WMI and the registry. GetVersionNumber,
' ValidateProduct and CheckProductGUID read further registry values, and choose the Wow6432Node
' path from sArchitecture, so GatherInfo must run first. The administrator, running-program and
' path checks end the whole process with End when the user cancels. Every method writes to the
' shared swLog writer, so CreateLogFile must run before any of them and CloseLogFile only at the
' end.
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Management
Imports System.Security.Principal
Imports System.Configuration
Imports System.Globalization
Imports BruteForceUninstaller.Act.Shared

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Manual Uninstaller"

    ''' <summary>
    ''' The process ends with End when the current Windows identity is not in the built-in
    ''' Administrators role or the role check throws. Only the administrator path sets bIsAdmin,
    ''' flushes the log and restores the cursor.
    ''' </summary>
    Public Sub CheckForAdmin()
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim currentIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim winPrincipal As WindowsPrincipal = New WindowsPrincipal(currentIdentity)
            Dim bAdmin As Boolean = winPrincipal.IsInRole(WindowsBuiltInRole.Administrator)
            If bAdmin Then
                bIsAdmin = True
                swLog.WriteLine("User is an Administrator")
            Else
                MsgBox(My.Resources.Resources.Admin_Warning & vbLf & My.Resources.Resources.Close, , My.Resources.Resources.Admin_Title)
                swLog.WriteLine("User is NOT an Administrator. Closing the application.")
                End
            End If
        Catch ex As Security.SecurityException
            MsgBox(My.Resources.Resources.ErrorMsg & vbLf & vbLf & ex.Message, MsgBoxStyle.Critical, My.Resources.Resources.SecurityErrorTitle)
            End
        Catch ex As Exception
            MsgBox(My.Resources.Resources.ErrorMsg & vbLf & vbLf & ex.Message, MsgBoxStyle.Critical, My.Resources.Resources.SecurityErrorTitle)
            End
        End Try
        swLog.Flush()
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Maps the major.minor string in sVersion to the process name to look for. For example "8.1"
    ''' picks the second name, and anything unlisted, including an empty sVersion, falls to the last
    ''' one. sVersion must already be cut down by GetVersionNumber, since a full "8.1.x.y" string
    ''' matches no case.
    ''' </summary>
    Public Sub CheckForOpenACT()
        Cursor.Current = Cursors.WaitCursor
        Dim sProcessName As String
        Select Case sVersion
            Case "7.0", "7.1", "7.2", "7.3", "7.4"
                sProcessName = "Act7"
            Case "8.0", "8.1", "8.2"
                sProcessName = "Act8"
            Case Else
                sProcessName = "ActSage"    'version 9 and higher
        End Select
        ' GetProcessesByName matches the name without the .exe extension, so any running instance
        ' counts.
        Dim prog() As Process = Process.GetProcessesByName(sProcessName)
        If prog.Length > 0 Then
            swLog.WriteLine("ACT is open.")
            Dim msgboxResult As MsgBoxResult = MsgBox(My.Resources.Resources.Act_Open & vbLf & My.Resources.Resources.Close_OK, MsgBoxStyle.OkCancel, My.Resources.Resources.Act_Title)
            ' Choosing OK runs the check again, so the loop only ends
            ' when the program is closed or the user cancels.
            If msgboxResult = MsgBoxResult.Cancel Then
                swLog.WriteLine("Per user request, Act is open and uninstall is being canceled.")
                End
            Else
                ' Each OK adds one recursive call, so the stack grows by one frame per retry.
                CheckForOpenACT()
            End If
            swLog.Flush()
            Cursor.Current = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Reads ProductID from the install key and only logs it and warns; no shared field is changed.
    ''' </summary>
    Private Sub ValidateProduct()
        Dim oKey As RegistryKey
        Dim sKeyValue As String
        Dim sProductID As String = String.Empty
        Dim sKeyPath As String
        If sArchitecture = "64-bit" Then
            sKeyPath = "Software\Wow6432Node\ACT\Install"
        Else
            sKeyPath = "Software\ACT\Install"
        End If
        Dim errMsg As String
        Try
            oKey = Registry.LocalMachine.OpenSubKey(sKeyPath, True)
            If oKey IsNot Nothing Then
                sKeyValue = "ProductID"
                ' GetValue returns Nothing when the value is missing, and VB string comparison
                ' treats Nothing as equal to "", so the check below skips both cases.
                sProductID = oKey.GetValue(sKeyValue)
                oKey.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Issue accessing Registry for ProductID " & ex.Message)
        End Try
        If Not sProductID = "" Then
            swLog.WriteLine("ACT! product is " & sProductID)
            ' IndexOf returns 0 when the ID starts with "Web" and -1 when it is absent, so the
            ' warning shows only when "Web" appears after the first character: "ProWeb" gives 3.
            If sProductID.IndexOf("Web") > 0 Then
                errMsg = My.Resources.Resources.WebProduct
                MsgBox(errMsg, MsgBoxStyle.Information, My.Resources.Resources.WebTitle)
                swLog.WriteLine("Web Warning")
            End If
            swLog.WriteLine("")
            swLog.Flush()
        End If
    End Sub

    ''' <summary>
    ''' Reads the last applied update version into the shared sVersion, cuts it to major.minor and
    ''' stores its number in sVersionNumeric.
    ''' </summary>
    Private Sub GetVersionNumber()
        Dim oKey As RegistryKey
        Dim sKeyPath As String
        Dim sKeyValue As String
        If sArchitecture = "64-bit" Then
            sKeyPath = "Software\Wow6432Node\ACT\Act7Updater"
        Else
            sKeyPath = "Software\ACT\Act7Updater"
        End If
        Dim iVersionPointPosition As Integer
        Try
            oKey = Registry.LocalMachine.OpenSubKey(sKeyPath, True)
            If oKey IsNot Nothing Then
                sKeyValue = "LastAppliedUpdateVersion"
                sVersion = oKey.GetValue(sKeyValue)
                oKey.Close()
                swLog.WriteLine("Installed version is " & sVersion)
            End If
        Catch ex As Exception
            swLog.WriteLine("Issue accessing Registry for Version " & ex.Message)
        End Try
        If Not sVersion = String.Empty Then
            iVersionPointPosition = sVersion.IndexOf(".", 3)
            sVersion = sVersion.Substring(0, iVersionPointPosition)
            swLog.WriteLine("Sub Version is " & sVersion)
        End If
        ' InvariantCulture makes "9.1" parse as 9.1 even where the user's culture uses a comma as
        ' the decimal separator.
        sVersionNumeric = Convert.ToDouble(sVersion, CultureInfo.InvariantCulture)
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' bPolicy becomes False only for the two GUIDs compared below. It is True for any other value,
    ''' including the empty string left when the key or value is missing.
    ''' </summary>
    Private Sub CheckProductGUID()
        Dim oKey As RegistryKey
        Dim sKeyValue As String
        Dim sProductGUID As String = String.Empty
        Dim sKeyPath As String
        If sArchitecture = "64-bit" Then
            sKeyPath = "Software\Wow6432Node\ACT\Install"
        Else
            sKeyPath = "Software\ACT\Install"
        End If
        Try
            oKey = Registry.LocalMachine.OpenSubKey(sKeyPath, True)
            If oKey IsNot Nothing Then
                sKeyValue = "ProdGUID"
                ' The default argument gives String.Empty instead of Nothing, so the Equals calls
                ' below always have an instance.
                sProductGUID = oKey.GetValue(sKeyValue, String.Empty)
                oKey.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Issue accessing Registry for ProdGUID " & ex.Message)
        End Try
        swLog.WriteLine("ACT! product GUID is " & sProductGUID)
        If sProductGUID.Equals("{6BB3E846-A884-44A9-93C3-10120F998D99}") Or sProductGUID.Equals("{B7E33CC0-8709-47DA-A143-FD85A79308CD}") Then
            bPolicy = False
        Else
            bPolicy = True
        End If
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    Public Sub CheckForOpenMicrosoft()
        Cursor.Current = Cursors.WaitCursor
        Dim arrProgName As String() = New String(3) {}
        arrProgName(0) = "OUTLOOK"
        arrProgName(1) = "Word"
        arrProgName(2) = "Winword"
        arrProgName(3) = "Excel"
        Dim sProgName As String
        Dim bMicrosoftOpen As Boolean
        ' Exit For stops at the first name with a running process, since one is enough to prompt
        ' the user.
        For Each sProgName In arrProgName
            Dim prog() As Process = Process.GetProcessesByName(sProgName)
            If prog.Length > 0 Then
                bMicrosoftOpen = True
                Exit For
            End If
        Next
        If bMicrosoftOpen Then
            swLog.WriteLine("Found an open Microsoft process.")
            Dim msgboxResult As MsgBoxResult = MsgBox(My.Resources.Resources.Microsoft_Open, MsgBoxStyle.OkCancel, My.Resources.Resources.Microsoft_Title)
            ' OK repeats the check until no listed program is running.
            If msgboxResult = MsgBoxResult.Cancel Then
                swLog.WriteLine("Per user request, a Microsoft process is open and uninstall is being cancelled.")
                End
            Else
                ' OK repeats the whole scan recursively, one stack frame per retry.
                CheckForOpenMicrosoft()
            End If
            swLog.Flush()
            Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Takes the language from the installedLanguage app setting and falls back to the current
    ''' culture name, such as "de-DE". For any language other than en-US it copies that language's
    ''' folder into the install path.
    ''' </summary>
    Public Sub CheckForLanguage()
        Try
            sLanguage = ConfigurationManager.AppSettings.Get("installedLanguage")
            If String.IsNullOrEmpty(sLanguage) Then
                sLanguage = CultureInfo.CurrentCulture.Name
            End If
        Catch ex As Exception
            If String.IsNullOrEmpty(sLanguage) Then
                sLanguage = CultureInfo.CurrentCulture.Name
            End If
        End Try

        swLog.WriteLine("Language is " & sLanguage)

        If sLanguage.ToUpper.CompareTo("EN-US") <> 0 Then
            ' This relative path resolves against the current working directory, so the language
            ' folder must sit there.
            If Directory.Exists(sLanguage) = True Then
                ' No separator is added: sInstallPath "C:\App\" with "de-DE" gives "C:\App\de-DE".
                If Directory.Exists(sInstallPath & sLanguage) = False Then
                    Directory.CreateDirectory(sInstallPath & sLanguage)
                End If
                Dim sFile As String
                Dim filelist As String() = Directory.GetFiles(sLanguage)
                For Each sFile In filelist
                    ' GetFiles keeps the relative folder prefix, e.g. "de-DE\Res.dll", so
                    ' appending it to sInstallPath places the copy inside the language subfolder.
                    ' True overwrites existing files.
                    File.Copy(sFile, sInstallPath & sFile, True)
                    swLog.WriteLine("Copied " & sInstallPath & sFile)
                Next
            Else
                swLog.WriteLine("Didn't find the language directory for " & sLanguage)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets bSAC only when the sync service executable exists in sInstallPath and never sets it
    ''' back to False. sInstallPath must be known before the call.
    ''' </summary>
    Private Sub CheckForSAC()
        If File.Exists(System.IO.Path.Combine(sInstallPath, "MobilitySyncService.exe")) Then
            bSAC = True
            swLog.WriteLine("SAC Exists.")
        End If
    End Sub

    ''' <summary>
    ''' Must run once per session, because each call on a 64-bit system appends " (x86)" to
    ''' sProgramFiles again. It resets the version-6 flags, loads OS paths through GetOSInfo, then
    ''' sets sArchitecture, which every later registry path choice depends on.
    ''' </summary>
    Public Sub GatherInfo()
        Cursor.Current = Cursors.WaitCursor
        bDelACT6 = True
        bAct6Exists = False
        bFromMenu = False

        GetOSInfo()

        If Utilities.Env.Is64BitOperatingSystem = True Then
            sArchitecture = "64-bit"
        Else
            sArchitecture = "32-bit"
        End If

        If sArchitecture = "64-bit" Then
            sProgramFiles &= " (x86)"
        End If

        Dim oKey As RegistryKey
        Dim sKeyValue As String
        Dim sKeyPath As String

        If sArchitecture = "64-bit" Then
            sKeyPath = "Software\Wow6432Node\ACT\Install"
        Else
            sKeyPath = "Software\ACT\Install"
        End If


        Try
            oKey = Registry.LocalMachine.OpenSubKey(sKeyPath)
            If oKey IsNot Nothing Then
                sKeyValue = "Type"
                ' A missing Type value makes GetValue return Nothing, so ToString throws; the
                ' Catch logs this and sInstallType stays unchanged. A "Workgroup" value in any
                ' case is stored as "Premium".
                sInstallType = oKey.GetValue(sKeyValue).ToString()
                If UCase(sInstallType).CompareTo(UCase("Workgroup")) = 0 Then
                    sInstallType = "Premium"
                End If
                oKey.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access ClassesRoot Hive for Software\ACT\Install" & vbCrLf & ex.Message)
        End Try

        Try
            ' Reopening the key in its own Try lets InstallPath still be read when reading Type
            ' failed.
            oKey = Registry.LocalMachine.OpenSubKey(sKeyPath)
            If oKey IsNot Nothing Then
                sKeyValue = "InstallPath"
                sInstallPath = oKey.GetValue(sKeyValue).ToString()
                oKey.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access ClassesRoot Hive for Software\ACT\Install" & vbCrLf & ex.Message)
        End Try

        'look for ACT6
        Try
            ' Only the key's presence matters here. bAct6Exists is later combined with cbACT6 in
            ' CheckTextValues to set bDelACT6.
            oKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Symantec\ACT!\6.0")
            If Not oKey Is Nothing Then
                bAct6Exists = True
                oKey.Close()
                swLog.WriteLine("ACT6 found.")
            Else
                swLog.WriteLine("bAct6Exists is " & bAct6Exists.ToString)
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access ClassesRoot Hive for SOFTWARE\Symantec\ACT!\6.0" & vbCrLf & ex.Message)
        End Try

        swLog.WriteLine("")
        swLog.Flush()
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Queries Win32_OperatingSystem and copies the system directory, Windows directory and system
    ''' drive into shared fields. Each property has its own Try, so one failure doesn't block the
    ''' others. If several objects are returned, the last one's values win.
    ''' </summary>
    Public Sub GetOSInfo()
        Dim objOS As ManagementObjectSearcher = New ManagementObjectSearcher("Select * from Win32_OperatingSystem")
        Dim objPhysicalDisk As ManagementObjectSearcher
        Dim colOSItems As ManagementObjectCollection
        Dim ObjOSItem As ManagementObject
        colOSItems = objOS.Get
        For Each ObjOSItem In colOSItems
            Try
                sSystem32 = ObjOSItem.Item("SystemDirectory").ToString
            Catch ex As Exception
                swLog.WriteLine("Issue accessing ManagementObject for SystemDirectory " & ex.Message)
            End Try
            Try
                sWindir = ObjOSItem.Item("WindowsDirectory").ToString
            Catch ex As Exception
                swLog.WriteLine("Issue accessing ManagementObject for WindowsDirectory " & ex.Message)
            End Try
            Try
                sRootDrive = ObjOSItem.Item("SystemDrive").ToString
            Catch ex As Exception
                swLog.WriteLine("Issue accessing ManagementObject for SystemDrive " & ex.Message)
            End Try
        Next
        'Win32_LogicalDisk() is where "Caption", or the drive information, is derived from.
        objPhysicalDisk = New ManagementObjectSearcher("Select * from  Win32_LogicalDisk")
        ' colOSItems is refilled from objOS.Get, so each item here is an operating system object
        ' and sOSType receives its Caption.
        colOSItems = objOS.Get
        Dim objLogicalDisk As ManagementObject
        For Each objLogicalDisk In colOSItems
            Try
                sOSType = objLogicalDisk.Item("Caption").ToString
            Catch ex As Exception
                swLog.WriteLine("Issue accessing ManagementObject for Caption (OS type) " & ex.Message)
            End Try
        Next
        swLog.WriteLine("System32 is " & sSystem32)
        swLog.WriteLine("Windows Directory is " & sWindir)
        swLog.WriteLine("Root Drive is " & sRootDrive)
        swLog.WriteLine("OS is " & sOSType)
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' Runs the uninstall in a fixed order: validate the input, kill running processes, unregister
    ''' components, delete files and registry data, then queue the batch file when bReboot is set.
    ''' Processes are killed first because files they hold open could not be removed.
    ''' </summary>
    Private Sub btnUninstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUninstall.Click
        lblProgress.Text = My.Resources.Resources.ProgressBegin
        ' DoEvents lets the label repaint, since the long steps below run on the UI thread.
        Application.DoEvents()
        Cursor.Current = Cursors.WaitCursor

        Dim sCheckTextboxes As String = CheckTextValues()

        ' CheckTextValues reports through the strings "True" and "False". "False" means the user
        ' must change the path, so nothing is removed.
        If sCheckTextboxes = "False" Then
            Exit Sub
        End If

        TurnOffServices()
        lblProgress.Text = My.Resources.Resources.UnRegister
        Application.DoEvents()

        UninstallNativeImages()
        UnRegisterACTEmail()
        RegAsmUninstall()
        RegSrvUninstall()
        lblProgress.Text = My.Resources.Resources.UnRegisterEnd
        Application.DoEvents()

        DeleteACTFolders()
        If cbDemo.Checked Then DeleteDemo()
        CleanACTRegistry()
        DeletePersonalData()
        DeleteWebHelp()

        If bReboot Then WriteBatchFile()

        lblProgress.Text = My.Resources.Resources.ProgressEnd
        Application.DoEvents()
        Cursor.Current = Cursors.Default

        ' The log is closed before the closing dialog, so nothing after this point may write to
        ' swLog.
        CloseLogFile()

        Dim closingForm As New closingForm
        closingForm.ShowDialog(Me)
        closingForm.Dispose()
        Close()
    End Sub

    Public Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        CloseLogFile()
        Close()
    End Sub

    ''' <summary>
    ''' Copies the typed install path, with trailing backslashes removed, into sInstallPath. It
    ''' refuses system folders and drive roots and sets bDelACT6 from the checkbox. An empty text
    ''' box keeps the path read from the registry.
    ''' </summary>
    Public Function CheckTextValues() As String
        swLog.WriteLine("")
        swLog.WriteLine("User verified the readme.")
        lblProgress.Text = My.Resources.Resources.ProgressWait
        Application.DoEvents()
        Dim sFormState As String = "True"

        If tbInstallPath.Text <> "" Then
            sInstallPath = tbInstallPath.Text
            sInstallPath = sInstallPath.TrimEnd("\"c)
        End If

        ' The raw text box value is checked, so an empty box passes because CheckSystemPaths
        ' ignores empty paths.
        Dim bCheckSysPaths As Boolean = CheckSystemPaths(tbInstallPath.Text)
        Dim msgboxResult As MsgBoxResult
        If bCheckSysPaths = True Then
            msgboxResult = MsgBox(My.Resources.Resources.ChosenPath & sInstallPath & My.Resources.Resources.OSDir & vbLf & vbLf & My.Resources.Resources.ChangeDir & My.Resources.Resources.Close_OK, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical, My.Resources.Resources.SystemTitle)
            If msgboxResult = MsgBoxResult.Cancel Then
                End
            Else
                ' OK returns "False" so the user can change the path; Cancel ends the program.
                sFormState = "False"
                Return sFormState
            End If
        End If

        ' bDelACT6 is False only when version 6 exists and cbACT6 is checked. Every other
        ' combination deletes it, so the box works as a keep option.
        If bAct6Exists = True And cbACT6.Checked = True Then
            bDelACT6 = False
            swLog.WriteLine("Delete Act6 is " & Convert.ToString(bDelACT6))
        ElseIf bAct6Exists = True And cbACT6.Checked = False Then
            bDelACT6 = True
            swLog.WriteLine("Delete Act6 is " & Convert.ToString(bDelACT6))
        Else
            bDelACT6 = True
        End If

        swLog.WriteLine("")
        swLog.Flush()
        Return sFormState
    End Function

    ''' <summary>
    ''' Returns True when the path equals the Windows, desktop, Program Files or personal folder, or
    ''' a drive root, ignoring case and trailing backslashes. For example "c:\" trims to "c:", which
    ''' matches "C:\" from GetLogicalDrives after the same trim.
    ''' </summary>
    Public Function CheckSystemPaths(ByVal path As String) As Boolean
        Dim sEntry As String
        Dim bSysPath As Boolean = False
        path = path.TrimEnd("\"c)

        If path <> "" Then
            If UCase(path).Equals(UCase(sWindir)) Or UCase(path).Equals(UCase(sDesktopDir)) Or UCase(path).Equals(UCase(sProgramFiles)) Or UCase(path).Equals(UCase(sPersonalFolder)) Then
                lblProgress.Text = My.Resources.Resources.ProgressPath
                Application.DoEvents()
                bSysPath = True
            End If
            Dim sDriveList As String()
            sDriveList = Environment.GetLogicalDrives
            For Each sEntry In sDriveList
                sEntry = sEntry.TrimEnd("\"c)
                If UCase(path).CompareTo(UCase(sEntry)) = 0 Then
                    lblProgress.Text = My.Resources.Resources.ProgressPath
                    Application.DoEvents()
                    bSysPath = True
                End If
            Next
        End If
        Return bSysPath
    End Function

    Public Sub TurnOffServices()
        lblProgress.Text = My.Resources.Resources.ProgressService
        Application.DoEvents()
        TurnOffACT()
    End Sub

    ''' <summary>
    ''' Makes three passes over one snapshot of processes. It kills names that start, after
    ''' upper-casing, with either of the two dotted prefixes, then the two sync service processes,
    ''' so their files are no longer held open.
    ''' </summary>
    Public Sub TurnOffACT()
        Dim i As Integer
        Dim allRunningProcess As Process() = Process.GetProcesses()
        For i = 0 To allRunningProcess.Length - 1
            If UCase(allRunningProcess(i).ProcessName).StartsWith("ACT.") Then
                allRunningProcess(i).Kill()
            End If
        Next
        For i = 0 To allRunningProcess.Length - 1
            If UCase(allRunningProcess(i).ProcessName).StartsWith("SAGE.") Then
                allRunningProcess(i).Kill()
            End If
        Next
        For i = 0 To allRunningProcess.Length - 1
            If UCase(allRunningProcess(i).ProcessName).Equals("MOBILITYSYNCSERVICE") Or UCase(allRunningProcess(i).ProcessName).Equals("MOBILITYSYNCMANAGER") Then
                allRunningProcess(i).Kill()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes a batch file into the personal folder to delete plugin files that may still be
    ''' locked. It registers the file under the machine RunOnce key, which Windows runs once at the
    ''' next logon. The batch deletes itself as its last command.
    ''' </summary>
    Public Sub WriteBatchFile()
        Dim sBatchFile As String = sPersonalFolder & "\UninstallerBatch.bat"
        Dim sw As New StreamWriter(sBatchFile)
        sw.WriteLine("REM This is the uninstaller for locked files")
        sw.WriteLine("REM -------------------")
        ' Three cd .. lines move up from the start folder; the del and rmdir lines use full quoted
        ' paths, so they don't depend on it.
        sw.WriteLine("cd ..")
        sw.WriteLine("cd ..")
        sw.WriteLine("cd ..")

        sw.WriteLine("del /f /q """ + sInstallPath & "\Plugins\Act.UI.InternetExplorer.Plugins.AttachFile.dll""")
        ' The interop file has another name only when sVersion is exactly "9.1".
        If sVersion = "9.1" Then
            sw.WriteLine("del /f /q """ + sInstallPath & "\Plugins\Act.Interop.SHDocVw.dll""")
        Else
            sw.WriteLine("del /f /q """ + sInstallPath & "\Plugins\Interop.SHDocVw.dll""")
        End If
        sw.WriteLine("rmdir /s /q """ + sInstallPath & "\Plugins""")
        sw.WriteLine("del """ & sBatchFile & """")
        sw.Flush()
        sw.Close()
        ' PadLeft and PadRight each add one quote, so a space in the path doesn't split the
        ' RunOnce command: a 30-character path becomes 32 characters with a quote at each end.
        Dim iLength As Integer = sBatchFile.Length
        sBatchFile = sBatchFile.PadLeft(iLength + 1, CChar(""""))
        sBatchFile = sBatchFile.PadRight(iLength + 2, CChar(""""))
        Dim sValueName As String
        Dim sKeyPath As String = "Software\Microsoft\Windows\CurrentVersion\RunOnce"
        Dim oKey As RegistryKey
        Try
            oKey = Registry.LocalMachine.OpenSubKey(sKeyPath, True)
            If oKey IsNot Nothing Then
                sValueName = "Uninstaller"
                oKey.SetValue(sValueName, sBatchFile)
            End If
            oKey.Close()
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & sKeyPath & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Must run before any other method here, since they all write to swLog. An older log in the
    ''' personal folder is deleted, so each run starts a new file.
    ''' </summary>
    Public Sub CreateLogFile()
        sTempFolder = sPersonalFolder
        sLogFile = sTempFolder & "\ACT_Uninstaller_LogFile.txt"
        If File.Exists(sLogFile) Then
            File.Delete(sLogFile)
        End If
        swLog = File.CreateText(sLogFile)
        swLog.WriteLine("This is the Manual Uninstaller for ACT for Windows")
        swLog.WriteLine("")
        swLog.WriteLine("MachineName: {0}", Environment.MachineName)
        swLog.WriteLine(Convert.ToString(Today))
        swLog.WriteLine("")
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' Writes a closing banner, flushes and closes swLog; after this no method may write to it.
    ''' </summary>
    Public Sub CloseLogFile()
        Try
            swLog.WriteLine("")
            swLog.WriteLine("Uninstaller completed")
            swLog.WriteLine("*********************")
            swLog.WriteLine("")
            swLog.Flush()
            swLog.Close()
        Catch ex As Exception
            swLog.WriteLine("Issue closing log file " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Returns True only when the current user's key holds a ShowDisclaimer value equal to "False",
    ''' compared case-sensitively. A missing key or value, or any other text, falls through to the
    ''' function's default result, False.
    ''' </summary>
    Private Function CheckForDisclaimer() As Boolean
        Dim sKey As String
        Dim oKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Act\ACT!Uninstaller")

        If oKey IsNot Nothing Then
            sKey = CType(oKey.GetValue("ShowDisclaimer"), String)
            oKey.Close()

            If String.Compare(sKey, "False") = 0 Then
                Return True
            End If
        End If
    End Function


#End Region

End Class
