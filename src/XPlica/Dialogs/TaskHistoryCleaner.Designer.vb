Namespace Dialogs
Partial Class TaskHistoryCleaner
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdCleanup As System.Windows.Forms.Button
    Friend WithEvents chkRetainByRuns As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetainByDays As System.Windows.Forms.CheckBox
    Friend WithEvents txtRetainByRuns As System.Windows.Forms.TextBox
    Friend WithEvents txtRetainByDays As System.Windows.Forms.TextBox
    Friend WithEvents lblRetainByRuns As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents lblRetainByDays As System.Windows.Forms.Label
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents CleanupProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents Seperator2 As System.Windows.Forms.GroupBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.cmdCleanup = New System.Windows.Forms.Button
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.txtRetainByRuns = New System.Windows.Forms.TextBox
        Me.CleanupProgress = New System.Windows.Forms.ProgressBar
        Me.Seperator2 = New System.Windows.Forms.GroupBox
        Me.txtRetainByDays = New System.Windows.Forms.TextBox
        Me.chkRetainByRuns = New System.Windows.Forms.CheckBox
        Me.chkRetainByDays = New System.Windows.Forms.CheckBox
        Me.lblRetainByRuns = New System.Windows.Forms.Label
        Me.lblRetainByDays = New System.Windows.Forms.Label
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCleanup)
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdClose)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 152)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
        Me.ActionPanel.TabIndex = 9
        '
        'cmdCleanup
        '
        Me.cmdCleanup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCleanup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCleanup.Location = New System.Drawing.Point(156, 8)
        Me.cmdCleanup.Name = "cmdCleanup"
        Me.cmdCleanup.TabIndex = 1
        Me.cmdCleanup.Text = "&Cleanup"
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(324, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(240, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "C&lose"
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(4, 4)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(315, 40)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "This cleanup utility will clear task history and related files. Specify a relevan" & _
            "t value to maintain task history."
        '
        'txtRetainByRuns
        '
        Me.txtRetainByRuns.Location = New System.Drawing.Point(160, 52)
        Me.txtRetainByRuns.Name = "txtRetainByRuns"
        Me.txtRetainByRuns.Size = New System.Drawing.Size(56, 21)
        Me.txtRetainByRuns.TabIndex = 4
        Me.txtRetainByRuns.Text = "7"
        '
        'CleanupProgress
        '
        Me.CleanupProgress.Location = New System.Drawing.Point(8, 128)
        Me.CleanupProgress.Name = "CleanupProgress"
        Me.CleanupProgress.Size = New System.Drawing.Size(304, 16)
        Me.CleanupProgress.TabIndex = 8
        Me.CleanupProgress.Visible = False
        '
        'Seperator2
        '
        Me.Seperator2.Location = New System.Drawing.Point(0, 40)
        Me.Seperator2.Name = "Seperator2"
        Me.Seperator2.Size = New System.Drawing.Size(324, 4)
        Me.Seperator2.TabIndex = 1
        Me.Seperator2.TabStop = False
        '
        'txtRetainByDays
        '
        Me.txtRetainByDays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRetainByDays.Location = New System.Drawing.Point(160, 80)
        Me.txtRetainByDays.Name = "txtRetainByDays"
        Me.txtRetainByDays.Size = New System.Drawing.Size(56, 21)
        Me.txtRetainByDays.TabIndex = 7
        Me.txtRetainByDays.Text = "7"
        '
        'chkRetainByRuns
        '
        Me.chkRetainByRuns.Checked = True
        Me.chkRetainByRuns.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRetainByRuns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRetainByRuns.Location = New System.Drawing.Point(8, 52)
        Me.chkRetainByRuns.Name = "chkRetainByRuns"
        Me.chkRetainByRuns.Size = New System.Drawing.Size(148, 24)
        Me.chkRetainByRuns.TabIndex = 2
        Me.chkRetainByRuns.Text = "&Retain task history for last"
        '
        'chkRetainByDays
        '
        Me.chkRetainByDays.Checked = True
        Me.chkRetainByDays.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRetainByDays.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRetainByDays.Location = New System.Drawing.Point(8, 80)
        Me.chkRetainByDays.Name = "chkRetainByDays"
        Me.chkRetainByDays.Size = New System.Drawing.Size(148, 24)
        Me.chkRetainByDays.TabIndex = 5
        Me.chkRetainByDays.Text = "R&etain task history for last"
        '
        'lblRetainByRuns
        '
        Me.lblRetainByRuns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRetainByRuns.Location = New System.Drawing.Point(220, 56)
        Me.lblRetainByRuns.Name = "lblRetainByRuns"
        Me.lblRetainByRuns.Size = New System.Drawing.Size(72, 16)
        Me.lblRetainByRuns.TabIndex = 3
        Me.lblRetainByRuns.Text = "runs only"
        '
        'lblRetainByDays
        '
        Me.lblRetainByDays.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRetainByDays.Location = New System.Drawing.Point(220, 84)
        Me.lblRetainByDays.Name = "lblRetainByDays"
        Me.lblRetainByDays.Size = New System.Drawing.Size(72, 16)
        Me.lblRetainByDays.TabIndex = 6
        Me.lblRetainByDays.Text = "days only"
        '
        'lblTaskName
        '
        Me.lblTaskName.Location = New System.Drawing.Point(8, 112)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(304, 16)
        Me.lblTaskName.TabIndex = 10
        '
        'TaskHistoryCleaner
        '
        Me.AcceptButton = Me.cmdCleanup
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(324, 188)
        Me.Controls.Add(Me.lblTaskName)
        Me.Controls.Add(Me.lblRetainByDays)
        Me.Controls.Add(Me.lblRetainByRuns)
        Me.Controls.Add(Me.chkRetainByDays)
        Me.Controls.Add(Me.chkRetainByRuns)
        Me.Controls.Add(Me.Seperator2)
        Me.Controls.Add(Me.CleanupProgress)
        Me.Controls.Add(Me.txtRetainByDays)
        Me.Controls.Add(Me.txtRetainByRuns)
        Me.Controls.Add(Me.BannerLabel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TaskHistoryCleaner"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Cleanup History"
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
