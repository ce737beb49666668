' Removes the product's leftover registry entries from the local machine, classes root and current
' user hives, and also drives the main form's menu dialogs, path controls, captions and
' single-instance check. Each cleanup pass opens a key writable only to see whether it exists,
' closes it, then deletes the whole tree, writing each deletion or error to swLog and flushing at
' the end of the pass. CleanACTClasses runs CleanACT_Assemblies before its own Products scan, and
' CleanACTCurrentUser starts with CleanAddIns. Most deletions sit in their own Try, so one failing
' key is logged and the loop carries on with the next.
Imports System.IO
Imports Microsoft.Win32

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub CleanACT_Key()
        Dim oReg As RegistryKey
        Dim sReg As String
        Dim aKeys() As String
        Dim sKey As String

        ' Only these named children are removed in this pass; the parent key and any other
        ' children stay in place.
        aKeys = {"Act7Updater", "Install", "OutlookHistoryService", "NTSyncService", "ACTSysCheck", "SageSQLInfo", "Act_Mobile_Live"}

        ' On a 64-bit system the 32-bit registry view lives under Wow6432Node, so the path follows
        ' sArchitecture; any value other than exactly "64-bit" selects the plain Software path.
        If sArchitecture = "64-bit" Then
            sReg = "Software\Wow6432Node\ACT"
        Else
            sReg = "Software\ACT"
        End If
        Try
            'remove HKLM\Software\ACT 
            oReg = Registry.LocalMachine.OpenSubKey(sReg, True)
            ' Opening writable and closing at once serves as an existence check, and the open also
            ' fails early if the process lacks write rights to the hive.
            If Not (oReg Is Nothing) Then
                oReg.Close()
                For Each sKey In aKeys
                    oReg = Registry.LocalMachine.OpenSubKey(sReg & "\" & sKey, True)
                    If Not (oReg Is Nothing) Then
                        oReg.Close()
                        Try
                            ' DeleteSubKeyTree throws when the key is absent, which is why each
                            ' child is probed first; the inner Try lets the loop go on to the next
                            ' child after a failure.
                            Registry.LocalMachine.DeleteSubKeyTree(sReg & "\" & sKey)
                            swLog.WriteLine("Deleting Local Machine Registry key " & sReg & "\" & sKey)
                        Catch ex As Exception
                            swLog.WriteLine("Error deleting Registry for  " & sReg & "\" & sKey & " " & ex.Message)
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & sReg & vbNewLine & ex.Message)
        End Try

        ' This second key has its own Try, so a failure in the first block cannot stop it from
        ' being removed.
        If sArchitecture = "64-bit" Then
            sReg = "Software\Wow6432Node\SageSQLInfo"
        Else
            sReg = "Software\SageSQLInfo"
        End If
        Try
            oReg = Registry.LocalMachine.OpenSubKey(sReg, True)
            If Not (oReg Is Nothing) Then
                oReg.Close()
                Registry.LocalMachine.DeleteSubKeyTree(sReg)
                swLog.WriteLine("Deleting Local Machine Registry key " & sReg)
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & sReg & vbNewLine & ex.Message)
        End Try
        swLog.WriteLine("")
        ' Flushing after each pass gets the log lines onto disk even if a later pass ends the
        ' program.
        swLog.Flush()

    End Sub

    ''' <summary>
    ''' Two passes: subkeys of Installer\Assemblies whose names embed the install path, then values
    ''' under Installer\Assemblies\Global whose names start with one of the listed prefixes.
    ''' </summary>
    Public Sub CleanACT_Assemblies(ByVal sKey As String)

        Dim oReg As RegistryKey
        Dim oReg2 As RegistryKey
        Dim sReg As String
        Dim aKeys() As String
        Dim sActPath As String
        Dim aReg() As String
        Dim sValue As String
        Dim sSearch As String

        aKeys = {"ActEmailConnectorMetaData", _
                 "Act.Application.Interop", _
                 "Act.CompositeExtensions", _
                 "Act.Data", _
                 "Act.Devices", _
                 "Act.Framework", _
                 "Act.Outlook", _
                 "Act.PluginFactory", _
                 "Act.Shared", _
                 "Act.UI", _
                 "actmigration", _
                 "ActOutlookAddin", _
                 "autocomplete", _
                 "Infragistics.Act"}

        sReg = "Installer\Assemblies"
        Try
            oReg = Registry.ClassesRoot.OpenSubKey(sReg, True)
            ' Registry key names cannot contain a backslash, so path separators are swapped for
            ' pipes to match how the subkey names are written, e.g. C:\Programs\X becomes
            ' C:|Programs|X.
            sActPath = Me.sInstallPath.Replace("\", "|")
            If Not (oReg Is Nothing) Then
                aReg = oReg.GetSubKeyNames

                ' aReg is an array taken before the loop, so deleting subkeys while iterating does
                ' not change the list being walked.
                For Each sValue In aReg
                    ' Both sides are upper-cased, so the match ignores case; a subkey matches when
                    ' the converted path appears anywhere in its name.
                    If UCase(sValue).Contains(UCase(sActPath)) Then
                        Try
                            oReg2 = Registry.ClassesRoot.OpenSubKey(sReg & "\" & sValue, True)
                            If Not (oReg2 Is Nothing) Then
                                Registry.ClassesRoot.DeleteSubKeyTree(sReg & "\" & sValue)
                                swLog.WriteLine("Removed " & sValue & " Registry Key")
                                oReg2.Close()
                            End If
                        Catch ex As Exception
                            swLog.WriteLine("Error removed " & sValue & " Registry Key " & ex.Message)
                        End Try
                    End If
                Next
                oReg.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Error deleting Registry for  " & sReg & " " & ex.Message)
        End Try

        'this is trick to remove assemblies that does not give path in the first key
        sReg = "Installer\Assemblies\Global"
        Try
            oReg = Registry.ClassesRoot.OpenSubKey(sReg, True)
            If Not (oReg Is Nothing) Then
                ' The value names are copied and the key closed; the key is then reopened for each
                ' matching value before it is deleted.
                aReg = oReg.GetValueNames
                oReg.Close()

                For Each sValue In aReg
                    For Each sSearch In aKeys
                        ' A prefix match in any case catches every value name that begins with a
                        ' listed prefix, so a name made of the prefix followed by version or
                        ' culture text is removed as well.
                        If UCase(sValue).StartsWith(UCase(sSearch)) Then
                            oReg = Registry.ClassesRoot.OpenSubKey(sReg, True)
                            If Not (oReg Is Nothing) Then
                                ' Passing False makes DeleteValue skip silently when the value is
                                ' already gone, rather than throwing.
                                oReg.DeleteValue(sValue, False)
                                swLog.WriteLine("Removed " & sValue & " Global Registry Key")
                                oReg.Close()
                            End If
                        End If
                    Next
                Next
            End If
        Catch ex As Exception
            swLog.WriteLine("Error deleting Registry for  " & sReg & " " & ex.Message)
        End Try
        swLog.WriteLine("")
        swLog.Flush()

    End Sub

    ''' <summary>
    ''' The Classes Root pass: the product's assembly registrations and its Installer\Products keys.
    ''' </summary>
    Public Sub CleanACTClasses()
        Dim oReg As RegistryKey
        Dim sReg As String
        Dim sValue As String
        Dim sName As String
        Dim aReg() As String

        ' The assembly cleanup runs first, before the Products keys are scanned.
        CleanACT_Assemblies("Installer\Assemblies")

        'eg. HKEY_CLASSES_ROOT\Installer\Products\1D679BFDE706D804FB585BFCC19990B0
        sReg = "Installer\Products"
        Try
            oReg = Registry.ClassesRoot.OpenSubKey(sReg, True)
            If Not (oReg Is Nothing) Then
                ' The product subkey names are read once and the parent key closed; each subkey is
                ' then reopened on its own.
                aReg = oReg.GetSubKeyNames
                oReg.Close()
                For Each sValue In aReg
                    Try
                        oReg = Registry.ClassesRoot.OpenSubKey(sReg & "\" & sValue, True)
                        ' A missing ProductName gives "", which matches neither prefix; if the
                        ' subkey has disappeared since it was listed, oReg is Nothing, GetValue
                        ' throws, and the per-key Catch logs it.
                        sName = UCase(CStr(oReg.GetValue("ProductName", "")))
                        oReg.Close()
                        ' The same names as the Products pass of CleanACTLM_Installer.
                        If sName.StartsWith("ACT!") Or sName.StartsWith("SAGE ACT!") Then
                            Registry.ClassesRoot.DeleteSubKeyTree(sReg & "\" & sValue)
                            swLog.WriteLine("Deleting Classes Root Registry key " & sReg & "\" & sValue)
                        End If
                    Catch ex As Exception
                        swLog.WriteLine("Error deleting Registry Key " & sReg & "\" & sValue & " " & ex.Message)
                    End Try
                Next
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Classes Root Hive for " & sReg & vbNewLine & ex.Message)
        End Try
        swLog.WriteLine("")
        swLog.Flush()

    End Sub

    Public Sub CleanACTCurrentUser()
        Dim oReg As RegistryKey
        Dim sReg As String
        Dim sRoot As String
        Dim aReg() As String
        Dim sValue As String
        Dim sName As String
        Dim aKeys() As String
        Dim sSearch As String

        ' These are file extension prefixes; StartsWith is used, so ".pad" also matches any longer
        ' extension that begins with it.
        aKeys = {".ADF", ".CMP", ".CON", ".DET", ".GRP", ".pad", ".RDB"}

        'empty your user assemblies
        CleanAddIns("CurrentUser")

        ' Explorer keeps per-user file-extension settings here; the first block has no Try, so an
        ' access error in the open propagates to the caller.
        sReg = "Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts"
        oReg = Registry.CurrentUser.OpenSubKey(sReg, True)
        If Not (oReg Is Nothing) Then
            aReg = oReg.GetSubKeyNames
            oReg.Close()
            For Each sValue In aReg
                ' Blank subkey names are skipped before they are appended to the path.
                If Not (sValue = "") Then
                    oReg = Registry.CurrentUser.OpenSubKey(sReg & "\" & sValue, True)
                    If Not (oReg Is Nothing) Then
                        oReg.Close()
                        For Each sSearch In aKeys
                            If UCase(sValue).StartsWith(UCase(sSearch)) Then
                                oReg = Registry.CurrentUser.OpenSubKey(sReg & "\" & sValue, True)
                                If Not (oReg Is Nothing) Then
                                    oReg.Close()
                                    Try
                                        Registry.CurrentUser.DeleteSubKeyTree(sReg & "\" & sValue)
                                        swLog.WriteLine("Deleting Current User Registry key " & sReg & "\" & sValue)
                                    Catch ex As Exception
                                        swLog.WriteLine("Error deleting Registry Key " & sReg & "\" & sValue & " " & ex.Message)
                                    End Try
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        End If

        'remove ACT & ALL-in-ONE entries from menu
        sReg = "Software\Microsoft\Windows\CurrentVersion\Explorer\MenuOrder\Start Menu\Programs"
        oReg = Registry.CurrentUser.OpenSubKey(sReg, True)
        If Not (oReg Is Nothing) Then
            aReg = oReg.GetSubKeyNames
            oReg.Close()
            For Each sValue In aReg
                oReg = Registry.CurrentUser.OpenSubKey(sReg & "\" & sValue, True)
                If Not (oReg Is Nothing) Then
                    oReg.Close()
                    ' aNames supplies the names to look for in the Start Menu order keys; the
                    ' entry that equals the literal exactly is skipped unless bDelACT6 is True,
                    ' and every other name matches as a case-insensitive substring of the subkey
                    ' name.
                    For Each sName In aNames
                        If (Not (bDelACT6)) And (sName.CompareTo("ACT!") = 0) Then
                            Continue For
                        End If
                        If UCase(sValue).IndexOf(UCase(sName)) >= 0 Then
                            oReg = Registry.CurrentUser.OpenSubKey(sReg & "\" & sValue, True)
                            If Not (oReg Is Nothing) Then
                                oReg.Close()
                                Try
                                    Registry.CurrentUser.DeleteSubKeyTree(sReg & "\" & sValue)
                                    swLog.WriteLine("Deleting Current User Registry key " & sReg & "\" & sValue)
                                Catch ex As Exception
                                    swLog.WriteLine("Error deleting Registry Key " & sReg & "\" & sValue & " " & ex.Message)
                                End Try
                            End If
                        End If
                    Next
                End If
            Next
        End If

        ' Whole per-user vendor trees are removed here, each only after it has been found to
        ' exist.
        sRoot = "Software\ACT"
        oReg = Registry.CurrentUser.OpenSubKey(sRoot, True)
        If Not (oReg Is Nothing) Then
            oReg.Close()
            'remove Whole Registry Key
            Try
                Registry.CurrentUser.DeleteSubKeyTree(sRoot)
                swLog.WriteLine("Deleting Current User Registry key " & sRoot)
            Catch ex As Exception
                swLog.WriteLine("Error deleting Registry Key " & sRoot & " " & ex.Message)
            End Try
        End If
        sRoot = "Software\Symantec\ACT!"
        oReg = Registry.CurrentUser.OpenSubKey(sRoot, True)
        If Not (oReg Is Nothing) Then
            oReg.Close()
            'remove Whole Registry Key
            Try
                Registry.CurrentUser.DeleteSubKeyTree(sRoot)
                swLog.WriteLine("Deleting Current User Registry key " & sRoot)
            Catch ex As Exception
                swLog.WriteLine("Error deleting Registry Key " & sRoot & " " & ex.Message)
            End Try
        End If

        sRoot = "Software\Symantec\ACT!"
        oReg = Registry.CurrentUser.OpenSubKey(sRoot, True)
        If Not (oReg Is Nothing) Then
            oReg.Close()
            'remove Whole Registry Key
            Try
                Registry.CurrentUser.DeleteSubKeyTree(sRoot)
                swLog.WriteLine("Deleting Current User Registry key " & sRoot)
            Catch ex As Exception

            End Try
        End If
        swLog.WriteLine("")
        swLog.Flush()

    End Sub

    ''' <summary>
    ''' The shared flag is set before the modal dialog opens, so it already holds True while the
    ''' dialog runs.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        Form1.bFromMenu = True
        Dim oDialog As readmeForm = New readmeForm

        oDialog.ShowDialog(Me)
        ' A form shown with ShowDialog is hidden rather than disposed when it closes, so it is
        ' disposed explicitly.
        oDialog.Dispose()

    End Sub

    ''' <summary>
    ''' Same flow as the read-me item: set the flag, show the dialog modally, then dispose it.
    ''' </summary>
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click

        Form1.bFromMenu = True
        Dim oDialog As disclaimerForm = New disclaimerForm

        oDialog.ShowDialog(Me)
        oDialog.Dispose()

    End Sub

    ''' <summary>
    ''' The extra checkbox is shown and pre-checked only when bAct6Exists is True; otherwise it is
    ''' hidden and also unchecked, so a hidden box cannot stay selected.
    ''' </summary>
    Private Sub EnableControls()

        If bAct6Exists Then
            cbACT6.Visible = True
            cbACT6.Checked = True
        Else
            cbACT6.Visible = False
            cbACT6.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Only the Checked and Unchecked states change the controls; an Indeterminate state leaves the
    ''' browse button and text box as they were.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        If CheckBox1.CheckState = CheckState.Checked Then
            btnBrowse.Enabled = True
            tbInstallPath.Enabled = True
        End If

        If CheckBox1.CheckState = CheckState.Unchecked Then
            btnBrowse.Enabled = False
            tbInstallPath.Enabled = False
        End If

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click

        ' Cancelling the folder dialog leaves the current path text untouched.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            tbInstallPath.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    ''' <summary>
    ''' All captions come from the resource strings; only the demo checkbox text depends on
    ''' bVistaOS.
    ''' </summary>
    Public Sub InitializeText()

        If Me.bVistaOS Then
            cbDemo.Text = My.Resources.DemoVista
        Else
            cbDemo.Text = My.Resources.DemoOther
        End If
        lblPath.Text = My.Resources.Label_Path
        btnUninstall.Text = My.Resources.ButtonUninstall
        btnClose.Text = My.Resources.ButtonClose
        Label1.Text = My.Resources.Label_Reboot
        Label2.Text = My.Resources.Label_Time
        cbACT6.Text = My.Resources.Label_Act6
        CheckBox1.Text = My.Resources.Label_Browse
        FolderBrowserDialog1.Description = My.Resources.Browse_Title
        Me.Text = My.Resources.Main_Title
        MenuItem1.Text = My.Resources.Menu_ReadMe
        MenuItem2.Text = My.Resources.Menu_Disclaimer

    End Sub

    Private Function AlreadyRunning() As Boolean

        Dim sModuleName As String
        Dim sProcessName As String
        Dim procAll() As Process


        ' The running executable's file name without its extension is used as the process name to
        ' look up, e.g. a module named Tool.exe gives Tool.
        sModuleName = Process.GetCurrentProcess().MainModule.ModuleName
        sProcessName = Path.GetFileNameWithoutExtension(sModuleName)

        procAll = Process.GetProcessesByName(sProcessName)

        ' The returned list includes this process itself, so a count above 1 means another copy is
        ' already running; End then stops the whole application at once.
        If procAll.Length > 1 Then
            MessageBox.Show("There is an instance of this application running.")
            End
        End If

    End Function

End Class
