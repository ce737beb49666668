''' <summary>
''' Shows a read-only readme text, with Form1.bFromMenu choosing its mode. From the menu, the tick
''' box is hidden and both buttons simply close the dialog. At start, OK closes it only once the box
''' is ticked, and the close button ends the program.
''' </summary>
Public Class readmeForm
    Inherits System.Windows.Forms.Form

    Public Sub New()

        MyBase.New()
        InitializeComponent()

    End Sub

    Friend WithEvents lblReadme As System.Windows.Forms.Label
    Friend WithEvents tbReadme As System.Windows.Forms.TextBox
    Friend WithEvents cbReadme As System.Windows.Forms.CheckBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblReadme = New System.Windows.Forms.Label()
        Me.tbReadme = New System.Windows.Forms.TextBox()
        Me.cbReadme = New System.Windows.Forms.CheckBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblReadme
        '
        Me.lblReadme.AutoSize = True
        Me.lblReadme.Location = New System.Drawing.Point(12, 12)
        Me.lblReadme.Name = "lblReadme"
        Me.lblReadme.Text = My.Resources.Label_Readme
        '
        'tbReadme
        '
        Me.tbReadme.Location = New System.Drawing.Point(12, 34)
        Me.tbReadme.Multiline = True
        Me.tbReadme.Name = "tbReadme"
        Me.tbReadme.ReadOnly = True
        Me.tbReadme.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbReadme.Size = New System.Drawing.Size(456, 200)
        Me.tbReadme.TabStop = False
        Me.tbReadme.Text = My.Resources.Readme_Text
        '
        'cbReadme
        '
        Me.cbReadme.AutoSize = True
        Me.cbReadme.Location = New System.Drawing.Point(12, 242)
        Me.cbReadme.Name = "cbReadme"
        Me.cbReadme.TabIndex = 0
        Me.cbReadme.Text = My.Resources.Checkbox_Readme
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(292, 272)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(84, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = My.Resources.ButtonOK
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(384, 272)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(84, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = My.Resources.ButtonClose
        '
        'readmeForm
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ClientSize = New System.Drawing.Size(480, 307)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblReadme)
        Me.Controls.Add(Me.tbReadme)
        Me.Controls.Add(Me.cbReadme)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "readmeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = My.Resources.Readme_Title
        Me.ResumeLayout(False)
        Me.PerformLayout()

        ' Opened from the menu, the readme is only read again.
        Me.cbReadme.Visible = Not Form1.bFromMenu

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' At start the box must be ticked, since the uninstall logs that the readme was read.
        If Form1.bFromMenu Or cbReadme.Checked Then
            Close()
        Else
            ' Unlike the disclaimer's OK, this writes nothing to the registry, and the dialog
            ' stays open until the box is ticked or the program is ended.
            MsgBox(My.Resources.No_Checkbox, , My.Resources.Checkbox_Title)
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        ' At start, closing the readme ends the program.
        If Form1.bFromMenu Then
            Close()
        Else
            End
        End If

    End Sub

End Class
