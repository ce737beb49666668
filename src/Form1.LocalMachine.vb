' Removes an application's traces from the Windows registry on the local machine: add-in
' registration keys, uninstall entries, Windows Installer folder values, component and product
' records, upgrade codes, shared DLL counts, and service and event log keys. CleanACTLocalMachine
' runs the machine-wide passes in a fixed order and runs the policy pass only when bPolicy is set.
' CleanACTLM_Installer calls CleanUpgradeCodes for each product key it picks. The search strings
' come from form fields that every pass reads: sInstallPath, aGUIDs, sArchitecture and sWindir.
' All passes share the swLog writer and end with a blank line and a Flush. Most failures are
' caught and logged, so one unreadable key does not stop the remaining work.
Imports System.Windows.Forms
Imports System.Management
Imports System.IO
Imports Microsoft.Win32
Imports System.Security.Permissions

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Deletes four fixed add-in keys under one hive. Each key has its own pair of Try blocks, so a
    ''' failure on one key is logged and the next key is still tried. If the name matches none of
    ''' the three hives, oHive stays a String, and each late-bound OpenSubKey call fails at run time
    ''' into its outer Catch.
    ''' </summary>
    Public Sub CleanAddIns(ByVal oHive As Object)
        '' Office Addins
        ''eg. HKLM_CU\Software\Microsoft\Excel\Addins\ACT7.OfficeAddIn
        Dim sRoot As String

        ' The wait cursor stays on for the whole scan and is set back to Default at the end of the
        ' method.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' oHive is an Object so it can arrive as a hive name and be swapped for the matching root
        ' key. Every call on it below is then bound at run time. Callers pass "LocalMachine",
        ' "Users" or "CurrentUser".
        If oHive = "LocalMachine" Then
            oHive = Registry.LocalMachine
        ElseIf oHive = "Users" Then
            oHive = Registry.Users
        ElseIf oHive = "CurrentUser" Then
            oHive = Registry.CurrentUser
        End If


        sRoot = "Software\Microsoft\Office\Excel\Addins\ACT7.OfficeAddIn"

        Dim rk As RegistryKey

        Try
            ' Opening with write access tests both that the key exists and that it can be changed.
            ' Nothing means the key is absent, and the key is then skipped without a log line.
            rk = oHive.OpenSubKey(sRoot, True)
            If Not rk Is Nothing Then
                ' The handle is closed at once because the delete below works from the hive, not
                ' from this handle.
                rk.Close()
                Try
                    ' DeleteSubKeyTree removes the key with all its subkeys and values. A delete
                    ' failure has its own message, so the log shows whether opening or deleting
                    ' failed.
                    oHive.DeleteSubKeyTree(sRoot)
                    ' RegistryKey.ToString gives the hive's full name, such as HKEY_LOCAL_MACHINE,
                    ' so each log line names the hive that was searched.
                    swLog.WriteLine("Deleting " & oHive.ToString & " Registry key " & sRoot)
                Catch ex As Exception
                    swLog.WriteLine("Error deleting Registry for " & sRoot & " " & ex.Message)
                End Try
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access " & oHive.ToString & " Hive for " & sRoot & vbCrLf & ex.Message)
        End Try

        ' Each remaining key goes through the same open, close and delete steps. No key depends on
        ' another, so they can be tried in any order.
        sRoot = "Software\Microsoft\Office\Word\Addins\ACT7.OfficeAddIn"

        Try
            rk = oHive.OpenSubKey(sRoot, True)
            If Not rk Is Nothing Then
                rk.Close()
                Try
                    oHive.DeleteSubKeyTree(sRoot)
                    swLog.WriteLine("Deleting " & oHive.ToString & " Registry key " & sRoot)
                Catch ex As Exception
                    swLog.WriteLine("Error deleting Registry for  " & sRoot & " " & ex.Message)
                End Try
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access " & oHive.ToString & " Hive for Software\Microsoft\Office\Word\Addins\ACT7.OfficeAddIn" & vbCrLf & ex.Message)
        End Try


        sRoot = "Software\Microsoft\Office\Word\Addins\ActOffice2007Addin.Connect"

        Try
            rk = oHive.OpenSubKey(sRoot, True)
            If Not rk Is Nothing Then
                rk.Close()
                Try
                    oHive.DeleteSubKeyTree(sRoot)
                    swLog.WriteLine("Deleting " & oHive.ToString & " Registry key " & sRoot)
                Catch ex As Exception
                    swLog.WriteLine("Error deleting Registry for  " & sRoot & " " & ex.Message)
                End Try
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access " & oHive.ToString & " Hive for Software\Microsoft\Office\Word\Addins\ACT7.OfficeAddIn" & vbCrLf & ex.Message)
        End Try

        sRoot = "Software\Microsoft\Office\Outlook\Addins\ACTOutlookAddIn.Connect"

        Try
            rk = oHive.OpenSubKey(sRoot, True)
            If Not rk Is Nothing Then
                rk.Close()
                Try
                    oHive.DeleteSubKeyTree(sRoot)
                    swLog.WriteLine("Deleting " & oHive.ToString & " Registry key " & sRoot)
                Catch ex As Exception
                    swLog.WriteLine("Error deleting Registry for  " & sRoot & " " & ex.Message)
                End Try
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access " & oHive.ToString & " Hive for Software\Microsoft\Office\Word\Addins\ACT7.OfficeAddIn" & vbCrLf & ex.Message)
        End Try
        Windows.Forms.Cursor.Current = Cursors.Default
        ' The blank line separates this pass from the next in the log. Flush writes the lines out
        ' now, so they are kept even if a later pass stops the program.
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' Runs the machine-wide passes in this order: software keys, installer records, policy records
    ''' (only when bPolicy is True), shared DLL counts, and services. Most failures are caught
    ''' inside the passes, so later passes usually still run.
    ''' </summary>
    Public Sub CleanACTLocalMachine()
        CleanACTLM_Software()
        CleanACTLM_Installer()
        If bPolicy Then
            CleanACTLM_InstallerPolicy()
        End If
        CleanACTLM_SharedDLLs()
        CleanACTLM_Services()
    End Sub

    ''' <summary>
    ''' The Local Machine Software pass: the Office add-ins, the product's keys and its Add/Remove
    ''' Programs entries.
    ''' </summary>
    Public Sub CleanACTLM_Software()
        Dim rk As RegistryKey
        Dim sRoot As String

        ' The add-in keys are searched under both the machine hive and the Users hive, by the hive
        ' names that CleanAddIns maps to root keys.
        CleanAddIns("LocalMachine")
        CleanAddIns("Users")
        CleanACT_Key()

        ' The 32-bit view, as in CleanACT_Key.
        If sArchitecture = "64-bit" Then
            sRoot = "Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\"
        Else
            sRoot = "Software\Microsoft\Windows\CurrentVersion\Uninstall\"
        End If
        ' Each GUID is wrapped in braces to form a key name. For example, GUID X on a 64-bit
        ' system gives Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall\{X}. An
        ' empty aGUIDs means nothing is deleted.
        For Each sOneGUID In aGUIDs
            Try
                rk = Registry.LocalMachine.OpenSubKey(sRoot & "{" & sOneGUID & "}", True)
                If Not rk Is Nothing Then
                    rk.Close()
                    ' There is no inner Try here. A delete failure lands in the same Catch as an
                    ' open failure, is logged, and the loop moves on to the next GUID.
                    Registry.LocalMachine.DeleteSubKeyTree(sRoot & "{" & sOneGUID & "}")
                    swLog.WriteLine("Deleting Local Machine Registry Key " & sRoot & "{" & sOneGUID & "}")
                End If
            Catch ex As Exception
                swLog.WriteLine("Cannot Access Local Machine Hive for " & sRoot & "{" & sOneGUID & "}" & vbCrLf & ex.Message)
            End Try
        Next
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' Removes the shared DLL counts of the install folder's files and of the System32 DLLs that
    ''' DeleteACTFolders deletes.
    ''' </summary>
    Public Sub CleanACTLM_SharedDLLs()
        Dim rk As RegistryKey
        Dim sInstSubKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\SharedDLLs"
        Dim sInstVal As String
        Dim sActStr As String
        ' sInstallPath comes first so that any counted file under the install folder matches by
        ' its path prefix. The DLL names match those files wherever they are installed.
        Dim sACTStrings() As String = {sInstallPath, "Act7AB32.dll", "Act7Ext.dll", "Act9AB32.dll", "Act9Ext.dll"}

        Try
            rk = Registry.LocalMachine.OpenSubKey(sInstSubKey, True)
            If Not rk Is Nothing Then
                ' GetValueNames returns an array, so values can be deleted while the loop runs.
                ' Each value name is a file path and is compared without regard to case. For
                ' example, with sInstallPath C:\App, the value c:\app\x.dll contains C:\APP once
                ' both are uppercased, so it is deleted.
                For Each sInstVal In rk.GetValueNames
                    For Each sActStr In sACTStrings
                        ' An empty search string is skipped because IndexOf("") returns 0, which
                        ' would match every value name and delete every shared DLL count.
                        If sActStr <> "" AndAlso UCase(sInstVal).IndexOf(UCase(sActStr)) >= 0 Then
                            rk.DeleteValue(sInstVal, False)
                            swLog.WriteLine("Deleting Local Machine Registry Value " & sInstSubKey & "\" & sInstVal)
                            ' After a delete, Exit For stops the check of the other strings, so
                            ' each value is deleted at most once.
                            Exit For
                        End If
                    Next
                Next
                rk.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & sInstSubKey & vbCrLf & ex.Message)
        End Try
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' Removes the upgrade-code keys that name the packed product code, in the machine hive and in
    ''' Classes Root.
    ''' </summary>
    Public Sub CleanUpgradeCodes(ByVal sProductCode As String)
        Dim rk As RegistryKey
        Dim rkCode As RegistryKey
        Dim sSubKey As String
        Dim sValue As String
        ' The two arrays are paired by index: root i is searched under path i. Index 0 is the
        ' machine hive's Installer\UpgradeCodes, and index 1 is Installer\UpgradeCodes under
        ' Classes Root.
        Dim aRoots() As RegistryKey = {Registry.LocalMachine, Registry.ClassesRoot}
        Dim aInstSubKeys() As String = {"SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UpgradeCodes", "Installer\UpgradeCodes"}

        For i As Integer = 0 To aRoots.Length - 1
            Try
                rk = aRoots(i).OpenSubKey(aInstSubKeys(i), True)
                If Not rk Is Nothing Then
                    ' Each subkey is one upgrade code. Its value names are compared with
                    ' sProductCode to find the upgrade codes that list that product.
                    For Each sSubKey In rk.GetSubKeyNames
                        ' The subkey is opened read-only because the delete goes through
                        ' aRoots(i), not through this handle.
                        rkCode = aRoots(i).OpenSubKey(aInstSubKeys(i) & "\" & sSubKey)
                        For Each sValue In rkCode.GetValueNames
                            ' Value names ignore case, as the registry does.
                            If UCase(sValue) = UCase(sProductCode) Then
                                Try
                                    ' The whole upgrade-code key is deleted, including any other
                                    ' product codes listed in it.
                                    aRoots(i).DeleteSubKeyTree(aInstSubKeys(i) & "\" & sSubKey)
                                    swLog.WriteLine("Deleting " & aRoots(i).ToString & " Registry key " & aInstSubKeys(i) & "\" & sSubKey)
                                Catch ex As Exception
                                    swLog.WriteLine("Error deleting Registry for  " & aInstSubKeys(i) & "\" & sSubKey & " " & ex.Message)
                                End Try
                                ' Exit For stops the scan of the value names once the key holding
                                ' them has been deleted.
                                Exit For
                            End If
                        Next
                        rkCode.Close()
                    Next
                    rk.Close()
                End If
            Catch ex As Exception
                swLog.WriteLine("Cannot Access " & aRoots(i).ToString & " Hive for " & aInstSubKeys(i) & vbCrLf & ex.Message)
            End Try
        Next
        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' Deletes the event log source keys and the service keys named in the fixed list, in every
    ''' control set under SYSTEM. Names must match key names exactly, apart from the
    ''' case-insensitive lookup that the registry itself does.
    ''' </summary>
    Public Sub CleanACTLM_Services()
        swLog.WriteLine("")
        swLog.WriteLine("Deleting Services keys")

        Dim rk As RegistryKey
        Dim sSubKey As String
        Dim sService As String
        Dim aSubKeys() As String
        Dim sServices() As String = {"ACT! Sync Service", "ACT! Scheduler", "Act.Outlook.Service", "MobilitySyncService", _
                                   "ActService", "Sage ACT! Scheduler", "Sage.ACT.Integration", _
                                   "Act.Server.Host", "ActSmartTaskService"}
        Dim sParent As String
        Dim sBranch As String

        '' Error handler
        Try
            '' Open a RegistryKey object. Open it with permission to write
            '' In this registry path, you will take care of your subkey.
            rk = Registry.LocalMachine.OpenSubKey("SYSTEM", True)
            '' This wildcard will handle the ControlSet numbers.
            aSubKeys = rk.GetSubKeyNames
            ' The control set names are copied into aSubKeys, so the SYSTEM handle can be closed
            ' before any key under it is deleted.
            rk.Close()
            '' Check if your subKey holds any value in its ControlSet Name. If it does, get a path to it
            For Each sSubKey In aSubKeys
                ' Every name that holds "ControlSet" passes this test, so "CurrentControlSet" and
                ' "ControlSet001" are both cleaned.
                If UCase(sSubKey).IndexOf(UCase("ControlSet")) >= 0 Then
                    '' Build the path of the key.
                    sParent = "SYSTEM\" & sSubKey & "\Services\"
                    ' First loop: the event log source for each service, under
                    ' Services\Eventlog\Application in this control set.
                    For Each sService In sServices
                        sBranch = "Eventlog\Application\"
                        Try
                            '' Open ACT! link
                            rk = Registry.LocalMachine.OpenSubKey(sParent & sBranch & sService, True)
                            '' Check if link exists
                            If Not rk Is Nothing Then
                                '' Delete ACT! link
                                rk.Close()
                                Try
                                    Registry.LocalMachine.DeleteSubKeyTree(sParent & sBranch & sService)
                                    swLog.WriteLine("Deleting Local Machine Registry Key " & sParent & sBranch & sService)
                                Catch ex As Exception
                                    swLog.WriteLine("Error deleting Registry for  " & sParent & sBranch & sService & " " & ex.Message)
                                End Try
                            End If
                        Catch ex As Exception
                            swLog.WriteLine("Cannot Access Local Machine Hive for " & sParent & sBranch & sService & vbCrLf & ex.Message)
                            ' An access error ends this loop for the current control set only. The
                            ' service key loop below still runs.
                            Exit For
                        End Try
                    Next
                    ' Second loop: the service keys themselves, directly under Services.
                    For Each sService In sServices
                        Try
                            '' Open ACT! link
                            rk = Registry.LocalMachine.OpenSubKey(sParent & sService, True)
                        Catch ex As Exception
                            swLog.WriteLine("Cannot Access Local Machine Hive for " & sParent & sService & vbCrLf & ex.Message)
                            ' An open failure skips the rest of the service names for this control
                            ' set. Other control sets are still scanned.
                            Exit For
                        End Try
                        '' Check if link exists
                        If Not rk Is Nothing Then
                            '' Delete ACT! link
                            rk.Close()
                            Try
                                Registry.LocalMachine.DeleteSubKeyTree(sParent & sService)
                                swLog.WriteLine("Deleting Local Machine Registry Key " & sParent & sService)
                            Catch ex As Exception
                                swLog.WriteLine("Error deleting Registry for  " & sParent & sService & " " & ex.Message)
                            End Try
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            ' Only a failure to open or list SYSTEM, or an error outside the inner handlers, ends
            ' the whole pass here.
            swLog.WriteLine("Cannot Access Local Machine Hive for SYSTEM" & vbCrLf & ex.Message)
        End Try

        swLog.WriteLine("")
        swLog.Flush()
    End Sub

    ''' <summary>
    ''' Clears the product's Windows Installer records in four steps. First, Folders values are
    ''' removed when their names hold a search string. Second, the Folders value for each GUID is
    ''' removed. Third, component keys whose value data holds a search string are removed. Fourth,
    ''' product keys whose DisplayName starts with one of two prefixes are removed, and
    ''' CleanUpgradeCodes then clears their upgrade codes. Folders deletions are not logged;
    ''' component and product deletions are.
    ''' </summary>
    Public Sub CleanACTLM_Installer()
        '' Cleans ACT! version installation registry.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        swLog.WriteLine("")
        swLog.WriteLine("Deleting Installer keys")

        Dim rk As RegistryKey
        Dim sInst As String = sInstallPath
        Dim sInstSubKey As String
        Dim sInstVal As String
        Dim sValue As String
        Dim sSubKey As String
        Dim aSubKeys() As String
        ' The same list serves two checks: the case-sensitive check on Folders value names and the
        ' case-insensitive check on component value data.
        Dim sACTStrings() As String = {sInst, "Act for Win", "Act.Shared", "Act7AB32.dll", "Act7Ext.dll", "Act9AB32.dll", "Act9Ext.dll"}
        Dim sActStr As String
        Dim aActVal() As String

        '' Remove any references to ACT! installation in the Installer
        Try
            ' Folders keeps folder paths as value names. String.IndexOf is case-sensitive, so a
            ' name matches only when a search string appears in it with the same case.
            rk = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Installer\Folders", True)
            If Not rk Is Nothing Then
                aActVal = rk.GetValueNames
                For Each sInstVal In aActVal
                    For Each sActStr In sACTStrings
                        If sInstVal.IndexOf(sActStr) >= 0 Then
                            ' The False argument makes deleting a missing value do nothing. A name
                            ' that matches two strings is deleted by the first call, and the
                            ' second call is harmless.
                            rk.DeleteValue(sInstVal, False)
                        End If
                    Next
                Next
                rk.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & "Software\Microsoft\Windows\CurrentVersion\Installer\Folders" & vbCrLf & ex.Message)
        End Try

        '' Delete ACT! installation entries.(Reference in AddRemovePrograms)
        Try
            rk = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Installer\Folders", True)
            If Not rk Is Nothing Then
                '' GUIDs are created for each installation,
                '' even when there is a patch or reinstall
                For Each sOneGUID In aGUIDs
                    ' Each GUID names one installer cache folder. For example, with sWindir
                    ' C:\Windows and GUID X, the value name is C:\Windows\Installer\{X}\. The
                    ' trailing backslash is part of the name.
                    rk.DeleteValue(sWindir & "\Installer\" & "{" & sOneGUID & "}" & "\", False)
                Next
                rk.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & "Software\Microsoft\Windows\CurrentVersion\Installer\Folders" & vbCrLf & ex.Message)
        End Try


        '' Delete ACT! Installation entries (Reference in Windows Installer Components)
        '' Components are a collection of common files.
        '' A good explanation is at
        '' http://www.computerhope.com/issues/ch000934.htm
        sInstSubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components"
        rk = Registry.LocalMachine.OpenSubKey(sInstSubKey, True)
        If Not rk Is Nothing Then
            ' The names are taken before the parent handle is closed, so each component can then
            ' be opened and deleted by its full path.
            aSubKeys = rk.GetSubKeyNames
            rk.Close()
            For Each sSubKey In aSubKeys
                rk = Registry.LocalMachine.OpenSubKey(sInstSubKey & "\" & sSubKey, True)
                If Not rk Is Nothing Then
                    aActVal = rk.GetValueNames
                    For Each sInstVal In aActVal
                        ' The unnamed default value is skipped, so only named values are checked.
                        If sInstVal <> "" Then
                            Try
                                ' GetValue returns an Object, which is converted to a String here.
                                ' Data that cannot be converted throws, and the empty Catch drops
                                ' only that value.
                                sValue = rk.GetValue(sInstVal)
                                For Each sActStr In sACTStrings
                                    ' The match ignores case and may begin anywhere in the value
                                    ' data.
                                    If UCase(sValue).IndexOf(UCase(sActStr)) >= 0 Then
                                        Try
                                            ' A match deletes the whole component key, not just
                                            ' the matching value.
                                            Registry.LocalMachine.DeleteSubKeyTree(sInstSubKey & "\" & sSubKey)
                                            swLog.WriteLine("Deleting Local Machine Registry Key " & sInstSubKey & "\" & sSubKey)
                                        Catch ex As Exception
                                            swLog.WriteLine("Error deleting Registry for  " & sInstSubKey & "\" & sSubKey & " " & ex.Message)
                                        End Try
                                    End If
                                Next
                            Catch ex As Exception
                            End Try
                        End If
                    Next
                    rk.Close()
                End If
            Next
        End If
        If Not rk Is Nothing Then
            rk.Close()
        End If
        '' Delete ACT! Installation (Reference in Products)
        '' Products are the executable files for each component obviously.

        'HKEY_CLASSES_ROOT\Installer\Products\1D679BFDE706D804FB585BFCC19990B0
        'HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products\1D679BFDE706D804FB585BFCC19990B0
        sInstSubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Products"
        ' A failure on one product is logged, and the scan goes on to the next.
        Try
            ' Each subkey of Products is one installed product. The name of that subkey is also
            ' the code that CleanUpgradeCodes searches for.
            rk = Registry.LocalMachine.OpenSubKey(sInstSubKey, True)
            If Not rk Is Nothing Then
                aSubKeys = rk.GetSubKeyNames
                rk.Close()
                For Each sSubKey In aSubKeys
                    Try
                        ' Only products with an InstallProperties subkey are checked. The others
                        ' are passed over without a log line.
                        rk = Registry.LocalMachine.OpenSubKey(sInstSubKey & "\" & sSubKey & "\" & "InstallProperties", True)
                        If Not rk Is Nothing Then
                            sValue = rk.GetValue("DisplayName")
                            rk.Close()
                            '' Only ACT! has the DisplayName ACT! Releases.
                            If UCase(sValue).StartsWith("ACT!") Or UCase(sValue).StartsWith("SAGE ACT!") Then
                                rk = Registry.LocalMachine.OpenSubKey(sInstSubKey & "\" & sSubKey, True)
                                If Not rk Is Nothing Then
                                    rk.Close()
                                    Try
                                        Registry.LocalMachine.DeleteSubKeyTree(sInstSubKey & "\" & sSubKey)
                                        swLog.WriteLine("Deleting Products Registry Key " & sInstSubKey & "\" & sSubKey)
                                    Catch ex As Exception
                                        swLog.WriteLine("Couldn't delete Products Registry Key " & sInstSubKey & "\" & sSubKey)
                                    End Try
                                End If
                                ' The upgrade codes are cleaned even if the delete above failed,
                                ' because sSubKey alone identifies the product.
                                CleanUpgradeCodes(sSubKey)
                            End If
                        End If
                    Catch ex As Exception
                        swLog.WriteLine("Error accessing Registry for " & sInstSubKey & "\" & sSubKey & " " & ex.Message)
                    End Try
                Next
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & sInstSubKey & vbCrLf & ex.Message)
        End Try
        Windows.Forms.Cursor.Current = Cursors.Default
        swLog.WriteLine("")
        swLog.Flush()
    End Sub


    ''' <summary>
    ''' Runs only when bPolicy is set. It repeats the Folders and Components steps of
    ''' CleanACTLM_Installer, but with a fixed list of publisher policy assembly names, two for each
    ''' product version, in place of the install path and file names.
    ''' </summary>
    Public Sub CleanACTLM_InstallerPolicy()
        '' Cleans ACT! version policy installation registry.
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        swLog.WriteLine("")
        swLog.WriteLine("Deleting Installer keys")

        Dim rk As RegistryKey
        Dim sInstSubKey As String
        Dim sInstVal As String
        Dim sValue As String
        Dim sSubKey As String
        Dim aSubKeys() As String
        ' The list holds 32 strings, one pair for each of sixteen versions. Adding a version means
        ' adding both of its names.
        Dim sACTStrings() As String = {"policy.7.0.Act", "policy.7.0.Infragistics.Act", _
                                       "policy.7.1.Act", "policy.7.1.Infragistics.Act", _
                                       "policy.7.2.Act", "policy.7.2.Infragistics.Act", _
                                       "policy.7.3.Act", "policy.7.3.Infragistics.Act", _
                                       "policy.7.4.Act", "policy.7.4.Infragistics.Act", _
                                       "policy.8.0.Act", "policy.8.0.Infragistics.Act", _
                                       "policy.8.1.Act", "policy.8.1.Infragistics.Act", _
                                       "policy.8.2.Act", "policy.8.2.Infragistics.Act", _
                                       "policy.9.0.Act", "policy.9.0.Infragistics.Act", _
                                       "policy.9.1.Act", "policy.9.1.Infragistics.Act", _
                                       "policy.10.0.Act", "policy.10.0.Infragistics.Act", _
                                       "policy.10.1.Act", "policy.10.1.Infragistics.Act", _
                                       "policy.10.2.Act", "policy.10.2.Infragistics.Act", _
                                       "policy.11.0.Act", "policy.11.0.Infragistics.Act", _
                                       "policy.11.1.Act", "policy.11.1.Infragistics.Act", _
                                       "policy.11.2.Act", "policy.11.2.Infragistics.Act"}
        Dim sActStr As String
        Dim aActVal() As String

        '' Delete ACT! installation entries.
        Try
            rk = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Installer\Folders", True)
            If Not rk Is Nothing Then
                '' Get all values in the key
                aActVal = rk.GetValueNames
                For Each sInstVal In aActVal
                    '' Get all values that contain a string
                    For Each sActStr In sACTStrings
                        ' The match is case-sensitive and may start anywhere in the folder path.
                        ' Because DeleteValue is called with False, a second match on a value that
                        ' is already deleted is harmless.
                        If sInstVal.IndexOf(sActStr) >= 0 Then
                            '' Delete ACT! key
                            rk.DeleteValue(sInstVal, False)
                        End If
                    Next
                Next
                rk.Close()
            End If
        Catch ex As Exception
            swLog.WriteLine("Cannot Access Local Machine Hive for " & "Software\Microsoft\Windows\CurrentVersion\Installer\Folders" & vbCrLf & ex.Message)
        End Try

        '' Delete ACT! Installation entries (Reference in Windows Installer Components)
        '' Components are a collection of common files.
        '' A good explanation is at
        '' http://www.computerhope.com/issues/ch000934.htm
        sInstSubKey = "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components"
        rk = Registry.LocalMachine.OpenSubKey(sInstSubKey, True)
        If Not rk Is Nothing Then
            aSubKeys = rk.GetSubKeyNames
            rk.Close()
            For Each sSubKey In aSubKeys
                ' Each component is opened with write access. The matching key is then deleted
                ' through the hive by its full path.
                rk = Registry.LocalMachine.OpenSubKey(sInstSubKey & "\" & sSubKey, True)
                If Not rk Is Nothing Then
                    aActVal = rk.GetValueNames
                    For Each sInstVal In aActVal
                        If sInstVal <> "" Then
                            Try
                                sValue = rk.GetValue(sInstVal)
                                For Each sActStr In sACTStrings
                                    ' The comparison ignores case, and one matching value is
                                    ' enough to delete the whole component key.
                                    If UCase(sValue).IndexOf(UCase(sActStr)) > 0 Then
                                        Try
                                            Registry.LocalMachine.DeleteSubKeyTree(sInstSubKey & "\" & sSubKey)
                                            swLog.WriteLine("Deleting Local Machine Registry Key " & sInstSubKey & "\" & sSubKey)
                                        Catch ex As Exception
                                            swLog.WriteLine("Error deleting Registry for  " & sInstSubKey & "\" & sSubKey & " " & ex.Message)
                                        End Try
                                    End If
                                Next
                            Catch ex As Exception
                                ' Unlike the same step in CleanACTLM_Installer, a failure to read
                                ' or convert a value is logged here, and the scan goes on with the
                                ' next value.
                                swLog.WriteLine("Error deleting Registry for  " & sInstSubKey & "\" & sSubKey & " " & ex.Message)
                            End Try
                        End If
                    Next
                    rk.Close()
                End If
            Next
        End If
        If Not rk Is Nothing Then
            rk.Close()
        End If
        ' The cursor goes back to Default, and the log is flushed before control returns to
        ' CleanACTLocalMachine.
        Windows.Forms.Cursor.Current = Cursors.Default
        swLog.WriteLine("")
        swLog.Flush()
    End Sub


End Class
