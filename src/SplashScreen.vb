Public Class SplashScreen
    Inherits System.Windows.Forms.Form

    Public Sub New()

        MyBase.New()
        InitializeComponent()

    End Sub

    ' Form1 shows the splash and calls Update before any message loop runs. Mono's Windows Forms
    ' draws a window only when its messages are handled, so Update handles them here as well.
    Public Shadows Sub Update()
        MyBase.Update()
        Application.DoEvents()
    End Sub

    Friend WithEvents lblSplash As System.Windows.Forms.Label

    Private Sub InitializeComponent()
        Me.lblSplash = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblSplash
        '
        Me.lblSplash.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSplash.Name = "lblSplash"
        Me.lblSplash.Text = My.Resources.SplashScreenText
        Me.lblSplash.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SplashScreen
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ClientSize = New System.Drawing.Size(360, 120)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblSplash)
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = My.Resources.SplashScreenTitle
        Me.ResumeLayout(False)

    End Sub

End Class
