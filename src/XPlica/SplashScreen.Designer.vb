<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SplashScreen
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lblLicenseInfo As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Public WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents PbLogo As System.Windows.Forms.PictureBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SplashScreen))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.lblLicenseInfo = New System.Windows.Forms.Label
        Me.lblProductName = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblAction = New System.Windows.Forms.Label
        Me.lblCopyRight = New System.Windows.Forms.Label
        Me.PbLogo = New System.Windows.Forms.PictureBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.lblLicenseInfo)
        Me.GroupBox1.Controls.Add(Me.lblProductName)
        Me.GroupBox1.Controls.Add(Me.lblVersion)
        Me.GroupBox1.Controls.Add(Me.lblAction)
        Me.GroupBox1.Controls.Add(Me.lblCopyRight)
        Me.GroupBox1.Controls.Add(Me.PbLogo)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(5, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(463, 304)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'lblLicenseInfo
        '
        Me.lblLicenseInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLicenseInfo.Location = New System.Drawing.Point(6, 10)
        Me.lblLicenseInfo.Name = "lblLicenseInfo"
        Me.lblLicenseInfo.Size = New System.Drawing.Size(454, 80)
        Me.lblLicenseInfo.TabIndex = 0
        Me.lblLicenseInfo.UseMnemonic = False
        '
        'lblProductName
        '
        Me.lblProductName.AutoSize = True
        Me.lblProductName.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblProductName.Location = New System.Drawing.Point(112, 116)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(209, 21)
        Me.lblProductName.TabIndex = 1
        Me.lblProductName.Text = "XPlica for SharePoint 2003"
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVersion.Location = New System.Drawing.Point(112, 140)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(85, 19)
        Me.lblVersion.TabIndex = 2
        Me.lblVersion.Text = "Version: 4.7"
        '
        'lblAction
        '
        Me.lblAction.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAction.Location = New System.Drawing.Point(10, 230)
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Size = New System.Drawing.Size(442, 16)
        Me.lblAction.TabIndex = 3
        Me.lblAction.Text = "Loading..."
        '
        'lblCopyRight
        '
        Me.lblCopyRight.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCopyRight.Location = New System.Drawing.Point(6, 268)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.Size = New System.Drawing.Size(446, 30)
        Me.lblCopyRight.TabIndex = 4
        Me.lblCopyRight.Text = "Copyright © 2003-2007 Pelvera Software Systems. All rights reserved." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Email: " & _
            " support@pelvera.example  Web: www.pelvera.example"
        '
        'PbLogo
        '
        Me.PbLogo.BackColor = System.Drawing.Color.Transparent
        Me.PbLogo.Image = CType(resources.GetObject("PbLogo.Image"), System.Drawing.Image)
        Me.PbLogo.Location = New System.Drawing.Point(8, 91)
        Me.PbLogo.Name = "PbLogo"
        Me.PbLogo.Size = New System.Drawing.Size(100, 93)
        Me.PbLogo.TabIndex = 5
        Me.PbLogo.TabStop = False
        '
        'SplashScreen
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(473, 314)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.DockPadding.All = 5
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SplashScreen"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblAction As System.Windows.Forms.Label
End Class
