<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmColumnSettings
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

    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdApplyto As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlVersionSetting As System.Windows.Forms.Panel
    Friend WithEvents pnlLabel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lvwColumns As System.Windows.Forms.ListView
    Friend WithEvents optColumnsNone As System.Windows.Forms.RadioButton
    Friend WithEvents optColumnsSelected As System.Windows.Forms.RadioButton
    Friend WithEvents optColumnsAll As System.Windows.Forms.RadioButton
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lvwColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwDataType As System.Windows.Forms.ColumnHeader
    Friend WithEvents chkSynchronizeModified As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkSynchronizeCreated As System.Windows.Forms.CheckBox
    Friend WithEvents chkSynchronizeModifiedBy As System.Windows.Forms.CheckBox
    Friend WithEvents chkSynchronizeCreatedBy As System.Windows.Forms.CheckBox
    Friend WithEvents chkSynchronizeComment As System.Windows.Forms.CheckBox
    Friend WithEvents lblMoreInfo As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents optDoNotExportFile As System.Windows.Forms.RadioButton
    Friend WithEvents optCurrentlyLoggedOnUser As System.Windows.Forms.RadioButton
    Friend WithEvents lblMoreInfoIfUserNotExists As System.Windows.Forms.LinkLabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.lblInfo = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.cmdApplyto = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.pnlVersionSetting = New System.Windows.Forms.Panel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.optDoNotExportFile = New System.Windows.Forms.RadioButton
        Me.optCurrentlyLoggedOnUser = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.lblMoreInfoIfUserNotExists = New System.Windows.Forms.LinkLabel
        Me.lblMoreInfo = New System.Windows.Forms.LinkLabel
        Me.chkSynchronizeComment = New System.Windows.Forms.CheckBox
        Me.chkSynchronizeCreatedBy = New System.Windows.Forms.CheckBox
        Me.chkSynchronizeModifiedBy = New System.Windows.Forms.CheckBox
        Me.chkSynchronizeCreated = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.chkSynchronizeModified = New System.Windows.Forms.CheckBox
        Me.lvwColumns = New System.Windows.Forms.ListView
        Me.lvwColumnName = New System.Windows.Forms.ColumnHeader
        Me.lvwDataType = New System.Windows.Forms.ColumnHeader
        Me.optColumnsNone = New System.Windows.Forms.RadioButton
        Me.optColumnsSelected = New System.Windows.Forms.RadioButton
        Me.optColumnsAll = New System.Windows.Forms.RadioButton
        Me.pnlLabel = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pnlButtons.SuspendLayout()
        Me.pnlVersionSetting.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.lblInfo)
        Me.pnlButtons.Controls.Add(Me.GroupBox1)
        Me.pnlButtons.Controls.Add(Me.cmdApplyto)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 412)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(388, 34)
        Me.pnlButtons.TabIndex = 19
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(82, 10)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(20, 20)
        Me.lblInfo.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(388, 2)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'cmdApplyto
        '
        Me.cmdApplyto.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApplyto.Location = New System.Drawing.Point(4, 6)
        Me.cmdApplyto.Name = "cmdApplyto"
        Me.cmdApplyto.TabIndex = 2
        Me.cmdApplyto.Text = "&Apply to"
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(308, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(228, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "OK"
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep1.Location = New System.Drawing.Point(0, 37)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(388, 2)
        Me.grpSep1.TabIndex = 20
        Me.grpSep1.TabStop = False
        Me.grpSep1.Text = "GroupBox1"
        '
        'pnlVersionSetting
        '
        Me.pnlVersionSetting.Controls.Add(Me.Panel1)
        Me.pnlVersionSetting.Controls.Add(Me.GroupBox3)
        Me.pnlVersionSetting.Controls.Add(Me.lblMoreInfoIfUserNotExists)
        Me.pnlVersionSetting.Controls.Add(Me.lblMoreInfo)
        Me.pnlVersionSetting.Controls.Add(Me.chkSynchronizeComment)
        Me.pnlVersionSetting.Controls.Add(Me.chkSynchronizeCreatedBy)
        Me.pnlVersionSetting.Controls.Add(Me.chkSynchronizeModifiedBy)
        Me.pnlVersionSetting.Controls.Add(Me.chkSynchronizeCreated)
        Me.pnlVersionSetting.Controls.Add(Me.GroupBox2)
        Me.pnlVersionSetting.Controls.Add(Me.chkSynchronizeModified)
        Me.pnlVersionSetting.Controls.Add(Me.lvwColumns)
        Me.pnlVersionSetting.Controls.Add(Me.optColumnsNone)
        Me.pnlVersionSetting.Controls.Add(Me.optColumnsSelected)
        Me.pnlVersionSetting.Controls.Add(Me.optColumnsAll)
        Me.pnlVersionSetting.Controls.Add(Me.pnlLabel)
        Me.pnlVersionSetting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlVersionSetting.DockPadding.All = 2
        Me.pnlVersionSetting.Location = New System.Drawing.Point(0, 37)
        Me.pnlVersionSetting.Name = "pnlVersionSetting"
        Me.pnlVersionSetting.Size = New System.Drawing.Size(388, 409)
        Me.pnlVersionSetting.TabIndex = 17
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optDoNotExportFile)
        Me.Panel1.Controls.Add(Me.optCurrentlyLoggedOnUser)
        Me.Panel1.Location = New System.Drawing.Point(6, 332)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(372, 42)
        Me.Panel1.TabIndex = 30
        '
        'optDoNotExportFile
        '
        Me.optDoNotExportFile.Checked = True
        Me.optDoNotExportFile.Enabled = False
        Me.optDoNotExportFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optDoNotExportFile.Location = New System.Drawing.Point(4, 10)
        Me.optDoNotExportFile.Name = "optDoNotExportFile"
        Me.optDoNotExportFile.Size = New System.Drawing.Size(114, 20)
        Me.optDoNotExportFile.TabIndex = 0
        Me.optDoNotExportFile.TabStop = True
        Me.optDoNotExportFile.Text = "Do not export file"
        '
        'optCurrentlyLoggedOnUser
        '
        Me.optCurrentlyLoggedOnUser.Enabled = False
        Me.optCurrentlyLoggedOnUser.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optCurrentlyLoggedOnUser.Location = New System.Drawing.Point(194, 8)
        Me.optCurrentlyLoggedOnUser.Name = "optCurrentlyLoggedOnUser"
        Me.optCurrentlyLoggedOnUser.Size = New System.Drawing.Size(148, 20)
        Me.optCurrentlyLoggedOnUser.TabIndex = 1
        Me.optCurrentlyLoggedOnUser.Text = "Currently logged on user"
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(1, 296)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(408, 3)
        Me.GroupBox3.TabIndex = 28
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "GroupBox1"
        '
        'lblMoreInfoIfUserNotExists
        '
        Me.lblMoreInfoIfUserNotExists.Enabled = False
        Me.lblMoreInfoIfUserNotExists.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMoreInfoIfUserNotExists.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.lblMoreInfoIfUserNotExists.Location = New System.Drawing.Point(6, 304)
        Me.lblMoreInfoIfUserNotExists.Name = "lblMoreInfoIfUserNotExists"
        Me.lblMoreInfoIfUserNotExists.Size = New System.Drawing.Size(372, 30)
        Me.lblMoreInfoIfUserNotExists.TabIndex = 27
        Me.lblMoreInfoIfUserNotExists.Text = "If user name does not exist, select any ONE of the following options to be assign" & _
        "ed to 'Created By' and 'Modified By' fields "
        '
        'lblMoreInfo
        '
        Me.lblMoreInfo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMoreInfo.LinkArea = New System.Windows.Forms.LinkArea(0, 0)
        Me.lblMoreInfo.Location = New System.Drawing.Point(8, 192)
        Me.lblMoreInfo.Name = "lblMoreInfo"
        Me.lblMoreInfo.Size = New System.Drawing.Size(394, 30)
        Me.lblMoreInfo.TabIndex = 22
        Me.lblMoreInfo.Text = "Special Columns: Select columns given below to export to the SharePoint Library. " & _
        "(*) Refer help for more information."
        '
        'chkSynchronizeComment
        '
        Me.chkSynchronizeComment.Enabled = False
        Me.chkSynchronizeComment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSynchronizeComment.Location = New System.Drawing.Point(10, 272)
        Me.chkSynchronizeComment.Name = "chkSynchronizeComment"
        Me.chkSynchronizeComment.Size = New System.Drawing.Size(132, 18)
        Me.chkSynchronizeComment.TabIndex = 20
        Me.chkSynchronizeComment.Text = "File check-in comments"
        '
        'chkSynchronizeCreatedBy
        '
        Me.chkSynchronizeCreatedBy.Enabled = False
        Me.chkSynchronizeCreatedBy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSynchronizeCreatedBy.Location = New System.Drawing.Point(10, 250)
        Me.chkSynchronizeCreatedBy.Name = "chkSynchronizeCreatedBy"
        Me.chkSynchronizeCreatedBy.Size = New System.Drawing.Size(106, 18)
        Me.chkSynchronizeCreatedBy.TabIndex = 18
        Me.chkSynchronizeCreatedBy.Text = "File created by *"
        '
        'chkSynchronizeModifiedBy
        '
        Me.chkSynchronizeModifiedBy.Enabled = False
        Me.chkSynchronizeModifiedBy.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSynchronizeModifiedBy.Location = New System.Drawing.Point(202, 250)
        Me.chkSynchronizeModifiedBy.Name = "chkSynchronizeModifiedBy"
        Me.chkSynchronizeModifiedBy.Size = New System.Drawing.Size(134, 18)
        Me.chkSynchronizeModifiedBy.TabIndex = 19
        Me.chkSynchronizeModifiedBy.Text = "File last modified by *"
        '
        'chkSynchronizeCreated
        '
        Me.chkSynchronizeCreated.Enabled = False
        Me.chkSynchronizeCreated.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSynchronizeCreated.Location = New System.Drawing.Point(10, 228)
        Me.chkSynchronizeCreated.Name = "chkSynchronizeCreated"
        Me.chkSynchronizeCreated.Size = New System.Drawing.Size(110, 18)
        Me.chkSynchronizeCreated.TabIndex = 16
        Me.chkSynchronizeCreated.Text = "File created date"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(2, 184)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(408, 3)
        Me.GroupBox2.TabIndex = 21
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "GroupBox1"
        '
        'chkSynchronizeModified
        '
        Me.chkSynchronizeModified.Enabled = False
        Me.chkSynchronizeModified.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSynchronizeModified.Location = New System.Drawing.Point(202, 228)
        Me.chkSynchronizeModified.Name = "chkSynchronizeModified"
        Me.chkSynchronizeModified.Size = New System.Drawing.Size(138, 18)
        Me.chkSynchronizeModified.TabIndex = 17
        Me.chkSynchronizeModified.Text = "File last modified date"
        '
        'lvwColumns
        '
        Me.lvwColumns.CheckBoxes = True
        Me.lvwColumns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvwColumnName, Me.lvwDataType})
        Me.lvwColumns.FullRowSelect = True
        Me.lvwColumns.GridLines = True
        Me.lvwColumns.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvwColumns.Location = New System.Drawing.Point(24, 50)
        Me.lvwColumns.Name = "lvwColumns"
        Me.lvwColumns.Size = New System.Drawing.Size(350, 126)
        Me.lvwColumns.TabIndex = 14
        Me.lvwColumns.View = System.Windows.Forms.View.Details
        '
        'lvwColumnName
        '
        Me.lvwColumnName.Text = "Column Name"
        Me.lvwColumnName.Width = 174
        '
        'lvwDataType
        '
        Me.lvwDataType.Text = "Data type"
        Me.lvwDataType.Width = 164
        '
        'optColumnsNone
        '
        Me.optColumnsNone.Checked = True
        Me.optColumnsNone.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optColumnsNone.Location = New System.Drawing.Point(6, 8)
        Me.optColumnsNone.Name = "optColumnsNone"
        Me.optColumnsNone.Size = New System.Drawing.Size(128, 16)
        Me.optColumnsNone.TabIndex = 11
        Me.optColumnsNone.TabStop = True
        Me.optColumnsNone.Text = "Do not export columns"
        '
        'optColumnsSelected
        '
        Me.optColumnsSelected.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optColumnsSelected.Location = New System.Drawing.Point(6, 28)
        Me.optColumnsSelected.Name = "optColumnsSelected"
        Me.optColumnsSelected.Size = New System.Drawing.Size(194, 16)
        Me.optColumnsSelected.TabIndex = 13
        Me.optColumnsSelected.Text = "Export selected custom columns"
        '
        'optColumnsAll
        '
        Me.optColumnsAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.optColumnsAll.Location = New System.Drawing.Point(200, 8)
        Me.optColumnsAll.Name = "optColumnsAll"
        Me.optColumnsAll.Size = New System.Drawing.Size(166, 16)
        Me.optColumnsAll.TabIndex = 12
        Me.optColumnsAll.Text = "Export all custom columns"
        '
        'pnlLabel
        '
        Me.pnlLabel.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLabel.DockPadding.Bottom = 2
        Me.pnlLabel.DockPadding.Left = 24
        Me.pnlLabel.DockPadding.Right = 2
        Me.pnlLabel.DockPadding.Top = 2
        Me.pnlLabel.Location = New System.Drawing.Point(2, 377)
        Me.pnlLabel.Name = "pnlLabel"
        Me.pnlLabel.Size = New System.Drawing.Size(384, 30)
        Me.pnlLabel.TabIndex = 10
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Location = New System.Drawing.Point(0, 5)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(388, 32)
        Me.lblTitle.TabIndex = 18
        Me.lblTitle.Text = "Specify whether to export all or selected metadata column values of source files." & _
        ""
        '
        'frmColumnSettings
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.ClientSize = New System.Drawing.Size(388, 446)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.grpSep1)
        Me.Controls.Add(Me.pnlVersionSetting)
        Me.Controls.Add(Me.lblTitle)
        Me.DockPadding.Top = 5
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmColumnSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Column settings"
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlVersionSetting.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
