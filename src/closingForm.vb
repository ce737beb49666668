''' <summary>
''' Shows the final dialog once the uninstall ends. On load it reads its owner's log path and
''' restart flag, and the restart reminder appears only when bReboot is set. OK just closes it.
''' </summary>
Public Class closingForm
    Inherits System.Windows.Forms.Form

    Public Sub New()

        MyBase.New()
        InitializeComponent()

    End Sub

    Friend WithEvents lblLog As System.Windows.Forms.Label
    Friend WithEvents lblReboot As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lblLog = New System.Windows.Forms.Label()
        Me.lblReboot = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblLog
        '
        Me.lblLog.Location = New System.Drawing.Point(12, 12)
        Me.lblLog.Name = "lblLog"
        Me.lblLog.Size = New System.Drawing.Size(396, 48)
        '
        'lblReboot
        '
        Me.lblReboot.Location = New System.Drawing.Point(12, 66)
        Me.lblReboot.Name = "lblReboot"
        Me.lblReboot.Size = New System.Drawing.Size(396, 32)
        Me.lblReboot.Text = My.Resources.Reboot_Reminder
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(324, 106)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(84, 23)
        Me.btnOK.Text = My.Resources.ButtonOK
        '
        'closingForm
        '
        Me.AcceptButton = Me.btnOK
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.ClientSize = New System.Drawing.Size(420, 141)
        Me.Controls.Add(Me.lblLog)
        Me.Controls.Add(Me.lblReboot)
        Me.Controls.Add(Me.btnOK)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "closingForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = My.Resources.Closing_Title
        Me.ResumeLayout(False)

    End Sub

    Private Sub closingForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The owner is the main form, which holds the log's path and whether a restart is needed.
        Dim oMain As Form1 = CType(Me.Owner, Form1)
        ' If no owner is set, oMain is Nothing and this line throws; an owner of another type
        ' already fails at the cast above.
        lblLog.Text = My.Resources.Label_Log & oMain.sLogFile
        lblReboot.Visible = oMain.bReboot

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub

End Class
