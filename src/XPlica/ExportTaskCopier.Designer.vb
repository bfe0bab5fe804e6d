<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportTaskCopier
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
    Private WithEvents txtSourceName As System.Windows.Forms.TextBox
    Private WithEvents txtDestinationName As System.Windows.Forms.TextBox
    Private WithEvents BannerPanel As System.Windows.Forms.Panel
    Private WithEvents BannerLabel As System.Windows.Forms.Label
    Private WithEvents Sep1 As System.Windows.Forms.GroupBox
    Private WithEvents ActionPanel As System.Windows.Forms.Panel
    Private WithEvents Seperator1 As System.Windows.Forms.GroupBox
    Private WithEvents cmdCancel As System.Windows.Forms.Button
    Private WithEvents cmdOK As System.Windows.Forms.Button
    Private WithEvents lblSourceName As System.Windows.Forms.Label
    Private WithEvents lblDestinationName As System.Windows.Forms.Label
    Friend WithEvents txtRunAs As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblRunAs As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.Seperator1 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.txtSourceName = New System.Windows.Forms.TextBox
        Me.lblSourceName = New System.Windows.Forms.Label
        Me.txtDestinationName = New System.Windows.Forms.TextBox
        Me.lblDestinationName = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.lblPassword = New System.Windows.Forms.Label
        Me.txtRunAs = New System.Windows.Forms.TextBox
        Me.lblRunAs = New System.Windows.Forms.Label
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(324, 44)
        Me.BannerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(308, 30)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Copy a task and its export settings. Enter a unique name for the task."
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 40)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(324, 4)
        Me.Sep1.TabIndex = 1
        Me.Sep1.TabStop = False
        Me.Sep1.Text = "GroupBox1"
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.Seperator1)
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 164)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(324, 36)
        Me.ActionPanel.TabIndex = 9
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
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(242, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(162, 8)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'txtSourceName
        '
        Me.txtSourceName.Location = New System.Drawing.Point(79, 52)
        Me.txtSourceName.Name = "txtSourceName"
        Me.txtSourceName.ReadOnly = True
        Me.txtSourceName.Size = New System.Drawing.Size(221, 21)
        Me.txtSourceName.TabIndex = 2
        Me.txtSourceName.Text = ""
        '
        'lblSourceName
        '
        Me.lblSourceName.AutoSize = True
        Me.lblSourceName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSourceName.Location = New System.Drawing.Point(13, 52)
        Me.lblSourceName.Name = "lblSourceName"
        Me.lblSourceName.Size = New System.Drawing.Size(33, 17)
        Me.lblSourceName.TabIndex = 1
        Me.lblSourceName.Text = "&Copy:"
        Me.lblSourceName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtDestinationName
        '
        Me.txtDestinationName.Location = New System.Drawing.Point(79, 80)
        Me.txtDestinationName.Name = "txtDestinationName"
        Me.txtDestinationName.Size = New System.Drawing.Size(221, 21)
        Me.txtDestinationName.TabIndex = 4
        Me.txtDestinationName.Text = ""
        '
        'lblDestinationName
        '
        Me.lblDestinationName.AutoSize = True
        Me.lblDestinationName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDestinationName.Location = New System.Drawing.Point(13, 80)
        Me.lblDestinationName.Name = "lblDestinationName"
        Me.lblDestinationName.Size = New System.Drawing.Size(47, 17)
        Me.lblDestinationName.TabIndex = 3
        Me.lblDestinationName.Text = "&Save As:"
        Me.lblDestinationName.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtPassword
        '
        Me.txtPassword.Enabled = False
        Me.txtPassword.Location = New System.Drawing.Point(79, 136)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(221, 21)
        Me.txtPassword.TabIndex = 8
        Me.txtPassword.Text = ""
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Enabled = False
        Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPassword.Location = New System.Drawing.Point(13, 136)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(55, 17)
        Me.lblPassword.TabIndex = 7
        Me.lblPassword.Text = "&Password:"
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtRunAs
        '
        Me.txtRunAs.Enabled = False
        Me.txtRunAs.Location = New System.Drawing.Point(79, 108)
        Me.txtRunAs.Name = "txtRunAs"
        Me.txtRunAs.Size = New System.Drawing.Size(221, 21)
        Me.txtRunAs.TabIndex = 6
        Me.txtRunAs.Text = ""
        '
        'lblRunAs
        '
        Me.lblRunAs.AutoSize = True
        Me.lblRunAs.Enabled = False
        Me.lblRunAs.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRunAs.Location = New System.Drawing.Point(13, 108)
        Me.lblRunAs.Name = "lblRunAs"
        Me.lblRunAs.Size = New System.Drawing.Size(43, 17)
        Me.lblRunAs.TabIndex = 5
        Me.lblRunAs.Text = "&Run As:"
        Me.lblRunAs.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ExportTaskCopier
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(324, 200)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.txtRunAs)
        Me.Controls.Add(Me.lblRunAs)
        Me.Controls.Add(Me.txtDestinationName)
        Me.Controls.Add(Me.lblDestinationName)
        Me.Controls.Add(Me.txtSourceName)
        Me.Controls.Add(Me.lblSourceName)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ExportTaskCopier"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy Task"
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
