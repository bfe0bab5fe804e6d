Partial Class FileSettings
    Inherits WizardPage

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlFileSetting = New System.Windows.Forms.Panel
        Me.lblFilesTitle = New System.Windows.Forms.Label
        Me.optDontOverwrite = New System.Windows.Forms.RadioButton
        Me.optCreateNewVersion = New System.Windows.Forms.RadioButton
        Me.optOverwrite = New System.Windows.Forms.RadioButton
        Me.grpNewVersion = New System.Windows.Forms.GroupBox
        Me.pnlCurrentUser = New System.Windows.Forms.Panel
        Me.lblCurrentUser = New System.Windows.Forms.Label
        Me.optCULeaveAsIs = New System.Windows.Forms.RadioButton
        Me.optCUCheckIn = New System.Windows.Forms.RadioButton
        Me.optCUCancelCheckout = New System.Windows.Forms.RadioButton
        Me.lblAlreadyCheckedOut = New System.Windows.Forms.Label
        Me.pnlAnotherUser = New System.Windows.Forms.Panel
        Me.lblAnotherUser = New System.Windows.Forms.Label
        Me.optAULeaveAsIs = New System.Windows.Forms.RadioButton
        Me.optAUCancelCheckout = New System.Windows.Forms.RadioButton
        Me.pnlFileSetting.SuspendLayout()
        Me.grpNewVersion.SuspendLayout()
        Me.pnlCurrentUser.SuspendLayout()
        Me.pnlAnotherUser.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlFileSetting
        '
        Me.pnlFileSetting.Controls.Add(Me.lblFilesTitle)
        Me.pnlFileSetting.Controls.Add(Me.optDontOverwrite)
        Me.pnlFileSetting.Controls.Add(Me.optCreateNewVersion)
        Me.pnlFileSetting.Controls.Add(Me.optOverwrite)
        Me.pnlFileSetting.Controls.Add(Me.grpNewVersion)
        Me.pnlFileSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlFileSetting.Location = New System.Drawing.Point(0, 0)
        Me.pnlFileSetting.Name = "pnlFileSetting"
        Me.pnlFileSetting.Size = New System.Drawing.Size(534, 214)
        Me.pnlFileSetting.TabIndex = 0
        '
        'lblFilesTitle
        '
        Me.lblFilesTitle.AutoSize = True
        Me.lblFilesTitle.Location = New System.Drawing.Point(2, 2)
        Me.lblFilesTitle.Name = "lblFilesTitle"
        Me.lblFilesTitle.Size = New System.Drawing.Size(330, 17)
        Me.lblFilesTitle.TabIndex = 0
        Me.lblFilesTitle.Text = "If a file with same name already exists in the destination location"
        '
        'optDontOverwrite
        '
        Me.optDontOverwrite.Checked = True
        Me.optDontOverwrite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDontOverwrite.Location = New System.Drawing.Point(8, 18)
        Me.optDontOverwrite.Name = "optDontOverwrite"
        Me.optDontOverwrite.Size = New System.Drawing.Size(98, 18)
        Me.optDontOverwrite.TabIndex = 1
        Me.optDontOverwrite.TabStop = True
        Me.optDontOverwrite.Text = "Don't overwrite "
        '
        'optCreateNewVersion
        '
        Me.optCreateNewVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCreateNewVersion.Location = New System.Drawing.Point(8, 58)
        Me.optCreateNewVersion.Name = "optCreateNewVersion"
        Me.optCreateNewVersion.Size = New System.Drawing.Size(128, 18)
        Me.optCreateNewVersion.TabIndex = 3
        Me.optCreateNewVersion.Text = "Create new version"
        '
        'optOverwrite
        '
        Me.optOverwrite.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optOverwrite.Location = New System.Drawing.Point(8, 38)
        Me.optOverwrite.Name = "optOverwrite"
        Me.optOverwrite.Size = New System.Drawing.Size(96, 18)
        Me.optOverwrite.TabIndex = 2
        Me.optOverwrite.Text = "Overwrite file"
        '
        'grpNewVersion
        '
        Me.grpNewVersion.Controls.Add(Me.pnlCurrentUser)
        Me.grpNewVersion.Controls.Add(Me.lblAlreadyCheckedOut)
        Me.grpNewVersion.Controls.Add(Me.pnlAnotherUser)
        Me.grpNewVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpNewVersion.Location = New System.Drawing.Point(26, 70)
        Me.grpNewVersion.Name = "grpNewVersion"
        Me.grpNewVersion.Size = New System.Drawing.Size(420, 142)
        Me.grpNewVersion.TabIndex = 7
        Me.grpNewVersion.TabStop = False
        '
        'pnlCurrentUser
        '
        Me.pnlCurrentUser.Controls.Add(Me.lblCurrentUser)
        Me.pnlCurrentUser.Controls.Add(Me.optCULeaveAsIs)
        Me.pnlCurrentUser.Controls.Add(Me.optCUCheckIn)
        Me.pnlCurrentUser.Controls.Add(Me.optCUCancelCheckout)
        Me.pnlCurrentUser.Enabled = False
        Me.pnlCurrentUser.Location = New System.Drawing.Point(10, 24)
        Me.pnlCurrentUser.Name = "pnlCurrentUser"
        Me.pnlCurrentUser.Size = New System.Drawing.Size(408, 66)
        Me.pnlCurrentUser.TabIndex = 5
        '
        'lblCurrentUser
        '
        Me.lblCurrentUser.AutoSize = True
        Me.lblCurrentUser.Location = New System.Drawing.Point(30, 6)
        Me.lblCurrentUser.Name = "lblCurrentUser"
        Me.lblCurrentUser.Size = New System.Drawing.Size(126, 17)
        Me.lblCurrentUser.TabIndex = 0
        Me.lblCurrentUser.Text = "currently logged on user"
        '
        'optCULeaveAsIs
        '
        Me.optCULeaveAsIs.Checked = True
        Me.optCULeaveAsIs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCULeaveAsIs.Location = New System.Drawing.Point(162, 6)
        Me.optCULeaveAsIs.Name = "optCULeaveAsIs"
        Me.optCULeaveAsIs.Size = New System.Drawing.Size(75, 18)
        Me.optCULeaveAsIs.TabIndex = 1
        Me.optCULeaveAsIs.TabStop = True
        Me.optCULeaveAsIs.Text = "Leave as is"
        '
        'optCUCheckIn
        '
        Me.optCUCheckIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCUCheckIn.Location = New System.Drawing.Point(162, 26)
        Me.optCUCheckIn.Name = "optCUCheckIn"
        Me.optCUCheckIn.Size = New System.Drawing.Size(204, 18)
        Me.optCUCheckIn.TabIndex = 2
        Me.optCUCheckIn.Text = "Checkin file && create new version"
        '
        'optCUCancelCheckout
        '
        Me.optCUCancelCheckout.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCUCancelCheckout.Location = New System.Drawing.Point(162, 46)
        Me.optCUCancelCheckout.Name = "optCUCancelCheckout"
        Me.optCUCancelCheckout.Size = New System.Drawing.Size(242, 18)
        Me.optCUCancelCheckout.TabIndex = 3
        Me.optCUCancelCheckout.Text = "Cancel Checkout file && create new version"
        '
        'lblAlreadyCheckedOut
        '
        Me.lblAlreadyCheckedOut.AutoSize = True
        Me.lblAlreadyCheckedOut.Enabled = False
        Me.lblAlreadyCheckedOut.Location = New System.Drawing.Point(4, 10)
        Me.lblAlreadyCheckedOut.Name = "lblAlreadyCheckedOut"
        Me.lblAlreadyCheckedOut.Size = New System.Drawing.Size(164, 17)
        Me.lblAlreadyCheckedOut.TabIndex = 4
        Me.lblAlreadyCheckedOut.Text = "If file is already checked out by,"
        '
        'pnlAnotherUser
        '
        Me.pnlAnotherUser.Controls.Add(Me.lblAnotherUser)
        Me.pnlAnotherUser.Controls.Add(Me.optAULeaveAsIs)
        Me.pnlAnotherUser.Controls.Add(Me.optAUCancelCheckout)
        Me.pnlAnotherUser.Enabled = False
        Me.pnlAnotherUser.Location = New System.Drawing.Point(10, 90)
        Me.pnlAnotherUser.Name = "pnlAnotherUser"
        Me.pnlAnotherUser.Size = New System.Drawing.Size(408, 48)
        Me.pnlAnotherUser.TabIndex = 6
        '
        'lblAnotherUser
        '
        Me.lblAnotherUser.AutoSize = True
        Me.lblAnotherUser.Location = New System.Drawing.Point(88, 6)
        Me.lblAnotherUser.Name = "lblAnotherUser"
        Me.lblAnotherUser.Size = New System.Drawing.Size(68, 17)
        Me.lblAnotherUser.TabIndex = 0
        Me.lblAnotherUser.Text = "another user"
        '
        'optAULeaveAsIs
        '
        Me.optAULeaveAsIs.Checked = True
        Me.optAULeaveAsIs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAULeaveAsIs.Location = New System.Drawing.Point(162, 6)
        Me.optAULeaveAsIs.Name = "optAULeaveAsIs"
        Me.optAULeaveAsIs.Size = New System.Drawing.Size(75, 18)
        Me.optAULeaveAsIs.TabIndex = 1
        Me.optAULeaveAsIs.TabStop = True
        Me.optAULeaveAsIs.Text = "Leave as is"
        '
        'optAUCancelCheckout
        '
        Me.optAUCancelCheckout.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAUCancelCheckout.Location = New System.Drawing.Point(162, 26)
        Me.optAUCancelCheckout.Name = "optAUCancelCheckout"
        Me.optAUCancelCheckout.Size = New System.Drawing.Size(242, 18)
        Me.optAUCancelCheckout.TabIndex = 2
        Me.optAUCancelCheckout.Text = "Cancel Checkout file && create new version"
        '
        'FileSettings
        '
        Me.Controls.Add(Me.pnlFileSetting)
        Me.Name = "FileSettings"
        Me.ViewDescription = "Specify options for existing file names in the destination location." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ViewTitle = "File settings"
        Me.pnlFileSetting.ResumeLayout(False)
        Me.grpNewVersion.ResumeLayout(False)
        Me.pnlCurrentUser.ResumeLayout(False)
        Me.pnlAnotherUser.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlFileSetting As System.Windows.Forms.Panel
    Friend WithEvents lblFilesTitle As System.Windows.Forms.Label
    Friend WithEvents lblAlreadyCheckedOut As System.Windows.Forms.Label
    Friend WithEvents optAUCancelCheckout As System.Windows.Forms.RadioButton
    Friend WithEvents optAULeaveAsIs As System.Windows.Forms.RadioButton
    Friend WithEvents optCUCancelCheckout As System.Windows.Forms.RadioButton
    Friend WithEvents optCUCheckIn As System.Windows.Forms.RadioButton
    Friend WithEvents optCULeaveAsIs As System.Windows.Forms.RadioButton
    Friend WithEvents optDontOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents optCreateNewVersion As System.Windows.Forms.RadioButton
    Friend WithEvents optOverwrite As System.Windows.Forms.RadioButton
    Friend WithEvents pnlAnotherUser As System.Windows.Forms.Panel
    Friend WithEvents pnlCurrentUser As System.Windows.Forms.Panel
    Friend WithEvents lblAnotherUser As System.Windows.Forms.Label
    Friend WithEvents lblCurrentUser As System.Windows.Forms.Label
    Friend WithEvents grpNewVersion As System.Windows.Forms.GroupBox

End Class
