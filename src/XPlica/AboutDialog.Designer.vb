Partial Class AboutDialog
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

    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents Sep2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cmdRegister As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdUpgrade As System.Windows.Forms.Button
    Friend WithEvents cmdLicenseAgreement As System.Windows.Forms.Button
    Friend WithEvents lblProductBanner As System.Windows.Forms.Label
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents txtLicenseInfo As System.Windows.Forms.RichTextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(AboutDialog))
        Me.ActionPanel = New System.Windows.Forms.Panel()
        Me.cmdRegister = New System.Windows.Forms.Button()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Sep2 = New System.Windows.Forms.GroupBox()
        Me.cmdUpgrade = New System.Windows.Forms.Button()
        Me.lblProductBanner = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblCopyRight = New System.Windows.Forms.Label()
        Me.cmdLicenseAgreement = New System.Windows.Forms.Button()
        Me.txtLicenseInfo = New System.Windows.Forms.RichTextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdRegister)
        Me.ActionPanel.Controls.Add(Me.cmdClose)
        Me.ActionPanel.Controls.Add(Me.Sep2)
        Me.ActionPanel.Controls.Add(Me.cmdUpgrade)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(0, 229)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(439, 36)
        Me.ActionPanel.TabIndex = 5
        '
        'cmdRegister
        '
        Me.cmdRegister.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdRegister.Location = New System.Drawing.Point(84, 8)
        Me.cmdRegister.Name = "cmdRegister"
        Me.cmdRegister.TabIndex = 2
        Me.cmdRegister.Tag = "http://www.vendor.example"
        Me.cmdRegister.Text = "&Activate..."
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(359, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "&Close"
        '
        'Sep2
        '
        Me.Sep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sep2.Location = New System.Drawing.Point(0, 0)
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Size = New System.Drawing.Size(439, 3)
        Me.Sep2.TabIndex = 0
        Me.Sep2.TabStop = False
        Me.Sep2.Text = "GroupBox1"
        '
        'cmdUpgrade
        '
        Me.cmdUpgrade.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdUpgrade.Location = New System.Drawing.Point(5, 8)
        Me.cmdUpgrade.Name = "cmdUpgrade"
        Me.cmdUpgrade.TabIndex = 1
        Me.cmdUpgrade.Tag = "http://www.vendor.example"
        Me.cmdUpgrade.Text = "&Purchase..."
        '
        'lblProductBanner
        '
        Me.lblProductBanner.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProductBanner.Location = New System.Drawing.Point(4, 4)
        Me.lblProductBanner.Name = "lblProductBanner"
        Me.lblProductBanner.Size = New System.Drawing.Size(432, 44)
        Me.lblProductBanner.TabIndex = 6
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(0, 48)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(444, 3)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(6, 56)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(56, 51)
        Me.PictureBox1.TabIndex = 9
        Me.PictureBox1.TabStop = False
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Location = New System.Drawing.Point(76, 56)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(360, 32)
        Me.lblCopyRight.TabIndex = 10
        '
        'cmdLicenseAgreement
        '
        Me.cmdLicenseAgreement.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdLicenseAgreement.Location = New System.Drawing.Point(311, 202)
        Me.cmdLicenseAgreement.Name = "cmdLicenseAgreement"
        Me.cmdLicenseAgreement.Size = New System.Drawing.Size(124, 23)
        Me.cmdLicenseAgreement.TabIndex = 12
        Me.cmdLicenseAgreement.Text = "&License Agreement..."
        '
        'txtLicenseInfo
        '
        Me.txtLicenseInfo.BackColor = System.Drawing.SystemColors.Control
        Me.txtLicenseInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtLicenseInfo.Location = New System.Drawing.Point(77, 97)
        Me.txtLicenseInfo.Name = "txtLicenseInfo"
        Me.txtLicenseInfo.ReadOnly = True
        Me.txtLicenseInfo.Size = New System.Drawing.Size(355, 95)
        Me.txtLicenseInfo.TabIndex = 14
        Me.txtLicenseInfo.Text = ""
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.Location = New System.Drawing.Point(74, 94)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(360, 100)
        Me.TextBox1.TabIndex = 15
        Me.TextBox1.TabStop = False
        Me.TextBox1.Text = ""
        '
        'AboutDialog
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(439, 265)
        Me.Controls.Add(Me.cmdLicenseAgreement)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblProductBanner)
        Me.Controls.Add(Me.ActionPanel)
        Me.Controls.Add(Me.txtLicenseInfo)
        Me.Controls.Add(Me.TextBox1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About XPlica"
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
