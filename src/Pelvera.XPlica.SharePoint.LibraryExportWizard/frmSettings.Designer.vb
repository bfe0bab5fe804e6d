Option Strict Off
Option Explicit On
Partial Friend Class frmSettings
	Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	Friend WithEvents pnlTitle As System.Windows.Forms.Panel
	Friend WithEvents lblTitle As System.Windows.Forms.Label
	Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
	Friend WithEvents pnlBody As System.Windows.Forms.Panel
	Friend WithEvents pnlButtons As System.Windows.Forms.Panel
	Friend WithEvents tabCtrlSettings As System.Windows.Forms.TabControl
	Friend WithEvents tabPgColumns As System.Windows.Forms.TabPage
	Friend WithEvents tabPgFileSetting As System.Windows.Forms.TabPage
	Friend WithEvents tabpgVersion As System.Windows.Forms.TabPage
	Friend WithEvents cmdCancel As System.Windows.Forms.Button
	Friend WithEvents cmdOK As System.Windows.Forms.Button
	Friend WithEvents optColumnsNone As System.Windows.Forms.RadioButton
	Friend WithEvents optColumnsSelected As System.Windows.Forms.RadioButton
	Friend WithEvents optColumnsAll As System.Windows.Forms.RadioButton
	Friend WithEvents pnlFileSetting As System.Windows.Forms.Panel
	Friend WithEvents lblFilesTitle As System.Windows.Forms.Label
	Friend WithEvents grpFilesCheckedOutByAnotherUser As System.Windows.Forms.GroupBox
	Friend WithEvents optFilesAnotherUserCancelCheckOut As System.Windows.Forms.RadioButton
	Friend WithEvents optFilesAnotherUserLeaveAsIs As System.Windows.Forms.RadioButton
	Friend WithEvents grpFilesCheckedOutByCurrentUser As System.Windows.Forms.GroupBox
	Friend WithEvents optFilesCurrentUserCancelCheckOut As System.Windows.Forms.RadioButton
	Friend WithEvents optFilesCurrentUserCheckIn As System.Windows.Forms.RadioButton
	Friend WithEvents optFilesCurrentUserLeaveAsIs As System.Windows.Forms.RadioButton
	Friend WithEvents lblAlreadyCheckedOut As System.Windows.Forms.Label
	Friend WithEvents optFilesNoOverwrite As System.Windows.Forms.RadioButton
	Friend WithEvents optFilesNewVersion As System.Windows.Forms.RadioButton
	Friend WithEvents optFilesOverwrite As System.Windows.Forms.RadioButton
	Friend WithEvents pnlVersionSetting As System.Windows.Forms.Panel
	Friend WithEvents optVersionCurrent As System.Windows.Forms.RadioButton
	Friend WithEvents optVersionAll As System.Windows.Forms.RadioButton
	Friend WithEvents lblVersion As System.Windows.Forms.Label
	Friend WithEvents lblDestinationVersion As System.Windows.Forms.Label
	Friend WithEvents lvwColumns As System.Windows.Forms.ListView
	Friend WithEvents lvwColHdr As System.Windows.Forms.ColumnHeader
	Friend WithEvents lvwColHdrType As System.Windows.Forms.ColumnHeader
	Friend Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmSettings))
		Me.pnlTitle = New System.Windows.Forms.Panel
		Me.lblTitle = New System.Windows.Forms.Label
		Me.grpSep1 = New System.Windows.Forms.GroupBox
		Me.pnlBody = New System.Windows.Forms.Panel
		Me.tabCtrlSettings = New System.Windows.Forms.TabControl
		Me.tabPgColumns = New System.Windows.Forms.TabPage
		Me.lvwColumns = New System.Windows.Forms.ListView
		Me.lvwColHdr = New System.Windows.Forms.ColumnHeader
		Me.lvwColHdrType = New System.Windows.Forms.ColumnHeader
		Me.optColumnsNone = New System.Windows.Forms.RadioButton
		Me.optColumnsSelected = New System.Windows.Forms.RadioButton
		Me.optColumnsAll = New System.Windows.Forms.RadioButton
		Me.tabPgFileSetting = New System.Windows.Forms.TabPage
		Me.pnlFileSetting = New System.Windows.Forms.Panel
		Me.lblFilesTitle = New System.Windows.Forms.Label
		Me.grpFilesCheckedOutByAnotherUser = New System.Windows.Forms.GroupBox
		Me.optFilesAnotherUserCancelCheckOut = New System.Windows.Forms.RadioButton
		Me.optFilesAnotherUserLeaveAsIs = New System.Windows.Forms.RadioButton
		Me.grpFilesCheckedOutByCurrentUser = New System.Windows.Forms.GroupBox
		Me.optFilesCurrentUserCancelCheckOut = New System.Windows.Forms.RadioButton
		Me.optFilesCurrentUserCheckIn = New System.Windows.Forms.RadioButton
		Me.optFilesCurrentUserLeaveAsIs = New System.Windows.Forms.RadioButton
		Me.lblAlreadyCheckedOut = New System.Windows.Forms.Label
		Me.optFilesNoOverwrite = New System.Windows.Forms.RadioButton
		Me.optFilesNewVersion = New System.Windows.Forms.RadioButton
		Me.optFilesOverwrite = New System.Windows.Forms.RadioButton
		Me.tabpgVersion = New System.Windows.Forms.TabPage
		Me.pnlVersionSetting = New System.Windows.Forms.Panel
		Me.lblDestinationVersion = New System.Windows.Forms.Label
		Me.lblVersion = New System.Windows.Forms.Label
		Me.optVersionCurrent = New System.Windows.Forms.RadioButton
		Me.optVersionAll = New System.Windows.Forms.RadioButton
		Me.pnlButtons = New System.Windows.Forms.Panel
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.pnlTitle.SuspendLayout()
		Me.pnlBody.SuspendLayout()
		Me.tabCtrlSettings.SuspendLayout()
		Me.tabPgColumns.SuspendLayout()
		Me.tabPgFileSetting.SuspendLayout()
		Me.pnlFileSetting.SuspendLayout()
		Me.grpFilesCheckedOutByAnotherUser.SuspendLayout()
		Me.grpFilesCheckedOutByCurrentUser.SuspendLayout()
		Me.tabpgVersion.SuspendLayout()
		Me.pnlVersionSetting.SuspendLayout()
		Me.pnlButtons.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlTitle
		'
		Me.pnlTitle.Controls.Add(Me.lblTitle)
		Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
		Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
		Me.pnlTitle.Name = "pnlTitle"
		Me.pnlTitle.Size = New System.Drawing.Size(364, 16)
		Me.pnlTitle.TabIndex = 0
		'
		'lblTitle
		'
		Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblTitle.Location = New System.Drawing.Point(0, 0)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.Size = New System.Drawing.Size(364, 16)
		Me.lblTitle.TabIndex = 0
		Me.lblTitle.Text = "Specify column, file and version settings."
		'
		'grpSep1
		'
		Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Top
		Me.grpSep1.Location = New System.Drawing.Point(0, 16)
		Me.grpSep1.Name = "grpSep1"
		Me.grpSep1.Size = New System.Drawing.Size(364, 3)
		Me.grpSep1.TabIndex = 1
		Me.grpSep1.TabStop = False
		'
		'pnlBody
		'
		Me.pnlBody.Controls.Add(Me.tabCtrlSettings)
		Me.pnlBody.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlBody.DockPadding.Bottom = 2
		Me.pnlBody.DockPadding.Left = 4
		Me.pnlBody.DockPadding.Right = 4
		Me.pnlBody.DockPadding.Top = 4
		Me.pnlBody.Location = New System.Drawing.Point(0, 19)
		Me.pnlBody.Name = "pnlBody"
		Me.pnlBody.Size = New System.Drawing.Size(364, 280)
		Me.pnlBody.TabIndex = 2
		'
		'tabCtrlSettings
		'
		Me.tabCtrlSettings.Controls.Add(Me.tabPgColumns)
		Me.tabCtrlSettings.Controls.Add(Me.tabPgFileSetting)
		Me.tabCtrlSettings.Controls.Add(Me.tabpgVersion)
		Me.tabCtrlSettings.Dock = System.Windows.Forms.DockStyle.Fill
		Me.tabCtrlSettings.Location = New System.Drawing.Point(4, 4)
		Me.tabCtrlSettings.Multiline = True
		Me.tabCtrlSettings.Name = "tabCtrlSettings"
		Me.tabCtrlSettings.SelectedIndex = 0
		Me.tabCtrlSettings.Size = New System.Drawing.Size(356, 274)
		Me.tabCtrlSettings.TabIndex = 0
		'
		'tabPgColumns
		'
		Me.tabPgColumns.Controls.Add(Me.lvwColumns)
		Me.tabPgColumns.Controls.Add(Me.optColumnsNone)
		Me.tabPgColumns.Controls.Add(Me.optColumnsSelected)
		Me.tabPgColumns.Controls.Add(Me.optColumnsAll)
		Me.tabPgColumns.Location = New System.Drawing.Point(4, 22)
		Me.tabPgColumns.Name = "tabPgColumns"
		Me.tabPgColumns.Size = New System.Drawing.Size(348, 248)
		Me.tabPgColumns.TabIndex = 0
		Me.tabPgColumns.Text = "Columns"
		'
		'lvwColumns
		'
		Me.lvwColumns.CheckBoxes = True
		Me.lvwColumns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwColHdr, Me.lvwColHdrType})
		Me.lvwColumns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
		Me.lvwColumns.Location = New System.Drawing.Point(24, 76)
		Me.lvwColumns.Name = "lvwColumns"
		Me.lvwColumns.Size = New System.Drawing.Size(322, 168)
		Me.lvwColumns.TabIndex = 4
		Me.lvwColumns.View = System.Windows.Forms.View.Details
		'
		'lvwColHdr
		'
		Me.lvwColHdr.Text = "Custom columns in source library"
		Me.lvwColHdr.Width = 187
		'
		'lvwColHdrType
		'
		Me.lvwColHdrType.Text = "Data type"
		Me.lvwColHdrType.Width = 127
		'
		'optColumnsNone
		'
		Me.optColumnsNone.Checked = True
		Me.optColumnsNone.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optColumnsNone.Location = New System.Drawing.Point(6, 6)
		Me.optColumnsNone.Name = "optColumnsNone"
		Me.optColumnsNone.Size = New System.Drawing.Size(128, 16)
		Me.optColumnsNone.TabIndex = 0
		Me.optColumnsNone.TabStop = True
		Me.optColumnsNone.Text = "Do not export columns"
		'
		'optColumnsSelected
		'
		Me.optColumnsSelected.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optColumnsSelected.Location = New System.Drawing.Point(6, 54)
		Me.optColumnsSelected.Name = "optColumnsSelected"
		Me.optColumnsSelected.Size = New System.Drawing.Size(138, 16)
		Me.optColumnsSelected.TabIndex = 2
		Me.optColumnsSelected.Text = "Export selected columns"
		'
		'optColumnsAll
		'
		Me.optColumnsAll.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optColumnsAll.Location = New System.Drawing.Point(6, 30)
		Me.optColumnsAll.Name = "optColumnsAll"
		Me.optColumnsAll.Size = New System.Drawing.Size(116, 16)
		Me.optColumnsAll.TabIndex = 1
		Me.optColumnsAll.Text = "Export all columns"
		'
		'tabPgFileSetting
		'
		Me.tabPgFileSetting.Controls.Add(Me.pnlFileSetting)
		Me.tabPgFileSetting.Location = New System.Drawing.Point(4, 22)
		Me.tabPgFileSetting.Name = "tabPgFileSetting"
		Me.tabPgFileSetting.Size = New System.Drawing.Size(348, 248)
		Me.tabPgFileSetting.TabIndex = 1
		Me.tabPgFileSetting.Text = "File options"
		'
		'pnlFileSetting
		'
		Me.pnlFileSetting.Controls.Add(Me.lblFilesTitle)
		Me.pnlFileSetting.Controls.Add(Me.grpFilesCheckedOutByAnotherUser)
		Me.pnlFileSetting.Controls.Add(Me.grpFilesCheckedOutByCurrentUser)
		Me.pnlFileSetting.Controls.Add(Me.lblAlreadyCheckedOut)
		Me.pnlFileSetting.Controls.Add(Me.optFilesNoOverwrite)
		Me.pnlFileSetting.Controls.Add(Me.optFilesNewVersion)
		Me.pnlFileSetting.Controls.Add(Me.optFilesOverwrite)
		Me.pnlFileSetting.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlFileSetting.Location = New System.Drawing.Point(0, 0)
		Me.pnlFileSetting.Name = "pnlFileSetting"
		Me.pnlFileSetting.Size = New System.Drawing.Size(348, 248)
		Me.pnlFileSetting.TabIndex = 0
		'
		'lblFilesTitle
		'
		Me.lblFilesTitle.AutoSize = True
		Me.lblFilesTitle.Location = New System.Drawing.Point(6, 6)
		Me.lblFilesTitle.Name = "lblFilesTitle"
		Me.lblFilesTitle.Size = New System.Drawing.Size(344, 16)
		Me.lblFilesTitle.TabIndex = 0
		Me.lblFilesTitle.Text = "If a file with the same name already exists in the destination location"
		'
		'grpFilesCheckedOutByAnotherUser
		'
		Me.grpFilesCheckedOutByAnotherUser.Controls.Add(Me.optFilesAnotherUserCancelCheckOut)
		Me.grpFilesCheckedOutByAnotherUser.Controls.Add(Me.optFilesAnotherUserLeaveAsIs)
		Me.grpFilesCheckedOutByAnotherUser.Enabled = False
		Me.grpFilesCheckedOutByAnotherUser.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpFilesCheckedOutByAnotherUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpFilesCheckedOutByAnotherUser.Location = New System.Drawing.Point(36, 184)
		Me.grpFilesCheckedOutByAnotherUser.Name = "grpFilesCheckedOutByAnotherUser"
		Me.grpFilesCheckedOutByAnotherUser.Size = New System.Drawing.Size(312, 63)
		Me.grpFilesCheckedOutByAnotherUser.TabIndex = 6
		Me.grpFilesCheckedOutByAnotherUser.TabStop = False
		Me.grpFilesCheckedOutByAnotherUser.Text = "another user"
		'
		'optFilesAnotherUserCancelCheckOut
		'
		Me.optFilesAnotherUserCancelCheckOut.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesAnotherUserCancelCheckOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.optFilesAnotherUserCancelCheckOut.Location = New System.Drawing.Point(13, 38)
		Me.optFilesAnotherUserCancelCheckOut.Name = "optFilesAnotherUserCancelCheckOut"
		Me.optFilesAnotherUserCancelCheckOut.Size = New System.Drawing.Size(239, 18)
		Me.optFilesAnotherUserCancelCheckOut.TabIndex = 1
		Me.optFilesAnotherUserCancelCheckOut.Text = "Cancel Checkout the file && create new version"
		'
		'optFilesAnotherUserLeaveAsIs
		'
		Me.optFilesAnotherUserLeaveAsIs.Checked = True
		Me.optFilesAnotherUserLeaveAsIs.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesAnotherUserLeaveAsIs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.optFilesAnotherUserLeaveAsIs.Location = New System.Drawing.Point(13, 18)
		Me.optFilesAnotherUserLeaveAsIs.Name = "optFilesAnotherUserLeaveAsIs"
		Me.optFilesAnotherUserLeaveAsIs.Size = New System.Drawing.Size(75, 18)
		Me.optFilesAnotherUserLeaveAsIs.TabIndex = 0
		Me.optFilesAnotherUserLeaveAsIs.TabStop = True
		Me.optFilesAnotherUserLeaveAsIs.Text = "Leave as is"
		'
		'grpFilesCheckedOutByCurrentUser
		'
		Me.grpFilesCheckedOutByCurrentUser.Controls.Add(Me.optFilesCurrentUserCancelCheckOut)
		Me.grpFilesCheckedOutByCurrentUser.Controls.Add(Me.optFilesCurrentUserCheckIn)
		Me.grpFilesCheckedOutByCurrentUser.Controls.Add(Me.optFilesCurrentUserLeaveAsIs)
		Me.grpFilesCheckedOutByCurrentUser.Enabled = False
		Me.grpFilesCheckedOutByCurrentUser.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.grpFilesCheckedOutByCurrentUser.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.grpFilesCheckedOutByCurrentUser.Location = New System.Drawing.Point(36, 102)
		Me.grpFilesCheckedOutByCurrentUser.Name = "grpFilesCheckedOutByCurrentUser"
		Me.grpFilesCheckedOutByCurrentUser.Size = New System.Drawing.Size(312, 80)
		Me.grpFilesCheckedOutByCurrentUser.TabIndex = 5
		Me.grpFilesCheckedOutByCurrentUser.TabStop = False
		Me.grpFilesCheckedOutByCurrentUser.Text = "currently logged on user"
		'
		'optFilesCurrentUserCancelCheckOut
		'
		Me.optFilesCurrentUserCancelCheckOut.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesCurrentUserCancelCheckOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.optFilesCurrentUserCancelCheckOut.Location = New System.Drawing.Point(13, 58)
		Me.optFilesCurrentUserCancelCheckOut.Name = "optFilesCurrentUserCancelCheckOut"
		Me.optFilesCurrentUserCancelCheckOut.Size = New System.Drawing.Size(239, 18)
		Me.optFilesCurrentUserCancelCheckOut.TabIndex = 2
		Me.optFilesCurrentUserCancelCheckOut.Text = "Cancel Checkout the file && create new version"
		'
		'optFilesCurrentUserCheckIn
		'
		Me.optFilesCurrentUserCheckIn.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesCurrentUserCheckIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.optFilesCurrentUserCheckIn.Location = New System.Drawing.Point(13, 38)
		Me.optFilesCurrentUserCheckIn.Name = "optFilesCurrentUserCheckIn"
		Me.optFilesCurrentUserCheckIn.Size = New System.Drawing.Size(195, 18)
		Me.optFilesCurrentUserCheckIn.TabIndex = 1
		Me.optFilesCurrentUserCheckIn.Text = "Checkin the file && create new version"
		'
		'optFilesCurrentUserLeaveAsIs
		'
		Me.optFilesCurrentUserLeaveAsIs.Checked = True
		Me.optFilesCurrentUserLeaveAsIs.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesCurrentUserLeaveAsIs.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
		Me.optFilesCurrentUserLeaveAsIs.Location = New System.Drawing.Point(13, 18)
		Me.optFilesCurrentUserLeaveAsIs.Name = "optFilesCurrentUserLeaveAsIs"
		Me.optFilesCurrentUserLeaveAsIs.Size = New System.Drawing.Size(75, 18)
		Me.optFilesCurrentUserLeaveAsIs.TabIndex = 0
		Me.optFilesCurrentUserLeaveAsIs.TabStop = True
		Me.optFilesCurrentUserLeaveAsIs.Text = "Leave as is"
		'
		'lblAlreadyCheckedOut
		'
		Me.lblAlreadyCheckedOut.AutoSize = True
		Me.lblAlreadyCheckedOut.Enabled = False
		Me.lblAlreadyCheckedOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAlreadyCheckedOut.Location = New System.Drawing.Point(36, 88)
		Me.lblAlreadyCheckedOut.Name = "lblAlreadyCheckedOut"
		Me.lblAlreadyCheckedOut.Size = New System.Drawing.Size(169, 16)
		Me.lblAlreadyCheckedOut.TabIndex = 4
		Me.lblAlreadyCheckedOut.Text = "If file is already checked out by,"
		'
		'optFilesNoOverwrite
		'
		Me.optFilesNoOverwrite.Checked = True
		Me.optFilesNoOverwrite.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesNoOverwrite.Location = New System.Drawing.Point(18, 26)
		Me.optFilesNoOverwrite.Name = "optFilesNoOverwrite"
		Me.optFilesNoOverwrite.Size = New System.Drawing.Size(92, 18)
		Me.optFilesNoOverwrite.TabIndex = 1
		Me.optFilesNoOverwrite.TabStop = True
		Me.optFilesNoOverwrite.Text = "Don't overwrite "
		'
		'optFilesNewVersion
		'
		Me.optFilesNewVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesNewVersion.Location = New System.Drawing.Point(18, 66)
		Me.optFilesNewVersion.Name = "optFilesNewVersion"
		Me.optFilesNewVersion.Size = New System.Drawing.Size(120, 18)
		Me.optFilesNewVersion.TabIndex = 3
		Me.optFilesNewVersion.Text = "Create a new version"
		'
		'optFilesOverwrite
		'
		Me.optFilesOverwrite.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optFilesOverwrite.Location = New System.Drawing.Point(18, 46)
		Me.optFilesOverwrite.Name = "optFilesOverwrite"
		Me.optFilesOverwrite.Size = New System.Drawing.Size(82, 18)
		Me.optFilesOverwrite.TabIndex = 2
		Me.optFilesOverwrite.Text = "Overwrite file"
		'
		'tabpgVersion
		'
		Me.tabpgVersion.Controls.Add(Me.pnlVersionSetting)
		Me.tabpgVersion.Location = New System.Drawing.Point(4, 22)
		Me.tabpgVersion.Name = "tabpgVersion"
		Me.tabpgVersion.Size = New System.Drawing.Size(348, 248)
		Me.tabpgVersion.TabIndex = 2
		Me.tabpgVersion.Text = "Versions"
		'
		'pnlVersionSetting
		'
		Me.pnlVersionSetting.Controls.Add(Me.lblDestinationVersion)
		Me.pnlVersionSetting.Controls.Add(Me.lblVersion)
		Me.pnlVersionSetting.Controls.Add(Me.optVersionCurrent)
		Me.pnlVersionSetting.Controls.Add(Me.optVersionAll)
		Me.pnlVersionSetting.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlVersionSetting.Location = New System.Drawing.Point(0, 0)
		Me.pnlVersionSetting.Name = "pnlVersionSetting"
		Me.pnlVersionSetting.Size = New System.Drawing.Size(348, 248)
		Me.pnlVersionSetting.TabIndex = 0
		'
		'lblDestinationVersion
		'
		Me.lblDestinationVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblDestinationVersion.Location = New System.Drawing.Point(24, 50)
		Me.lblDestinationVersion.Name = "lblDestinationVersion"
		Me.lblDestinationVersion.Size = New System.Drawing.Size(318, 28)
		Me.lblDestinationVersion.TabIndex = 3
		Me.lblDestinationVersion.Text = "(Versions history of files will be exported only if versioning is enabled in both" & _
			" source and destination libraries)"
		'
		'lblVersion
		'
		Me.lblVersion.Location = New System.Drawing.Point(24, 224)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Size = New System.Drawing.Size(316, 14)
		Me.lblVersion.TabIndex = 0
		Me.lblVersion.Text = "Versioning is ENABLED in source library (<libraryURL>)"
		'
		'optVersionCurrent
		'
		Me.optVersionCurrent.Checked = True
		Me.optVersionCurrent.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optVersionCurrent.Location = New System.Drawing.Point(6, 6)
		Me.optVersionCurrent.Name = "optVersionCurrent"
		Me.optVersionCurrent.Size = New System.Drawing.Size(156, 18)
		Me.optVersionCurrent.TabIndex = 2
		Me.optVersionCurrent.TabStop = True
		Me.optVersionCurrent.Text = "Export latest version only"
		'
		'optVersionAll
		'
		Me.optVersionAll.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.optVersionAll.Location = New System.Drawing.Point(6, 30)
		Me.optVersionAll.Name = "optVersionAll"
		Me.optVersionAll.Size = New System.Drawing.Size(112, 18)
		Me.optVersionAll.TabIndex = 1
		Me.optVersionAll.Text = "Export all versions"
		'
		'pnlButtons
		'
		Me.pnlButtons.Controls.Add(Me.cmdCancel)
		Me.pnlButtons.Controls.Add(Me.cmdOK)
		Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlButtons.Location = New System.Drawing.Point(0, 299)
		Me.pnlButtons.Name = "pnlButtons"
		Me.pnlButtons.Size = New System.Drawing.Size(364, 30)
		Me.pnlButtons.TabIndex = 3
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCancel.Location = New System.Drawing.Point(286, 4)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "&Cancel"
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Location = New System.Drawing.Point(210, 4)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		'
		'frmSettings
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(364, 329)
		Me.Controls.Add(Me.pnlBody)
		Me.Controls.Add(Me.pnlButtons)
		Me.Controls.Add(Me.grpSep1)
		Me.Controls.Add(Me.pnlTitle)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmSettings"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Export settings"
		Me.pnlTitle.ResumeLayout(False)
		Me.pnlBody.ResumeLayout(False)
		Me.tabCtrlSettings.ResumeLayout(False)
		Me.tabPgColumns.ResumeLayout(False)
		Me.tabPgFileSetting.ResumeLayout(False)
		Me.pnlFileSetting.ResumeLayout(False)
		Me.grpFilesCheckedOutByAnotherUser.ResumeLayout(False)
		Me.grpFilesCheckedOutByCurrentUser.ResumeLayout(False)
		Me.tabpgVersion.ResumeLayout(False)
		Me.pnlVersionSetting.ResumeLayout(False)
		Me.pnlButtons.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
