Imports Pelvera.XPlica.FileSystem
Namespace Dialogs


Partial Class DestinationEntryDialog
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlDestinationEntry As System.Windows.Forms.Panel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtDestinationPath As System.Windows.Forms.TextBox
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents BrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents chkCreateParentFolder As System.Windows.Forms.CheckBox
    Friend WithEvents cmdApplyTo As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlDestinationEntry = New System.Windows.Forms.Panel
        Me.lblExample = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.cmdApplyTo = New System.Windows.Forms.Button
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.chkCreateParentFolder = New System.Windows.Forms.CheckBox
        Me.txtDestinationPath = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.BrowserDialog = New System.Windows.Forms.FolderBrowserDialog
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.pnlDestinationEntry.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlDestinationEntry
        '
        Me.pnlDestinationEntry.Controls.Add(Me.lblExample)
        Me.pnlDestinationEntry.Controls.Add(Me.ActionPanel)
        Me.pnlDestinationEntry.Controls.Add(Me.cmdBrowse)
        Me.pnlDestinationEntry.Controls.Add(Me.chkCreateParentFolder)
        Me.pnlDestinationEntry.Controls.Add(Me.txtDestinationPath)
        Me.pnlDestinationEntry.Controls.Add(Me.Label7)
        Me.pnlDestinationEntry.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDestinationEntry.Location = New System.Drawing.Point(0, 36)
        Me.pnlDestinationEntry.Name = "pnlDestinationEntry"
        Me.pnlDestinationEntry.Size = New System.Drawing.Size(369, 142)
        Me.pnlDestinationEntry.TabIndex = 0
        '
        'lblExample
        '
        Me.lblExample.Location = New System.Drawing.Point(75, 39)
        Me.lblExample.Name = "lblExample"
        Me.lblExample.Size = New System.Drawing.Size(264, 18)
        Me.lblExample.TabIndex = 3
        Me.lblExample.Text = "For example: C:\SharePoint Export"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdApplyTo)
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 106)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(369, 36)
        Me.ActionPanel.TabIndex = 5
        '
        'cmdApplyTo
        '
        Me.cmdApplyTo.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdApplyTo.Location = New System.Drawing.Point(7, 8)
        Me.cmdApplyTo.Name = "cmdApplyTo"
        Me.cmdApplyTo.TabIndex = 1
        Me.cmdApplyTo.Text = "&Apply To..."
        '
        'Seperator1
        '
        Me.Seperator1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Seperator1.Location = New System.Drawing.Point(0, 0)
        Me.Seperator1.Name = "Seperator1"
        Me.Seperator1.Size = New System.Drawing.Size(369, 4)
        Me.Seperator1.TabIndex = 0
        Me.Seperator1.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(288, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(208, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'cmdBrowse
        '
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.Location = New System.Drawing.Point(340, 15)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(23, 21)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        '
        'chkCreateParentFolder
        '
        Me.chkCreateParentFolder.Checked = True
        Me.chkCreateParentFolder.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCreateParentFolder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkCreateParentFolder.Location = New System.Drawing.Point(75, 69)
        Me.chkCreateParentFolder.Name = "chkCreateParentFolder"
        Me.chkCreateParentFolder.Size = New System.Drawing.Size(223, 21)
        Me.chkCreateParentFolder.TabIndex = 4
        Me.chkCreateParentFolder.Text = "Create parent folder with Library Name"
        '
        'txtDestinationPath
        '
        Me.txtDestinationPath.Location = New System.Drawing.Point(77, 15)
        Me.txtDestinationPath.Name = "txtDestinationPath"
        Me.txtDestinationPath.Size = New System.Drawing.Size(258, 21)
        Me.txtDestinationPath.TabIndex = 1
        Me.txtDestinationPath.Text = ""
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label7.Location = New System.Drawing.Point(9, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(66, 17)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Export Path:"
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.GroupBox1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(369, 36)
        Me.BannerPanel.TabIndex = 2
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(5, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(356, 26)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Specify destination location to export files and/or metadata"
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(369, 3)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'DestinationEntryDialog
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(369, 178)
        Me.Controls.Add(Me.pnlDestinationEntry)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DestinationEntryDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Specify destination path"
        Me.pnlDestinationEntry.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class

End Namespace
