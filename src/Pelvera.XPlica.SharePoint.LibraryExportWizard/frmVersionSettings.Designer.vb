Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmVersionSettings
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.pnlButtons = New System.Windows.Forms.Panel
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.cmdApplyto = New System.Windows.Forms.Button
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.pnlVersionSetting = New System.Windows.Forms.Panel
		Me.pnlLabel = New System.Windows.Forms.Panel
		Me.lblVersion = New System.Windows.Forms.Label
		Me.optVersionCurrent = New System.Windows.Forms.RadioButton
		Me.optVersionAll = New System.Windows.Forms.RadioButton
		Me.grpSep1 = New System.Windows.Forms.GroupBox
		Me.lblTitle = New System.Windows.Forms.Label
		Me.pnlButtons.SuspendLayout()
		Me.pnlVersionSetting.SuspendLayout()
		Me.pnlLabel.SuspendLayout()
		Me.SuspendLayout()
		'
		'pnlButtons
		'
		Me.pnlButtons.Controls.Add(Me.GroupBox1)
		Me.pnlButtons.Controls.Add(Me.cmdApplyto)
		Me.pnlButtons.Controls.Add(Me.cmdCancel)
		Me.pnlButtons.Controls.Add(Me.cmdOK)
		Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlButtons.Location = New System.Drawing.Point(0, 139)
		Me.pnlButtons.Name = "pnlButtons"
		Me.pnlButtons.Size = New System.Drawing.Size(291, 34)
		Me.pnlButtons.TabIndex = 15
		'
		'GroupBox1
		'
		Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
		Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(291, 2)
		Me.GroupBox1.TabIndex = 11
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "GroupBox1"
		'
		'cmdApplyto
		'
		Me.cmdApplyto.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdApplyto.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdApplyto.Location = New System.Drawing.Point(4, 8)
		Me.cmdApplyto.Name = "cmdApplyto"
		Me.cmdApplyto.TabIndex = 2
		Me.cmdApplyto.Text = "&Apply to"
		'
		'cmdCancel
		'
		Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdCancel.Location = New System.Drawing.Point(212, 8)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.TabIndex = 1
		Me.cmdCancel.Text = "&Cancel"
		'
		'cmdOK
		'
		Me.cmdOK.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
		Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.cmdOK.Location = New System.Drawing.Point(136, 8)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.TabIndex = 0
		Me.cmdOK.Text = "OK"
		'
		'pnlVersionSetting
		'
		Me.pnlVersionSetting.Controls.Add(Me.pnlLabel)
		Me.pnlVersionSetting.Controls.Add(Me.optVersionCurrent)
		Me.pnlVersionSetting.Controls.Add(Me.optVersionAll)
		Me.pnlVersionSetting.Dock = System.Windows.Forms.DockStyle.Fill
		Me.pnlVersionSetting.DockPadding.All = 2
		Me.pnlVersionSetting.Location = New System.Drawing.Point(0, 32)
		Me.pnlVersionSetting.Name = "pnlVersionSetting"
		Me.pnlVersionSetting.Size = New System.Drawing.Size(291, 107)
		Me.pnlVersionSetting.TabIndex = 13
		'
		'pnlLabel
		'
		Me.pnlLabel.BackColor = System.Drawing.SystemColors.Control
		Me.pnlLabel.Controls.Add(Me.lblVersion)
		Me.pnlLabel.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.pnlLabel.DockPadding.Bottom = 2
		Me.pnlLabel.DockPadding.Left = 24
		Me.pnlLabel.DockPadding.Right = 2
		Me.pnlLabel.DockPadding.Top = 2
		Me.pnlLabel.Location = New System.Drawing.Point(2, 75)
		Me.pnlLabel.Name = "pnlLabel"
		Me.pnlLabel.Size = New System.Drawing.Size(287, 30)
		Me.pnlLabel.TabIndex = 10
		'
		'lblVersion
		'
		Me.lblVersion.Dock = System.Windows.Forms.DockStyle.Fill
		Me.lblVersion.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.lblVersion.Location = New System.Drawing.Point(24, 2)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.Size = New System.Drawing.Size(261, 26)
		Me.lblVersion.TabIndex = 9
		Me.lblVersion.Text = "Version history of files will be exported only if versioning is enabled in both s" & _
		"ource and destination libraries"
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
		'grpSep1
		'
		Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Top
		Me.grpSep1.Location = New System.Drawing.Point(0, 30)
		Me.grpSep1.Name = "grpSep1"
		Me.grpSep1.Size = New System.Drawing.Size(291, 2)
		Me.grpSep1.TabIndex = 16
		Me.grpSep1.TabStop = False
		Me.grpSep1.Text = "GroupBox1"
		'
		'lblTitle
		'
		Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
		Me.lblTitle.Location = New System.Drawing.Point(0, 0)
		Me.lblTitle.Name = "lblTitle"
		Me.lblTitle.Size = New System.Drawing.Size(291, 30)
		Me.lblTitle.TabIndex = 14
		Me.lblTitle.Text = "Specify whether to export all or latest version of source files."
		'
		'frmVersionSettings
		'
		Me.AcceptButton = Me.cmdOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(291, 173)
		Me.Controls.Add(Me.pnlVersionSetting)
		Me.Controls.Add(Me.pnlButtons)
		Me.Controls.Add(Me.grpSep1)
		Me.Controls.Add(Me.lblTitle)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmVersionSettings"
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Version Settings"
		Me.pnlButtons.ResumeLayout(False)
		Me.pnlVersionSetting.ResumeLayout(False)
		Me.pnlLabel.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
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
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents pnlVersionSetting As System.Windows.Forms.Panel
    Friend WithEvents optVersionCurrent As System.Windows.Forms.RadioButton
    Friend WithEvents optVersionAll As System.Windows.Forms.RadioButton
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlLabel As System.Windows.Forms.Panel
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents cmdApplyto As System.Windows.Forms.Button
#End Region 
End Class
