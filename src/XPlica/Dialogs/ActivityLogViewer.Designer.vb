Namespace Dialogs
Partial Class ActivityLogViewer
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

    Friend WithEvents BannerPanel As System.Windows.Forms.Panel

    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel

    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents TaskActivityPageContainer As System.Windows.Forms.TabControl
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdPrevious As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents InformationPanel As System.Windows.Forms.Panel
    Friend WithEvents txtEndTime As System.Windows.Forms.Label
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents txtRemarks As System.Windows.Forms.Label
    Friend WithEvents lblRemarks As System.Windows.Forms.Label
    Friend WithEvents txtStartTime As System.Windows.Forms.Label
    Friend WithEvents lblStartTime As System.Windows.Forms.Label
    Friend WithEvents txtTaskName As System.Windows.Forms.Label
    Friend WithEvents lblTaskName As System.Windows.Forms.Label
    Friend WithEvents ActivityLogImageList As System.Windows.Forms.ImageList
    Friend WithEvents chkExpandAll As System.Windows.Forms.CheckBox
    Friend WithEvents Sep1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtElapsedTime As System.Windows.Forms.Label
    Friend WithEvents lblElapsedTime As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ActivityLogViewer))
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.TaskActivityPageContainer = New System.Windows.Forms.TabControl
        Me.InformationPanel = New System.Windows.Forms.Panel
        Me.Sep1 = New System.Windows.Forms.GroupBox
        Me.cmdPrevious = New System.Windows.Forms.Button
        Me.ActivityLogImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdNext = New System.Windows.Forms.Button
        Me.txtEndTime = New System.Windows.Forms.Label
        Me.lblEndTime = New System.Windows.Forms.Label
        Me.txtRemarks = New System.Windows.Forms.Label
        Me.lblRemarks = New System.Windows.Forms.Label
        Me.txtStartTime = New System.Windows.Forms.Label
        Me.lblStartTime = New System.Windows.Forms.Label
        Me.txtTaskName = New System.Windows.Forms.Label
        Me.lblTaskName = New System.Windows.Forms.Label
        Me.cmdClose = New System.Windows.Forms.Button
        Me.chkExpandAll = New System.Windows.Forms.CheckBox
        Me.txtElapsedTime = New System.Windows.Forms.Label
        Me.lblElapsedTime = New System.Windows.Forms.Label
        Me.BannerPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        Me.InformationPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.DockPadding.All = 5
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(644, 36)
        Me.BannerPanel.TabIndex = 0
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(5, 5)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(634, 26)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "View task summary, errors, detailed activity log and task settings. Use up-down a" & _
        "rrow key buttons to view previous or next task activity history."
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskActivityPageContainer)
        Me.ContainerPanel.Controls.Add(Me.InformationPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.DockPadding.Left = 2
        Me.ContainerPanel.DockPadding.Right = 2
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 36)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(644, 336)
        Me.ContainerPanel.TabIndex = 1
        '
        'TaskActivityPageContainer
        '
        Me.TaskActivityPageContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskActivityPageContainer.Location = New System.Drawing.Point(2, 72)
        Me.TaskActivityPageContainer.Name = "TaskActivityPageContainer"
        Me.TaskActivityPageContainer.SelectedIndex = 0
        Me.TaskActivityPageContainer.ShowToolTips = True
        Me.TaskActivityPageContainer.Size = New System.Drawing.Size(640, 264)
        Me.TaskActivityPageContainer.TabIndex = 0
        '
        'InformationPanel
        '
        Me.InformationPanel.Controls.Add(Me.txtElapsedTime)
        Me.InformationPanel.Controls.Add(Me.lblElapsedTime)
        Me.InformationPanel.Controls.Add(Me.Sep1)
        Me.InformationPanel.Controls.Add(Me.cmdPrevious)
        Me.InformationPanel.Controls.Add(Me.cmdNext)
        Me.InformationPanel.Controls.Add(Me.txtEndTime)
        Me.InformationPanel.Controls.Add(Me.lblEndTime)
        Me.InformationPanel.Controls.Add(Me.txtRemarks)
        Me.InformationPanel.Controls.Add(Me.lblRemarks)
        Me.InformationPanel.Controls.Add(Me.txtStartTime)
        Me.InformationPanel.Controls.Add(Me.lblStartTime)
        Me.InformationPanel.Controls.Add(Me.txtTaskName)
        Me.InformationPanel.Controls.Add(Me.lblTaskName)
        Me.InformationPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.InformationPanel.Location = New System.Drawing.Point(2, 0)
        Me.InformationPanel.Name = "InformationPanel"
        Me.InformationPanel.Size = New System.Drawing.Size(640, 72)
        Me.InformationPanel.TabIndex = 1
        '
        'Sep1
        '
        Me.Sep1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Sep1.Location = New System.Drawing.Point(0, 0)
        Me.Sep1.Name = "Sep1"
        Me.Sep1.Size = New System.Drawing.Size(640, 3)
        Me.Sep1.TabIndex = 21
        Me.Sep1.TabStop = False
        '
        'cmdPrevious
        '
        Me.cmdPrevious.ImageIndex = 1
        Me.cmdPrevious.ImageList = Me.ActivityLogImageList
        Me.cmdPrevious.Location = New System.Drawing.Point(612, 40)
        Me.cmdPrevious.Name = "cmdPrevious"
        Me.cmdPrevious.Size = New System.Drawing.Size(24, 24)
        Me.cmdPrevious.TabIndex = 20
        '
        'ActivityLogImageList
        '
        Me.ActivityLogImageList.ImageSize = New System.Drawing.Size(9, 10)
        Me.ActivityLogImageList.ImageStream = CType(resources.GetObject("ActivityLogImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ActivityLogImageList.TransparentColor = System.Drawing.Color.White
        '
        'cmdNext
        '
        Me.cmdNext.ImageIndex = 0
        Me.cmdNext.ImageList = Me.ActivityLogImageList
        Me.cmdNext.Location = New System.Drawing.Point(612, 8)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.Size = New System.Drawing.Size(24, 24)
        Me.cmdNext.TabIndex = 19
        '
        'txtEndTime
        '
        Me.txtEndTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtEndTime.Location = New System.Drawing.Point(292, 28)
        Me.txtEndTime.Name = "txtEndTime"
        Me.txtEndTime.Size = New System.Drawing.Size(144, 16)
        Me.txtEndTime.TabIndex = 18
        '
        'lblEndTime
        '
        Me.lblEndTime.AutoSize = True
        Me.lblEndTime.Location = New System.Drawing.Point(232, 28)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(55, 17)
        Me.lblEndTime.TabIndex = 17
        Me.lblEndTime.Text = "End Time:"
        '
        'txtRemarks
        '
        Me.txtRemarks.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtRemarks.Location = New System.Drawing.Point(79, 49)
        Me.txtRemarks.Name = "txtRemarks"
        Me.txtRemarks.Size = New System.Drawing.Size(525, 15)
        Me.txtRemarks.TabIndex = 16
        '
        'lblRemarks
        '
        Me.lblRemarks.AutoSize = True
        Me.lblRemarks.Location = New System.Drawing.Point(4, 49)
        Me.lblRemarks.Name = "lblRemarks"
        Me.lblRemarks.Size = New System.Drawing.Size(51, 17)
        Me.lblRemarks.TabIndex = 15
        Me.lblRemarks.Text = "Remarks:"
        '
        'txtStartTime
        '
        Me.txtStartTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtStartTime.Location = New System.Drawing.Point(79, 28)
        Me.txtStartTime.Name = "txtStartTime"
        Me.txtStartTime.Size = New System.Drawing.Size(144, 16)
        Me.txtStartTime.TabIndex = 14
        '
        'lblStartTime
        '
        Me.lblStartTime.AutoSize = True
        Me.lblStartTime.Location = New System.Drawing.Point(4, 28)
        Me.lblStartTime.Name = "lblStartTime"
        Me.lblStartTime.Size = New System.Drawing.Size(60, 17)
        Me.lblStartTime.TabIndex = 13
        Me.lblStartTime.Text = "Start Time:"
        '
        'txtTaskName
        '
        Me.txtTaskName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtTaskName.Location = New System.Drawing.Point(79, 8)
        Me.txtTaskName.Name = "txtTaskName"
        Me.txtTaskName.Size = New System.Drawing.Size(525, 16)
        Me.txtTaskName.TabIndex = 12
        '
        'lblTaskName
        '
        Me.lblTaskName.AutoSize = True
        Me.lblTaskName.Location = New System.Drawing.Point(4, 8)
        Me.lblTaskName.Name = "lblTaskName"
        Me.lblTaskName.Size = New System.Drawing.Size(64, 17)
        Me.lblTaskName.TabIndex = 11
        Me.lblTaskName.Text = "Task Name:"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(554, 379)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "&Close"
        '
        'chkExpandAll
        '
        Me.chkExpandAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkExpandAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkExpandAll.Location = New System.Drawing.Point(8, 380)
        Me.chkExpandAll.Name = "chkExpandAll"
        Me.chkExpandAll.Size = New System.Drawing.Size(80, 20)
        Me.chkExpandAll.TabIndex = 3
        Me.chkExpandAll.Text = "&Expand All"
        '
        'txtElapsedTime
        '
        Me.txtElapsedTime.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtElapsedTime.Location = New System.Drawing.Point(523, 28)
        Me.txtElapsedTime.Name = "txtElapsedTime"
        Me.txtElapsedTime.Size = New System.Drawing.Size(81, 16)
        Me.txtElapsedTime.TabIndex = 23
        '
        'lblElapsedTime
        '
        Me.lblElapsedTime.AutoSize = True
        Me.lblElapsedTime.Location = New System.Drawing.Point(444, 28)
        Me.lblElapsedTime.Name = "lblElapsedTime"
        Me.lblElapsedTime.Size = New System.Drawing.Size(75, 17)
        Me.lblElapsedTime.TabIndex = 22
        Me.lblElapsedTime.Text = "Elasped Time:"
        '
        'ActivityLogViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(644, 407)
        Me.Controls.Add(Me.chkExpandAll)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.DockPadding.Bottom = 35
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(652, 434)
        Me.Name = "ActivityLogViewer"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Activity Log Viewer"
        Me.BannerPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        Me.InformationPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
