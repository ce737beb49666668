' Builds the tool's main window and runs its startup checks. The constructor runs a fixed sequence
' of environment and product checks before any of the window's controls exist, then builds the
' controls, shows a disclaimer or readme dialog and fills the install path box. Public string and
' Boolean fields carry results between those steps and to other forms. Lookup tables of product
' codes, display names, folder names, service names and assembly names sit alongside for matching.
' SetVariables must run before the log file is created, because the first log lines print the
' folder paths it reads.
Imports System.IO
Imports System.Management
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Xml
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Environment
Imports System.IO.IsolatedStorage
Imports Microsoft.Win32.SafeHandles


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Public so other forms and modules can read them; each starts as Nothing until assigned.
    ''' </summary>
    Public sInstallType As String
    Public sInstallPath As String
    Public sVersion As String
    Public sFullActVersion As String
    Public sFolders As String
    Public sOneGUID As String
    Public sProductKey As String
    Public sFullPath As String
    Public sLanguage As String
    Public sInstallLocale As String


    ''' <summary>
    ''' All start as False, so any code reading them before the startup checks sees a negative
    ''' answer.
    ''' </summary>
    Public bDelACT6 As Boolean
    Public bAct6Exists As Boolean
    Public bIsAdmin As Boolean
    Public bReboot As Boolean
    Public bMultiples As Boolean
    Public bVistaOS As Boolean

    ''' <summary>
    ''' Starts at 0, which any comparison against nVersion will treat as older than every known
    ''' version.
    ''' </summary>
    Public sVersionNumeric As Double


    ''' <summary>
    ''' Environment details kept private to this form; like the other string fields they are Nothing
    ''' until set.
    ''' </summary>
    Private sSystem32 As String
    Private sWindir As String
    Private sArchitecture As String
    Private sRootDrive As String
    Private sOSType As String


    'core folder values
    Private sProgramFiles As String
    ''' <summary>
    ''' Set by SetVariables, which the constructor calls before any of these are written to the log.
    ''' </summary>
    Private sDesktop As String
    Private sDesktopDir As String
    Private sPersonalFolder As String
    ''' <summary>
    ''' Shared, so there is one value per process rather than one per form instance.
    ''' </summary>
    Public Shared bFromMenu As Boolean

    ''' <summary>
    ''' The order of steps matters: the checks run before InitializeComponent, so none of them may
    ''' touch a control, while InitializeText and EnableControls come after it because they need the
    ''' controls to exist.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        ' The wait cursor stays up through the splash delay and all the checks, and is reset at
        ' the end of the constructor.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' Runs first, before any splash or log work is done.
        AlreadyRunning()

        'second form SplashScreen 
        Dim objForm As New SplashScreen
        ' Show and Update force a paint because no message loop runs yet inside the constructor.
        objForm.Show()
        objForm.Update()
        ' Six passes of one second each (0 to 5 inclusive), so the UI thread blocks for about six
        ' seconds.
        For i As Integer = 0 To 5
            Threading.Thread.Sleep(1000)
            objForm.Show()
            objForm.Update()
        Next
        ' Hidden before Close so it leaves the screen at once, ahead of the checks that follow.
        objForm.Visible = False
        objForm.Close()

        ' Must come before the log writes below, which print the paths this sets.
        SetVariables()
        ' swLog is written on the very next line, so it must be open once this returns, or the
        ' WriteLine calls throw.
        CreateLogFile()
        swLog.WriteLine("")
        swLog.WriteLine("Desktop path is " & sDesktop)
        swLog.WriteLine("Program Files path is " & sProgramFiles)

        swLog.WriteLine("Desktop dir is " & sDesktopDir)
        swLog.WriteLine("Personal folder is " & sPersonalFolder)

        ' Admin status is checked first, ahead of the product checks that follow.
        CheckForAdmin()
        GatherInfo()
        CheckForSAC()
        CheckForLanguage()
        ValidateProduct()
        CheckProductGUID()
        GetVersionNumber()
        CheckForOpenACT()
        CheckForOpenMicrosoft()

        InitializeComponent()

        InitializeText()
        EnableControls()

        'check to see if disclaimer form has been shown
        Dim bShown As Boolean = CheckForDisclaimer()
        ' When the disclaimer has not been shown, only the disclaimer appears; otherwise only the
        ' readme appears.
        If bShown = False Then
            Dim disclaimer_Form As New disclaimerForm
            ' A form shown with ShowDialog is hidden rather than disposed when it closes, so it is
            ' disposed explicitly after it returns.
            disclaimer_Form.ShowDialog(Me)
            disclaimer_Form.Dispose()
        Else
            Dim readme_Form As New readmeForm
            readme_Form.ShowDialog(Me)
            readme_Form.Dispose()
        End If

        'now write path to installed act into text box
        tbInstallPath.Text = sInstallPath
        ' Restores the cursor set at the start of the constructor once the dialog has closed.
        System.Windows.Forms.Cursor.Current = Cursors.Default
    End Sub


    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The components container is disposed only on an explicit Dispose call, not from the
        ' finalizer path.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub


    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tbInstallPath As System.Windows.Forms.TextBox
    Friend WithEvents lblPath As System.Windows.Forms.Label
    ''' <summary>
    ''' Set below as the form's AcceptButton, so Enter activates it.
    ''' </summary>
    Friend WithEvents btnUninstall As System.Windows.Forms.Button
    ''' <summary>
    ''' Its DialogResult is Cancel and it is the form's CancelButton, so Escape triggers it too.
    ''' </summary>
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Product codes held as bare GUID text without braces, so any comparison with braced registry
    ''' key names has to add or strip the braces.
    ''' </summary>
    Public aGUIDs() As String = {"F9919C32-05EB-48AF-BA55-6B75BE45782F", "2133D572-015C-4524-B0B8-807F9D2FB155", "07628D0E-8D0D-44D4-A1CF-8B58ED4DFF71", "9C611CBC-F571-44BA-9A80-AB3510BBB6C8", _
                                "C04DE3EB-712E-4DDA-A008-77B54C83FB56", "B6EEC5ED-8B6B-4A30-AD44-F6903FA661C8", "90D98D17-B609-4605-9A7D-4591A12A3485", "569E52E4-5043-4F93-AE2B-6D8E489D4AAB", "3B76E152-29FB-40EC-99B2-7C19A3C484DA", "0785BA08-18B2-43C1-9AEA-CC68CCBFA59D", _
                                "0E99D7D9-A9A8-497A-9982-AB7ABA3841F8", "0EBCD7D8-DDF3-4728-9A9D-F6C574F1F3C0", "0EE02F4B-8FB1-4DE6-A0FA-BEFD582994D6", "1A4FE289-8B58-4FC5-8CE8-109A542CE0A7", "1B57DD4B-40D3-49E8-946F-06CD69E655AE", "1B929D65-EBBD-43C5-A100-8A8BA02872C8", _
                                "20419BAE-8B27-4133-9242-0DD6396BC683", "208AC416-B887-485F-BF63-A97D683ADF66", "23C80083-644E-467B-95D7-2CE5563BAD67", "28C7F7AB-B6D7-4092-B2BC-746CE171D493", "29CC7EA7-2F9A-46C2-AFC3-35A7892DB497", "2D623D1D-C52D-4EEA-B655-E91AB8845E2B", _
                                "341E9A67-9E45-4CAE-9AAC-49AD3EBACA41", "396CE0B5-DC06-46D2-A870-47798143AE85", "3D44D08E-CE1C-4D05-864D-55B1630676F3", "44AAAACC-CE68-4449-B3BE-C8AE52515D3B", "48585FAE-76BF-4193-A2A6-0D400D695C04", "4B5D06D0-DBBA-400A-9716-CCFB23E495E4", _
                                "4CB1EB63-174C-4438-AFCA-08984657F7C9", "4E5FB034-1B9E-44CB-9FD9-ED24BFACD9B7", "5147FA97-0272-40B2-A63E-67650823E55E", "539B64D9-814D-475C-81EC-B82F3E79C23A", "54D2F30B-8904-4A3B-97B2-845BF9902644", "58795EE4-FCF7-43A4-A5F6-269E69D0CD0B", _
                                "565BA335-F3D6-466F-9AF8-B4A69A7F1300", "5A72D377-0E42-48BB-B251-B644B6B0EE24", "5BEB69D1-1F58-4AA5-B1A8-C039DABF747F", "5E0A3D26-6F6B-4D8D-9AC2-2F3F95DA0041", "6926D1B2-4B5B-4693-A5FF-2FA7F32395F0", "6A8D2046-335F-4E29-8A75-12D9D21E776F", _
                                "6BB3E846-A884-44A9-93C3-10120F998D99", "6D4111AC-12C2-4169-87B2-6D9FFF4FD9A4", "71B038DB-C1F0-45A1-B387-F6C3BE28154D", "71F732DD-23BB-4284-95E3-E67F15F0FE48", "7C87BA18-92B1-4CD9-8703-FA63BE7B9992", "7EAFE876-22EC-4BB7-B836-586BF66832F9", _
                                "80652D9D-0DE7-4AB2-A661-49D415799752", "8254FCFB-191C-4A64-82C6-6E6F70B07F74", "86BD4C2E-C214-4543-BB22-A641677A4AB6", "919E620B-92B9-4F0C-8A98-4F390687AC14", "980735D0-D588-403B-9BCC-AFA6D1D7E254", "982D4D2F-9462-4C56-AC5C-2E09D11193BB", _
                                "9BC0EA8F-F86D-41C9-8832-34339EA57CB8", "AB284798-1ECB-4908-86BF-CDF35AFD0331", "B32814DB-1A4B-4A74-B6D0-ED46E41A10C0", "B7E33CC0-8709-47DA-A143-FD85A79308CD", "BC3B878B-0B4A-4D62-BD2C-743E2A110AA9", "C9BC382E-5C41-49B0-B70A-971A32450A31", _
                                "D6291DB9-0DE7-44AA-85F1-A265FC0932E4", "DCBBADA2-951B-4EEC-8256-47F959E76879", "E3FFCA7C-D3CE-4D60-A930-C6FA684B9B1C", "EEA53F52-3A13-480A-B178-D9BB3EB40096", "F231B54A-05F3-46A8-9122-01180D55ECBA", "F7FF037C-9758-4830-979F-402B8C2DA8B6", _
                                "FEF12058-6014-492E-9116-3BB168549C9C", "54D2F30B-8904-4A3B-97B2-845BF9902644", "89B44DBB-9F91-4541-839F-67024172CCF0", "3F097A8C-3A20-46C8-B4B5-C77B5905F299", "83AA11EA-2707-40DA-90B0-167EBD172CDD"}

    'used names
    Public aNames() As String = {"Sage ACT! Pro", "Sage ACT! Premium (Web)", "Sage ACT! Premium", "Sage ACT! Pro 2013", "Sage ACT! Premium (Web) 2013", "Sage ACT! Premium 2013", "Sage ACT! Pro 2012", "Sage ACT! Premium (Web) 2012", "Sage ACT! Premium 2012", _
                    "Sage ACT! Pro 2011", "Sage ACT! Premium (Web) 2011", "Sage ACT! Premium 2011", "Sage ACT! Pro 2011", "ACT!", "ACT! 2010", "ACT! by Sage 2010", "ACT! by Sage Premium 2010", "ACT! 2009", "ACT! by Sage Premium 2009", "ACT! 2008", _
                    "ACT! 2007", "ACT! Premium 2007", "ACT! by Sage", "ACT! by Sage 2007", "ACT! by Sage Premium", "ACT! by Sage Premium for Workgroups", "ACT! by Sage Premium for Workgroups 2007", "ACT! by Sage 2006", "ACT! by Sage Premium for Workgroups 2006", "ACT! 2006", _
                    "ACT! Premium 2006", "ACT! Premium", "ACT! " & Chr(174) & " Professional", "ACT! " & Chr(174) & " 7", "ACT! Professional for Workgroups", "ACT! Professional", _
                    "ACT! " & Chr(174) & " 2005 Premium", "ACT! " & Chr(174) & " 2005", "ACT!2005 Premium", "ACT!2005", "ACT! 2005 Premium", "ACT! 2005", _
                    "ACT! " & Chr(174) & " Professional for Workgroups", "ACT! " & Chr(174) & " Professional", _
                    "ACT!Professional for Workgroups", "ACT!Professional", "ACT! for Win 7", "ACT! 7", "ACT! Scheduler", "ACT! Premium for Web", "ACT! Professional for Web", "ACT! 2011", "ACT! Mobile Live", "Sage ACT! Premium 2011", "Sage ACT! Pr0 2011", "Sage ACT! Outlook Sync", "Sage ACT! Integration", "Sage ACT! Scratchpad", "Sage ACT! Connect"}

    'Install Names
    Public aFolderNames() As String = {"ACT for Web", "ACT for Windows", "ACT for Windows 15", "ACT for Windows 14", "ACT for Windows 13", _
                          "ACT for Windows 12", "ACT for Windows 11", "ACT for Windows 10", "ACT for Windows 9", "ACT for Windows 8", "ACT for Windows", "ACT for Web", "ACT for Win 7"}
    ''' <summary>
    ''' Names in the form SQL Server uses for named-instance services, all for the same instance
    ''' name.
    ''' </summary>
    Public aMSSQL() As String = {"ACT7", "MSSQL$ACT7", "MSSQLAgent$ACT7", "SQLAgent$ACT7", "SQLCTR$ACT7"}

    'name of the log file
    Public sTempFolder As String
    ''' <summary>
    ''' Set outside this file's shown methods; the constructor writes through swLog right after
    ''' CreateLogFile.
    ''' </summary>
    Public sLogFile As String
    Public swLog As System.IO.StreamWriter

    'latest version of ACT
    Public nVersion As Decimal = 15
    ''' <summary>
    ''' Highest major version known to the tool; it matches the highest-numbered entry in
    ''' aFolderNames.
    ''' </summary>
    Public xMConfig As XmlDocument

    ''' <summary>
    ''' Holds file names for configuration work; only sMachineConfigName has a starting value.
    ''' </summary>
    Public sConfigFileName As String
    Public sSourceXmlFileName As String
    Public sMachineConfigName As String = "machine.config"
    ''' <summary>
    ''' The Windows MAX_PATH limit of 260 characters.
    ''' </summary>
    Public iMaxPath As Integer = 260
    Public sPublicKey As String = "ebf6b2ff4d0a08aa"
    Public bPolicy As Boolean = False
    Public bSAC As Boolean = False

    ''' <summary>
    ''' Assembly names kept in a fixed list for lookup.
    ''' </summary>
    Private aNativeImages As String() = {"ACT.UI.Common.Images", "Act.Application.Interop", "Act.CompositeExtensions", _
       "Act.CompositeExtensions.Unity", "Act.Data", "Act.Data.ActDb", "Act.Data.Resources", "Act.Devices.Conduit.Config", _
       "Act.Devices.Conduit.Records", "Act.Devices.Entities", "Act.Devices.Plugin", "Act.Devices.Synchronization", "Act.Devices.UI.Custom", "Act.Framework", _
       "Act.Framework.BusinessLink.LinkConnector.dll", "Act.Framework.BusinessLink.Messaging.dll", "Act.Framework.Businesslink.Synchronization", _
       "Act.Framework.ComponentModel", "Act.Framework.ComponentModel.Core", "Act.Framework.DataExchange", "Act.Framework.DataExchange.Act6", _
       "Act.Framework.DataExchange.OutlookSync", "Act.Framework.DataExchange.PalmReader", "Act.Framework.Interop", "Act.Framework.Messaging", "Act.Framework.StandaloneActivityRecurUtility", _
       "Act.Framework.Synchronization", "Act.Framework.Synchronization.Remoting", "Act.PluginFactory", "Act.Shared.Collections", "Act.Shared.ComponentModel", "Act.Shared.Config", _
       "Act.Shared.Diagnostics", "Act.Shared.Diagnostics.DefectLogger", "Act.Shared.FDO", "Act.Shared.Images", "Act.Shared.LicProvider", "Act.Shared.Licensing", _
       "Act.Shared.Localization", "Act.Shared.Messaging", "Act.Shared.Messaging.Types", "Act.Shared.UI.Utilities", "Act.Shared.Utilities", "Act.Shared.Win32", "Act.Shared.Windows.Forms", _
       "Act.Shared.Windows.Forms.NotificationItem", "Act.Shared.Windows.Forms.StyleEnforcer", "Act.UI", "Act.UI.Activities.Views", "Act.UI.Activities.Views.Shared", _
       "Act.UI.ActivityViews.Widgets.TimeSelector", "Act.UI.AdvancedQuery", "Act.UI.Calendar.Views", "Act.UI.Contacts.Views", "Act.UI.Core", "Act.UI.CriteriaDlg", _
       "Act.UI.Dashboard.Designer", "Act.UI.Dashboard.Designer.Common", "Act.UI.Dashboard.Designer.ControlContainer", "Act.UI.Dashboard.Designer.Interfaces", _
       "Act.UI.Dashboard.Designer.Loader", "Act.UI.Dashboard.Designer.View", "Act.UI.Dashboard.Views", "Act.UI.DataExchange", "Act.UI.DatabaseMaintenanceDialogs", _
       "Act.UI.Designer.Controls", "Act.UI.Designer.Conversion", "Act.UI.Designer.Layout", "Act.UI.Designer.Report", "Act.UI.Designer.Report.Data", "Act.UI.Designer.Report.Resources", _
       "Act.UI.Dialogs", "Act.UI.Email", "Act.UI.Export", "Act.UI.GroupCompanyPicker", "Act.UI.Groups.Views", "Act.UI.Import", _
       "Act.UI.LookupsResources", "Act.UI.Opportunities.Views", "Act.UI.PickList", "Act.UI.Preferences", "Act.UI.Remoting.Common", "Act.UI.SyncSetup", "Act.UI.Updater", "Act.UI.Widgets", _
       "Act.UI.WordProcessor", "Act.UI.WordProcessorDialogs"}

    ''' <summary>
    ''' Created in InitializeComponent; all of these are Nothing while the constructor's checks run.
    ''' </summary>
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents cbACT6 As System.Windows.Forms.CheckBox
    Friend WithEvents cbDemo As System.Windows.Forms.CheckBox
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    ''' <summary>
    ''' Attached to the form through its Menu property at the end of InitializeComponent.
    ''' </summary>
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.tbInstallPath = New System.Windows.Forms.TextBox()
        Me.lblPath = New System.Windows.Forms.Label()
        Me.btnUninstall = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbDemo = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.cbACT6 = New System.Windows.Forms.CheckBox()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'tbInstallPath
        '
        resources.ApplyResources(Me.tbInstallPath, "tbInstallPath")
        Me.tbInstallPath.Name = "tbInstallPath"
        '
        'lblPath
        '
        resources.ApplyResources(Me.lblPath, "lblPath")
        Me.lblPath.Name = "lblPath"
        '
        'btnUninstall
        '
        resources.ApplyResources(Me.btnUninstall, "btnUninstall")
        Me.btnUninstall.Name = "btnUninstall"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.Name = "btnClose"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbDemo
        '
        resources.ApplyResources(Me.cbDemo, "cbDemo")
        Me.cbDemo.Name = "cbDemo"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem2})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 0
        resources.ApplyResources(Me.MenuItem1, "MenuItem1")
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        resources.ApplyResources(Me.MenuItem2, "MenuItem2")
        '
        'cbACT6
        '
        resources.ApplyResources(Me.cbACT6, "cbACT6")
        Me.cbACT6.Name = "cbACT6"
        '
        'lblProgress
        '
        resources.ApplyResources(Me.lblProgress, "lblProgress")
        Me.lblProgress.Name = "lblProgress"
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        '
        'FolderBrowserDialog1
        '
        resources.ApplyResources(Me.FolderBrowserDialog1, "FolderBrowserDialog1")
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        '
        'Form1
        '
        Me.AcceptButton = Me.btnUninstall
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.cbACT6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbDemo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnUninstall)
        Me.Controls.Add(Me.tbInstallPath)
        Me.Controls.Add(Me.lblPath)
        Me.Menu = Me.MainMenu1
        Me.Name = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    ''' <summary>
    ''' Reads four user folder paths from the environment and stores them in the private fields.
    ''' Desktop and DesktopDirectory often match, but the first is the shell's desktop location and
    ''' the second is the file system folder behind it. Both are logged.
    ''' </summary>
    Public Sub SetVariables()

        ' GetFolderPath returns an empty string rather than throwing when a folder is not
        ' available.
        sDesktop = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        sProgramFiles = System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        sDesktopDir = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        ' Personal is the user's documents folder.
        sPersonalFolder = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal)

    End Sub

End Class
