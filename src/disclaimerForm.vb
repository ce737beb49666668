''' <summary>
''' Shows the disclaimer, with Form1.bFromMenu choosing its mode. From the menu, the tick box is
''' hidden and both buttons simply close the dialog. At start, OK needs the box ticked and then
''' stores ShowDisclaimer as "False" under the current user's ACT!Uninstaller key before closing,
''' while the close button ends the whole program.
''' </summary>
Public Class disclaimerForm
    Inherits System.Windows.Forms.Form

    Public Sub New()

        MyBase.New()
        InitializeComponent()

    End Sub

    Friend WithEvents lblDisclaimer1 As System.Windows.Forms.Label
    Friend WithEvents lblDisclaimer2 As System.Windows.Forms.Label
    Friend WithEvents cbDisclaimer As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblDisclaimer1 = New System.Windows.Forms.Label()
        Me.lblDisclaimer2 = New System.Windows.Forms.Label()
        Me.cbDisclaimer = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblDisclaimer1
        '
        Me.lblDisclaimer1.Location = New System.Drawing.Point(12, 12)
        Me.lblDisclaimer1.Name = "lblDisclaimer1"
        Me.lblDisclaimer1.Size = New System.Drawing.Size(396, 60)
        Me.lblDisclaimer1.Text = My.Resources.Label_Disclaimer1
        '
        'lblDisclaimer2
        '
        Me.lblDisclaimer2.Location = New System.Drawing.Point(12, 78)
        Me.lblDisclaimer2.Name = "lblDisclaimer2"
        Me.lblDisclaimer2.Size = New System.Drawing.Size(396, 48)
        Me.lblDisclaimer2.Text = My.Resources.Label_Disclaimer2
        '
        'cbDisclaimer
        '
        Me.cbDisclaimer.AutoSize = True
        Me.cbDisclaimer.Location = New System.Drawing.Point(12, 132)
        Me.cbDisclaimer.Name = "cbDisclaimer"
        Me.cbDisclaimer.TabIndex = 0
        Me.cbDisclaimer.Text = My.Resources.Checkbox_Disclaimer
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(232, 164)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(84, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = My.Resources.ButtonOK
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(324, 164)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(84, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = My.Resources.ButtonClose
        '
        'disclaimerForm
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ClientSize = New System.Drawing.Size(420, 199)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblDisclaimer1)
        Me.Controls.Add(Me.lblDisclaimer2)
        Me.Controls.Add(Me.cbDisclaimer)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "disclaimerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = My.Resources.Disclaimer_Title
        Me.ResumeLayout(False)
        Me.PerformLayout()

        ' Opened from the menu, the disclaimer is only read again.
        Me.cbDisclaimer.Visible = Not Form1.bFromMenu

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        If Form1.bFromMenu Then
            Close()
        ElseIf cbDisclaimer.Checked Then
            ' CheckForDisclaimer reads this value, so later starts show the readme instead.
            Dim oKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\Act\ACT!Uninstaller")
            oKey.SetValue("ShowDisclaimer", "False")
            oKey.Close()
            Close()
        Else
            ' The dialog stays open after this message, so at start the only ways on are ticking
            ' the box and pressing OK, or ending the program with the close button.
            MsgBox(My.Resources.No_Checkbox, , My.Resources.Checkbox_Title)
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' At start, not accepting the disclaimer ends the program.
        If Form1.bFromMenu Then
            Close()
        Else
            End
        End If

    End Sub

End Class
