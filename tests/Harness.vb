<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers each dialog that opens while it lives as a user would: it ticks the visible boxes and
''' clicks OK, after noting the dialog's type, caption and texts in Seen.
''' </summary>
Public Class DialogAnswerer
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    ''' <summary>Called once with each dialog, before it is answered.</summary>
    Public BeforeAnswer As Action(Of Form)
    Private ReadOnly oTimer As New Timer With {.Interval = 100}
    Private ReadOnly oNoted As New List(Of Form)

    Public Sub New()
        AddHandler oTimer.Tick, AddressOf Answer
        oTimer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            ' The splash closes itself; it now handles messages while it waits.
            If TypeOf oForm Is Form1 OrElse TypeOf oForm Is SplashScreen OrElse Not oForm.Visible Then Continue For
            If Not oNoted.Contains(oForm) Then
                oNoted.Add(oForm)
                ' Mono's message box draws its text itself and keeps it in this field.
                Dim oText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Seen.Add(oForm.GetType().Name & "|" & oForm.Text & "|" & If(oText Is Nothing, "", oText.GetValue(oForm)) & "|" &
                         String.Join("|", From c In oForm.Controls.Cast(Of Control)() Where c.Visible Select c.Text))
                If BeforeAnswer IsNot Nothing Then BeforeAnswer(oForm)
            End If
            For Each oBox As CheckBox In oForm.Controls.OfType(Of CheckBox)()
                If oBox.Visible Then oBox.Checked = True
            Next
            oForm.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        oTimer.Dispose()
    End Sub
End Class

''' <summary>
''' The machine the tests run on, as stubs/windows.sh sets it up, and the installed copy they seed.
''' </summary>
Public Module Machine
    Public ReadOnly Drive As String = Environment.GetEnvironmentVariable("SystemDrive")
    Public ReadOnly Windir As String = Environment.GetEnvironmentVariable("windir")
    Public ReadOnly Home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
    Public ReadOnly InstallPath As String = Drive & "\Program Files\ACT\ACT for Windows\"
    Public Const OtherGUID As String = "{11111111-2222-3333-4444-555555555555}"

    ''' <summary>
    ''' A fresh installed copy, version 10.0 with the given product, and the disclaimer accepted
    ''' before, so that the start shows the readme. A GUID of Nothing leaves the value out.
    ''' </summary>
    Public Sub SeedInstall(Optional sProductID As String = "ACT!Premium", Optional sGUID As String = "{6BB3E846-A884-44A9-93C3-10120F998D99}",
                           Optional sPath As String = Nothing)
        Registry.LocalMachine.DeleteSubKeyTree("Software\Wow6432Node\ACT", False)
        Registry.LocalMachine.DeleteSubKeyTree("SOFTWARE\Symantec", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Act", False)
        Dim oKey As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Wow6432Node\ACT\Install")
        oKey.SetValue("Type", "Workgroup")
        oKey.SetValue("InstallPath", If(sPath, InstallPath))
        oKey.SetValue("ProductID", sProductID)
        If sGUID IsNot Nothing Then oKey.SetValue("ProdGUID", sGUID)
        Registry.LocalMachine.CreateSubKey("Software\Wow6432Node\ACT\Act7Updater").SetValue("LastAppliedUpdateVersion", "10.0.0.213")
        Registry.CurrentUser.CreateSubKey("Software\Act\ACT!Uninstaller").SetValue("ShowDisclaimer", "False")
        Directory.CreateDirectory(If(sPath, InstallPath))
    End Sub

    ''' <summary>Starts the program's main window, as the program does.</summary>
    Public Function StartForm1() As Form1
        Dim oForm As New Form1
        oForm.Show()
        Application.DoEvents()
        Return oForm
    End Function

    Public Function ShellFolder(oRoot As RegistryKey, sName As String) As String
        Return oRoot.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders").GetValue(sName)
    End Function

    Public Function ReadLog(oForm As Form1) As String
        Using oReader As New StreamReader(New FileStream(oForm.sLogFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return oReader.ReadToEnd()
        End Using
    End Function

    ''' <summary>Makes a file, with its folder, and returns its path.</summary>
    Public Function MakeFile(sPath As String) As String
        sPath = Path.GetFullPath(sPath.Replace("\", "/"))
        Directory.CreateDirectory(Path.GetDirectoryName(sPath))
        File.WriteAllText(sPath, "")
        Return sPath
    End Function

    ''' <summary>Starts a process of that name: a copy of sleep.</summary>
    Public Function StartProcess(sName As String) As Process
        Dim sCopy As String = Path.Combine(Drive, "bin", sName)
        If Not File.Exists(sCopy) Then
            Directory.CreateDirectory(Path.GetDirectoryName(sCopy))
            File.Copy("/bin/sleep", sCopy)
        End If
        Return Process.Start(sCopy, "120")
    End Function
End Module
