Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("BruteForceUninstaller.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property Act_Open() As String
            Get
                Return ResourceManager.GetString("Act_Open", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Act_Title() As String
            Get
                Return ResourceManager.GetString("Act_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Admin_Title() As String
            Get
                Return ResourceManager.GetString("Admin_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Admin_Warning() As String
            Get
                Return ResourceManager.GetString("Admin_Warning", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Browse_Title() As String
            Get
                Return ResourceManager.GetString("Browse_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonClose() As String
            Get
                Return ResourceManager.GetString("ButtonClose", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonLater() As String
            Get
                Return ResourceManager.GetString("ButtonLater", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonOK() As String
            Get
                Return ResourceManager.GetString("ButtonOK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonRestart() As String
            Get
                Return ResourceManager.GetString("ButtonRestart", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ButtonUninstall() As String
            Get
                Return ResourceManager.GetString("ButtonUninstall", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChangeDir() As String
            Get
                Return ResourceManager.GetString("ChangeDir", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Checkbox_Disclaimer() As String
            Get
                Return ResourceManager.GetString("Checkbox_Disclaimer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Checkbox_Log() As String
            Get
                Return ResourceManager.GetString("Checkbox_Log", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Checkbox_OK() As String
            Get
                Return ResourceManager.GetString("Checkbox_OK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Checkbox_Readme() As String
            Get
                Return ResourceManager.GetString("Checkbox_Readme", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Checkbox_Title() As String
            Get
                Return ResourceManager.GetString("Checkbox_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ChosenPath() As String
            Get
                Return ResourceManager.GetString("ChosenPath", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Close() As String
            Get
                Return ResourceManager.GetString("Close", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Close_OK() As String
            Get
                Return ResourceManager.GetString("Close_OK", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Closing_Title() As String
            Get
                Return ResourceManager.GetString("Closing_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DemoOther() As String
            Get
                Return ResourceManager.GetString("DemoOther", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property DemoVista() As String
            Get
                Return ResourceManager.GetString("DemoVista", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Disclaimer_Title() As String
            Get
                Return ResourceManager.GetString("Disclaimer_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ErrorMsg() As String
            Get
                Return ResourceManager.GetString("ErrorMsg", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Incorrect_No_Programs() As String
            Get
                Return ResourceManager.GetString("Incorrect_No_Programs", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Act6() As String
            Get
                Return ResourceManager.GetString("Label_Act6", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Browse() As String
            Get
                Return ResourceManager.GetString("Label_Browse", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Disclaimer1() As String
            Get
                Return ResourceManager.GetString("Label_Disclaimer1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Disclaimer2() As String
            Get
                Return ResourceManager.GetString("Label_Disclaimer2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Log() As String
            Get
                Return ResourceManager.GetString("Label_Log", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Path() As String
            Get
                Return ResourceManager.GetString("Label_Path", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Readme() As String
            Get
                Return ResourceManager.GetString("Label_Readme", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Reboot() As String
            Get
                Return ResourceManager.GetString("Label_Reboot", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_SQL() As String
            Get
                Return ResourceManager.GetString("Label_SQL", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Label_Time() As String
            Get
                Return ResourceManager.GetString("Label_Time", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Main_Title() As String
            Get
                Return ResourceManager.GetString("Main_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Menu_Disclaimer() As String
            Get
                Return ResourceManager.GetString("Menu_Disclaimer", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Menu_ReadMe() As String
            Get
                Return ResourceManager.GetString("Menu_ReadMe", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Microsoft_Open() As String
            Get
                Return ResourceManager.GetString("Microsoft_Open", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Microsoft_Title() As String
            Get
                Return ResourceManager.GetString("Microsoft_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property No_Checkbox() As String
            Get
                Return ResourceManager.GetString("No_Checkbox", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property No_Programs() As String
            Get
                Return ResourceManager.GetString("No_Programs", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property NoActFound() As String
            Get
                Return ResourceManager.GetString("NoActFound", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property OSDir() As String
            Get
                Return ResourceManager.GetString("OSDir", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressBegin() As String
            Get
                Return ResourceManager.GetString("ProgressBegin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressDemo() As String
            Get
                Return ResourceManager.GetString("ProgressDemo", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressEnd() As String
            Get
                Return ResourceManager.GetString("ProgressEnd", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressFolders() As String
            Get
                Return ResourceManager.GetString("ProgressFolders", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressIcons() As String
            Get
                Return ResourceManager.GetString("ProgressIcons", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressPath() As String
            Get
                Return ResourceManager.GetString("ProgressPath", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressPreferences() As String
            Get
                Return ResourceManager.GetString("ProgressPreferences", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressRegistry() As String
            Get
                Return ResourceManager.GetString("ProgressRegistry", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressService() As String
            Get
                Return ResourceManager.GetString("ProgressService", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressSQLFiles() As String
            Get
                Return ResourceManager.GetString("ProgressSQLFiles", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressSQLReg() As String
            Get
                Return ResourceManager.GetString("ProgressSQLReg", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ProgressWait() As String
            Get
                Return ResourceManager.GetString("ProgressWait", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Readme_Text() As String
            Get
                Return ResourceManager.GetString("Readme_Text", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Readme_Title() As String
            Get
                Return ResourceManager.GetString("Readme_Title", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property Reboot_Reminder() As String
            Get
                Return ResourceManager.GetString("Reboot_Reminder", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property RootDir() As String
            Get
                Return ResourceManager.GetString("RootDir", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property RootTitle() As String
            Get
                Return ResourceManager.GetString("RootTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property RunningTitle() As String
            Get
                Return ResourceManager.GetString("RunningTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SecurityErrorTitle() As String
            Get
                Return ResourceManager.GetString("SecurityErrorTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SplashScreenText() As String
            Get
                Return ResourceManager.GetString("SplashScreenText", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SplashScreenTitle() As String
            Get
                Return ResourceManager.GetString("SplashScreenTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLInvalid() As String
            Get
                Return ResourceManager.GetString("SQLInvalid", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SQLRunning() As String
            Get
                Return ResourceManager.GetString("SQLRunning", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SystemTitle() As String
            Get
                Return ResourceManager.GetString("SystemTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property UnRegister() As String
            Get
                Return ResourceManager.GetString("UnRegister", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property UnRegisterEnd() As String
            Get
                Return ResourceManager.GetString("UnRegisterEnd", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VersionMajor() As String
            Get
                Return ResourceManager.GetString("VersionMajor", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VersionMinor() As String
            Get
                Return ResourceManager.GetString("VersionMinor", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VersionTitle() As String
            Get
                Return ResourceManager.GetString("VersionTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property VersionTooNew() As String
            Get
                Return ResourceManager.GetString("VersionTooNew", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WebProduct() As String
            Get
                Return ResourceManager.GetString("WebProduct", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WebTitle() As String
            Get
                Return ResourceManager.GetString("WebTitle", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
