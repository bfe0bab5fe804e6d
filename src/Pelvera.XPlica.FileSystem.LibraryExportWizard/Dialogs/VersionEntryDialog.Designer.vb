Option Explicit On 

Namespace Dialogs
Partial Class VersionEntryDialog
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlExportVersionEntry As System.Windows.Forms.Panel
    Friend WithEvents txtVersionFolderName As System.Windows.Forms.TextBox
    Friend WithEvents optLatestVersion As System.Windows.Forms.RadioButton
    Friend WithEvents optSpecificVersions As System.Windows.Forms.RadioButton
    Friend WithEvents optAllVersions As System.Windows.Forms.RadioButton
    Friend WithEvents lblVersionFolderName As System.Windows.Forms.Label
    Friend WithEvents txtVersionNoEnd As System.Windows.Forms.TextBox
    Friend WithEvents lblVersionNoEnd As System.Windows.Forms.Label
    Friend WithEvents txtVersionNoStart As System.Windows.Forms.TextBox
    Friend WithEvents lblVersionNoStart As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdApplyTo As System.Windows.Forms.Button
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlExportVersionEntry = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.cmdApplyTo = New System.Windows.Forms.Button
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtVersionNoEnd = New System.Windows.Forms.TextBox
        Me.lblVersionNoEnd = New System.Windows.Forms.Label
        Me.txtVersionNoStart = New System.Windows.Forms.TextBox
        Me.lblVersionNoStart = New System.Windows.Forms.Label
        Me.txtVersionFolderName = New System.Windows.Forms.TextBox
        Me.optLatestVersion = New System.Windows.Forms.RadioButton
        Me.optSpecificVersions = New System.Windows.Forms.RadioButton
        Me.optAllVersions = New System.Windows.Forms.RadioButton
        Me.lblVersionFolderName = New System.Windows.Forms.Label
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.pnlExportVersionEntry.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlExportVersionEntry
        '
        Me.pnlExportVersionEntry.Controls.Add(Me.Label1)
        Me.pnlExportVersionEntry.Controls.Add(Me.ActionPanel)
        Me.pnlExportVersionEntry.Controls.Add(Me.txtVersionNoEnd)
        Me.pnlExportVersionEntry.Controls.Add(Me.lblVersionNoEnd)
        Me.pnlExportVersionEntry.Controls.Add(Me.txtVersionNoStart)
        Me.pnlExportVersionEntry.Controls.Add(Me.lblVersionNoStart)
        Me.pnlExportVersionEntry.Controls.Add(Me.txtVersionFolderName)
        Me.pnlExportVersionEntry.Controls.Add(Me.optLatestVersion)
        Me.pnlExportVersionEntry.Controls.Add(Me.optSpecificVersions)
        Me.pnlExportVersionEntry.Controls.Add(Me.optAllVersions)
        Me.pnlExportVersionEntry.Controls.Add(Me.lblVersionFolderName)
        Me.pnlExportVersionEntry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlExportVersionEntry.Location = New System.Drawing.Point(0, 36)
        Me.pnlExportVersionEntry.Name = "pnlExportVersionEntry"
        Me.pnlExportVersionEntry.Size = New System.Drawing.Size(347, 166)
        Me.pnlExportVersionEntry.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label1.Location = New System.Drawing.Point(9, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Version &Settings:"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdApplyTo)
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 130)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(347, 36)
        Me.ActionPanel.TabIndex = 11
        '
        'cmdApplyTo
        '
        Me.cmdApplyTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApplyTo.Location = New System.Drawing.Point(6, 8)
        Me.cmdApplyTo.Name = "cmdApplyTo"
        Me.cmdApplyTo.TabIndex = 1
        Me.cmdApplyTo.Text = "&Apply To..."
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(347, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(265, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Enabled = False
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(185, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'txtVersionNoEnd
        '
        Me.txtVersionNoEnd.Enabled = False
        Me.txtVersionNoEnd.Location = New System.Drawing.Point(285, 51)
        Me.txtVersionNoEnd.Name = "txtVersionNoEnd"
        Me.txtVersionNoEnd.Size = New System.Drawing.Size(51, 21)
        Me.txtVersionNoEnd.TabIndex = 7
        Me.txtVersionNoEnd.Text = ""
        '
        'lblVersionNoEnd
        '
        Me.lblVersionNoEnd.AutoSize = True
        Me.lblVersionNoEnd.Enabled = False
        Me.lblVersionNoEnd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblVersionNoEnd.Location = New System.Drawing.Point(252, 51)
        Me.lblVersionNoEnd.Name = "lblVersionNoEnd"
        Me.lblVersionNoEnd.Size = New System.Drawing.Size(27, 17)
        Me.lblVersionNoEnd.TabIndex = 6
        Me.lblVersionNoEnd.Text = "End:"
        '
        'txtVersionNoStart
        '
        Me.txtVersionNoStart.Enabled = False
        Me.txtVersionNoStart.Location = New System.Drawing.Point(195, 51)
        Me.txtVersionNoStart.Name = "txtVersionNoStart"
        Me.txtVersionNoStart.Size = New System.Drawing.Size(51, 21)
        Me.txtVersionNoStart.TabIndex = 5
        Me.txtVersionNoStart.Text = ""
        '
        'lblVersionNoStart
        '
        Me.lblVersionNoStart.AutoSize = True
        Me.lblVersionNoStart.Enabled = False
        Me.lblVersionNoStart.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblVersionNoStart.Location = New System.Drawing.Point(159, 51)
        Me.lblVersionNoStart.Name = "lblVersionNoStart"
        Me.lblVersionNoStart.Size = New System.Drawing.Size(32, 17)
        Me.lblVersionNoStart.TabIndex = 4
        Me.lblVersionNoStart.Text = "Start:"
        '
        'txtVersionFolderName
        '
        Me.txtVersionFolderName.Enabled = False
        Me.txtVersionFolderName.Location = New System.Drawing.Point(138, 102)
        Me.txtVersionFolderName.Name = "txtVersionFolderName"
        Me.txtVersionFolderName.Size = New System.Drawing.Size(135, 21)
        Me.txtVersionFolderName.TabIndex = 10
        Me.txtVersionFolderName.Text = ""
        '
        'optLatestVersion
        '
        Me.optLatestVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optLatestVersion.Location = New System.Drawing.Point(138, 78)
        Me.optLatestVersion.Name = "optLatestVersion"
        Me.optLatestVersion.Size = New System.Drawing.Size(147, 18)
        Me.optLatestVersion.TabIndex = 8
        Me.optLatestVersion.TabStop = True
        Me.optLatestVersion.Tag = "2"
        Me.optLatestVersion.Text = "Export &latest version only"
        '
        'optSpecificVersions
        '
        Me.optSpecificVersions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optSpecificVersions.Location = New System.Drawing.Point(138, 30)
        Me.optSpecificVersions.Name = "optSpecificVersions"
        Me.optSpecificVersions.Size = New System.Drawing.Size(132, 18)
        Me.optSpecificVersions.TabIndex = 3
        Me.optSpecificVersions.Tag = "1"
        Me.optSpecificVersions.Text = "Export version &range"
        '
        'optAllVersions
        '
        Me.optAllVersions.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optAllVersions.Location = New System.Drawing.Point(138, 6)
        Me.optAllVersions.Name = "optAllVersions"
        Me.optAllVersions.Size = New System.Drawing.Size(111, 18)
        Me.optAllVersions.TabIndex = 2
        Me.optAllVersions.Tag = "0"
        Me.optAllVersions.Text = "&Export all versions"
        '
        'lblVersionFolderName
        '
        Me.lblVersionFolderName.AutoSize = True
        Me.lblVersionFolderName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblVersionFolderName.Location = New System.Drawing.Point(9, 102)
        Me.lblVersionFolderName.Name = "lblVersionFolderName"
        Me.lblVersionFolderName.Size = New System.Drawing.Size(112, 17)
        Me.lblVersionFolderName.TabIndex = 9
        Me.lblVersionFolderName.Text = "Version &Folder Name:"
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.GroupBox1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(347, 36)
        Me.BannerPanel.TabIndex = 2
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(5, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(334, 26)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify version settings for export"
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(347, 3)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'VersionEntryDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(347, 202)
        Me.Controls.Add(Me.pnlExportVersionEntry)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VersionEntryDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select file versions"
        Me.pnlExportVersionEntry.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class


End Namespace
