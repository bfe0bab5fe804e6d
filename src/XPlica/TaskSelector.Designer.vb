Partial Class TaskSelector
#Region "Windows Form Designer generated code "
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TaskSelector))
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.DescriptionLabel = New System.Windows.Forms.Label
        Me.TaskView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TaskTypeImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.ActionPanel = New System.Windows.Forms.Panel
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ContainerPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.ActionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.DescriptionLabel)
        Me.ContainerPanel.Controls.Add(Me.TaskView)
        Me.ContainerPanel.Controls.Add(Me.BannerPanel)
        Me.ContainerPanel.Controls.Add(Me.ActionPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.DockPadding.All = 5
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 0)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(360, 212)
        Me.ContainerPanel.TabIndex = 0
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DescriptionLabel.Location = New System.Drawing.Point(5, 147)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(350, 28)
        Me.DescriptionLabel.TabIndex = 1
        '
        'TaskView
        '
        Me.TaskView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.TaskView.LargeImageList = Me.TaskTypeImageList
        Me.TaskView.Location = New System.Drawing.Point(5, 40)
        Me.TaskView.MultiSelect = False
        Me.TaskView.Name = "TaskView"
        Me.TaskView.Size = New System.Drawing.Size(350, 104)
        Me.TaskView.TabIndex = 2
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Width = 200
        '
        'TaskTypeImageList
        '
        Me.TaskTypeImageList.ImageSize = New System.Drawing.Size(32, 32)
        Me.TaskTypeImageList.ImageStream = CType(resources.GetObject("TaskTypeImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TaskTypeImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(5, 5)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(350, 31)
        Me.BannerPanel.TabIndex = 45
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Font = New System.Drawing.Font("Tahoma", 8.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BannerLabel.Location = New System.Drawing.Point(0, 0)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(350, 31)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "Select a task type for the export task. You can export document / picture library" & _
        " contents to a file system or to another library."
        '
        'ActionPanel
        '
        Me.ActionPanel.Controls.Add(Me.cmdCancel)
        Me.ActionPanel.Controls.Add(Me.cmdOK)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(5, 175)
        Me.ActionPanel.Name = "ActionPanel"
        Me.ActionPanel.Size = New System.Drawing.Size(350, 32)
        Me.ActionPanel.TabIndex = 43
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(274, 7)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(194, 7)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'TaskSelector
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(360, 212)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TaskSelector"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "New Task"
        Me.ContainerPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ActionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ActionPanel As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
#End Region
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TaskView As System.Windows.Forms.ListView
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskTypeImageList As System.Windows.Forms.ImageList
End Class
