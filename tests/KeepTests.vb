''' <summary>
''' One uninstall of a SAC install beside an older version, with the older version's box left
''' ticked and the demo box not ticked: what the user and the install keep.
''' </summary>
Public Class KeepingRun
    Implements IDisposable

    Public ReadOnly Form As Form1
    Public ReadOnly Dialogs As New DialogAnswerer
    Public ReadOnly OlderVersion As String = Drive & "\Program Files\ACT\Act6"
    Public ReadOnly Mobility As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ACT\Mobility"
    Public ReadOnly OtherFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ACT\Other"
    Public ReadOnly Demo As String = ShellFolder(Registry.LocalMachine, "Common Documents") & "\ACT\ACT for Windows\Databases\Act9Demo.pad"
    Public ACT6Shown As Boolean
    Public ACT6Ticked As Boolean

    ''' <summary>
    ''' xUnit builds this fixture once for the class and hands the same instance to each test. The
    ''' whole uninstall therefore runs here a single time, and the tests only read what it left
    ''' behind. Dispose runs after the last of them.
    ''' </summary>
    Public Sub New()
        SeedInstall()
        Registry.LocalMachine.CreateSubKey("SOFTWARE\Symantec\ACT!\6.0")
        ' MobilitySyncService.exe sits in the install folder. Each item the run must keep has a
        ' neighbour it must still remove: OtherFolder beside Mobility, and InstallPath beside
        ' OlderVersion.
        For Each sFile As String In {InstallPath & "MobilitySyncService.exe", OlderVersion & "\Act6.exe", Mobility & "\x.xml", OtherFolder & "\x.xml", Demo}
            MakeFile(sFile)
        Next

        Form = StartForm1()
        ' The box is read before the click, so these fields hold the state the user saw when
        ' choosing to uninstall.
        ACT6Shown = Form.cbACT6.Visible
        ACT6Ticked = Form.cbACT6.Checked
        Form.btnUninstall.PerformClick()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dialogs.Dispose()
    End Sub
End Class

Public Class KeepTests
    Implements IClassFixture(Of KeepingRun)

    Private ReadOnly oRun As KeepingRun

    Public Sub New(oRun As KeepingRun)
        Me.oRun = oRun
    End Sub

    <Fact>
    Public Sub Uninstall_KeepsTheOlderVersionWhenTicked()
        ' The box must be shown and ticked by default, so keeping the older version comes from
        ' leaving the user's choice as it was.
        Assert.True(oRun.ACT6Shown And oRun.ACT6Ticked)
        Assert.False(oRun.Form.bDelACT6)
        Assert.True(Directory.Exists(oRun.OlderVersion))
        Assert.False(Directory.Exists(InstallPath))
    End Sub

    <Fact>
    Public Sub Uninstall_KeepsMobilityOfASACInstall()
        Assert.True(Directory.Exists(oRun.Mobility))
        Assert.False(Directory.Exists(oRun.OtherFolder))
    End Sub

    <Fact>
    Public Sub Uninstall_KeepsTheDemoDatabasesWhenNotTicked()
        Assert.True(File.Exists(oRun.Demo))
    End Sub

End Class
