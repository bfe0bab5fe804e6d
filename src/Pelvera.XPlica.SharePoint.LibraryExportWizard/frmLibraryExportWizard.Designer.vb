Partial Public Class frmLibraryExportWizard
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents Sep2 As System.Windows.Forms.GroupBox
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents ControllerPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents WizardPicture As System.Windows.Forms.PictureBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents SmallBannerLabel As System.Windows.Forms.Label
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents chkRunNow As System.Windows.Forms.CheckBox
    Friend WithEvents lblStart As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLibraryExportWizard))
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.SmallBannerLabel = New System.Windows.Forms.Label
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.WizardPicture = New System.Windows.Forms.PictureBox
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.ControllerPanel = New System.Windows.Forms.Panel
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.Sep2 = New System.Windows.Forms.GroupBox
        Me.chkRunNow = New System.Windows.Forms.CheckBox
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.lblStart = New System.Windows.Forms.Label
        Me.BannerPanel.SuspendLayout()
        Me.ControllerPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Window
        Me.BannerPanel.Controls.Add(Me.SmallBannerLabel)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Controls.Add(Me.WizardPicture)
        Me.BannerPanel.Controls.Add(Me.Sep1)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(544, 69)
        Me.BannerPanel.TabIndex = 0
        '
        'SmallBannerLabel
        '
        Me.SmallBannerLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SmallBannerLabel.Location = New System.Drawing.Point(21, 27)
        Me.SmallBannerLabel.Name = "SmallBannerLabel"
        Me.SmallBannerLabel.Size = New System.Drawing.Size(450, 33)
        Me.SmallBannerLabel.TabIndex = 1
        Me.SmallBannerLabel.Text = "This wizard helps you manage the export task settings."
        '
        'BannerLabel
        '
        Me.BannerLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(6, 6)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(465, 18)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Welcome to Export Task Wizard (To SharePoint Library)"
        Me.BannerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WizardPicture
        '
        Me.WizardPicture.BackColor = System.Drawing.Color.Transparent
        Me.WizardPicture.Image = CType(resources.GetObject("WizardPicture.Image"), System.Drawing.Image)
        Me.WizardPicture.Location = New System.Drawing.Point(480, 12)
        Me.WizardPicture.Name = "WizardPicture"
        Me.WizardPicture.Size = New System.Drawing.Size(49, 48)
        Me.WizardPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.WizardPicture.TabIndex = 3
        Me.WizardPicture.TabStop = False
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Sep1.Location = New System.Drawing.Point(0, 66)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(544, 3)
        Me.Sep1.TabIndex = 2
        Me.Sep1.TabStop = False
        '
        'ControllerPanel
        '
        Me.ControllerPanel.Controls.Add(Me.btnNext)
        Me.ControllerPanel.Controls.Add(Me.btnBack)
        Me.ControllerPanel.Controls.Add(Me.btnCancel)
        Me.ControllerPanel.Controls.Add(Me.btnFinish)
        Me.ControllerPanel.Controls.Add(Me.Sep2)
        Me.ControllerPanel.Controls.Add(Me.chkRunNow)
        Me.ControllerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ControllerPanel.Location = New System.Drawing.Point(0, 293)
        Me.ControllerPanel.Name = "ControllerPanel"
        Me.ControllerPanel.Size = New System.Drawing.Size(544, 40)
        Me.ControllerPanel.TabIndex = 3
        '
        'btnNext
        '
        Me.btnNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNext.Location = New System.Drawing.Point(294, 10)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.TabIndex = 3
        Me.btnNext.Text = "&Next >"
        '
        'btnBack
        '
        Me.btnBack.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBack.Enabled = False
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBack.Location = New System.Drawing.Point(219, 10)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.TabIndex = 2
        Me.btnBack.Text = "< &Back"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Location = New System.Drawing.Point(458, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "&Cancel"
        '
        'btnFinish
        '
        Me.btnFinish.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFinish.Enabled = False
        Me.btnFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnFinish.Location = New System.Drawing.Point(376, 10)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.TabIndex = 4
        Me.btnFinish.Text = "&Finish"
        '
        'Sep2
        '
        Me.Sep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sep2.Location = New System.Drawing.Point(0, 0)
        Me.Sep2.Name = "Sep2"
        Me.Sep2.Size = New System.Drawing.Size(544, 3)
        Me.Sep2.TabIndex = 0
        Me.Sep2.TabStop = False
        '
        'chkRunNow
        '
        Me.chkRunNow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRunNow.Location = New System.Drawing.Point(6, 13)
        Me.chkRunNow.Name = "chkRunNow"
        Me.chkRunNow.Size = New System.Drawing.Size(198, 15)
        Me.chkRunNow.TabIndex = 6
        Me.chkRunNow.Text = "&Run task upon clicking Finish button"
        Me.chkRunNow.Visible = False
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.lblStart)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.DockPadding.Bottom = 3
        Me.ContainerPanel.DockPadding.Left = 5
        Me.ContainerPanel.DockPadding.Right = 5
        Me.ContainerPanel.DockPadding.Top = 5
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 69)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(544, 224)
        Me.ContainerPanel.TabIndex = 2
        '
        'lblStart
        '
        Me.lblStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblStart.Location = New System.Drawing.Point(5, 5)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(534, 216)
        Me.lblStart.TabIndex = 0
        Me.lblStart.Text = "Please wait..."
        Me.lblStart.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmLibraryExportWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(544, 333)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.ControllerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLibraryExportWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Task Wizard (To SharePoint Library)"
        Me.BannerPanel.ResumeLayout(False)
        Me.ControllerPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
