Imports VSFlex7U

Partial Class frmWizard
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlTaskName As System.Windows.Forms.Panel
    Friend WithEvents txtTaskName As System.Windows.Forms.TextBox
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents cmdEdit As System.Windows.Forms.Button
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents grdDetails As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents pnlForGrid As System.Windows.Forms.Panel
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkRunNow As System.Windows.Forms.CheckBox
    Friend WithEvents pnlIcon As System.Windows.Forms.Panel
    Friend WithEvents pctIcon As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmWizard))
        Me.pnlTitle = New System.Windows.Forms.Panel
        Me.lblTitle = New System.Windows.Forms.Label
        Me.pnlIcon = New System.Windows.Forms.Panel
        Me.pctIcon = New System.Windows.Forms.PictureBox
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.pnlTaskName = New System.Windows.Forms.Panel
        Me.txtTaskName = New System.Windows.Forms.TextBox
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.chkRunNow = New System.Windows.Forms.CheckBox
        Me.grpSep2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdFinish = New System.Windows.Forms.Button
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.grdDetails = New AxVSFlex7U.AxVSFlexGrid
        Me.pnlForGrid = New System.Windows.Forms.Panel
        Me.pnlTitle.SuspendLayout()
        Me.pnlIcon.SuspendLayout()
        Me.pnlTaskName.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        CType(Me.grdDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlForGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTitle.Controls.Add(Me.lblTitle)
        Me.pnlTitle.Controls.Add(Me.pnlIcon)
        Me.pnlTitle.Controls.Add(Me.grpSep1)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.DockPadding.Right = -2
        Me.pnlTitle.DockPadding.Top = 2
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(678, 54)
        Me.pnlTitle.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Location = New System.Drawing.Point(0, 2)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(624, 49)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Add/Remove items to export. Click Add to select a source library and folders / f" & _
            "iles to export to a destination library. Click Edit to manage folders / files ad" & _
            "ded for export and to change export settings. Click Delete to remove a selected " & _
            "source library and its contents from the export task."
        '
        'pnlIcon
        '
        Me.pnlIcon.BackColor = System.Drawing.Color.White
        Me.pnlIcon.Controls.Add(Me.pctIcon)
        Me.pnlIcon.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlIcon.DockPadding.Left = 5
        Me.pnlIcon.DockPadding.Top = 1
        Me.pnlIcon.Location = New System.Drawing.Point(624, 2)
        Me.pnlIcon.Name = "pnlIcon"
        Me.pnlIcon.Size = New System.Drawing.Size(56, 49)
        Me.pnlIcon.TabIndex = 2
        '
        'pctIcon
        '
        Me.pctIcon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pctIcon.Image = CType(resources.GetObject("pctIcon.Image"), System.Drawing.Image)
        Me.pctIcon.Location = New System.Drawing.Point(5, 1)
        Me.pctIcon.Name = "pctIcon"
        Me.pctIcon.Size = New System.Drawing.Size(51, 48)
        Me.pctIcon.TabIndex = 4
        Me.pctIcon.TabStop = False
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 51)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(680, 3)
        Me.grpSep1.TabIndex = 1
        Me.grpSep1.TabStop = False
        '
        'pnlTaskName
        '
        Me.pnlTaskName.Controls.Add(Me.txtTaskName)
        Me.pnlTaskName.Controls.Add(Me.lblTaskName)
        Me.pnlTaskName.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTaskName.DockPadding.Bottom = 9
        Me.pnlTaskName.DockPadding.Right = 3
        Me.pnlTaskName.DockPadding.Top = 6
        Me.pnlTaskName.Location = New System.Drawing.Point(0, 54)
        Me.pnlTaskName.Name = "pnlTaskName"
        Me.pnlTaskName.Size = New System.Drawing.Size(678, 33)
        Me.pnlTaskName.TabIndex = 1
        '
        'txtTaskName
        '
        Me.txtTaskName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtTaskName.Location = New System.Drawing.Point(66, 6)
        Me.txtTaskName.MaxLength = 100
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.Size = New System.Drawing.Size(609, 20)
        Me.txtTaskName.TabIndex = 1
        Me.txtTaskName.Text = ""
        '
        'lblTaskName
        '
        Me.lblTaskName.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblTaskName.Location = New System.Drawing.Point(0, 6)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(66, 18)
        Me.lblTaskName.TabIndex = 0
        Me.lblTaskName.Text = "Task Name: "
        Me.lblTaskName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.chkRunNow)
        Me.pnlButtons.Controls.Add(Me.grpSep2)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdFinish)
        Me.pnlButtons.Controls.Add(Me.cmdDelete)
        Me.pnlButtons.Controls.Add(Me.cmdEdit)
        Me.pnlButtons.Controls.Add(Me.cmdAdd)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.DockPadding.Right = -1
        Me.pnlButtons.Location = New System.Drawing.Point(0, 397)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(678, 34)
        Me.pnlButtons.TabIndex = 3
        '
        'chkRunNow
        '
        Me.chkRunNow.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkRunNow.Location = New System.Drawing.Point(302, 11)
        Me.chkRunNow.Name = "chkRunNow"
        Me.chkRunNow.Size = New System.Drawing.Size(204, 18)
        Me.chkRunNow.TabIndex = 4
        Me.chkRunNow.Text = "Run task upon clicking Finish button"
        '
        'grpSep2
        '
        Me.grpSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep2.Location = New System.Drawing.Point(0, 0)
        Me.grpSep2.Name = "grpSep2"
        Me.grpSep2.Size = New System.Drawing.Size(679, 3)
        Me.grpSep2.TabIndex = 0
        Me.grpSep2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(600, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdFinish
        '
        Me.cmdFinish.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right)
        Me.cmdFinish.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdFinish.Location = New System.Drawing.Point(524, 8)
        Me.cmdFinish.Name = "cmdFinish"
        Me.cmdFinish.TabIndex = 5
        Me.cmdFinish.Text = "&Finish"
        '
        'cmdDelete
        '
        Me.cmdDelete.Enabled = False
        Me.cmdDelete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdDelete.Location = New System.Drawing.Point(153, 8)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.TabIndex = 3
        Me.cmdDelete.Text = "&Delete"
        '
        'cmdEdit
        '
        Me.cmdEdit.Enabled = False
        Me.cmdEdit.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdEdit.Location = New System.Drawing.Point(78, 8)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.TabIndex = 2
        Me.cmdEdit.Text = "&Edit"
        '
        'cmdAdd
        '
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdd.Location = New System.Drawing.Point(3, 8)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.TabIndex = 1
        Me.cmdAdd.Text = "&Add"
        '
        'grdDetails
        '
        Me.grdDetails.ContainingControl = Me
        Me.grdDetails.DataSource = Nothing
        Me.grdDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdDetails.Location = New System.Drawing.Point(3, 0)
        Me.grdDetails.Name = "grdDetails"
        Me.grdDetails.OcxState = CType(resources.GetObject("grdDetails.OcxState"), System.Windows.Forms.AxHost.State)
        Me.grdDetails.Size = New System.Drawing.Size(672, 309)
        Me.grdDetails.TabIndex = 2
        '
        'pnlForGrid
        '
        Me.pnlForGrid.Controls.Add(Me.grdDetails)
        Me.pnlForGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlForGrid.DockPadding.Bottom = 1
        Me.pnlForGrid.DockPadding.Left = 3
        Me.pnlForGrid.DockPadding.Right = 3
        Me.pnlForGrid.Location = New System.Drawing.Point(0, 87)
        Me.pnlForGrid.Name = "pnlForGrid"
        Me.pnlForGrid.Size = New System.Drawing.Size(678, 310)
        Me.pnlForGrid.TabIndex = 6
        '
        'frmWizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(678, 431)
        Me.Controls.Add(Me.pnlForGrid)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlTaskName)
        Me.Controls.Add(Me.pnlTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Task Settings (To SharePoint Library)"
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlIcon.ResumeLayout(False)
        Me.pnlTaskName.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        CType(Me.grdDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlForGrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
