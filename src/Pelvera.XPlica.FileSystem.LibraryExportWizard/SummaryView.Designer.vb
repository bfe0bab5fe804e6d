Partial Class SummaryView

#Region " Designer "

    Friend WithEvents TaskDetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ExportSourceDetailPanel As System.Windows.Forms.Panel
    Friend WithEvents ContentGrid As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblExportTaskName As System.Windows.Forms.Label
    Friend WithEvents lblExportOption As System.Windows.Forms.Label
    Friend WithEvents lblOverwriteExisting As System.Windows.Forms.Label
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SummaryView))
        Me.TaskDetailPanel = New System.Windows.Forms.Panel
        Me.lblOverwriteExisting = New System.Windows.Forms.Label
        Me.lblExportOption = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblExportTaskName = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.ExportSourceDetailPanel = New System.Windows.Forms.Panel
        Me.ContentGrid = New AxVSFlex7U.AxVSFlexGrid
        Me.TaskDetailPanel.SuspendLayout()
        Me.ExportSourceDetailPanel.SuspendLayout()
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TaskDetailPanel
        '
        Me.TaskDetailPanel.Controls.Add(Me.lblOverwriteExisting)
        Me.TaskDetailPanel.Controls.Add(Me.lblExportOption)
        Me.TaskDetailPanel.Controls.Add(Me.Label3)
        Me.TaskDetailPanel.Controls.Add(Me.lblExportTaskName)
        Me.TaskDetailPanel.Controls.Add(Me.Label1)
        Me.TaskDetailPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TaskDetailPanel.Location = New System.Drawing.Point(0, 0)
        Me.TaskDetailPanel.Name = "TaskDetailPanel"
        Me.TaskDetailPanel.Size = New System.Drawing.Size(544, 39)
        Me.TaskDetailPanel.TabIndex = 0
        '
        'lblOverwriteExisting
        '
        Me.lblOverwriteExisting.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOverwriteExisting.BackColor = System.Drawing.SystemColors.Info
        Me.lblOverwriteExisting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOverwriteExisting.ForeColor = System.Drawing.SystemColors.InfoText
        Me.lblOverwriteExisting.Location = New System.Drawing.Point(319, 0)
        Me.lblOverwriteExisting.Name = "lblOverwriteExisting"
        Me.lblOverwriteExisting.Size = New System.Drawing.Size(225, 36)
        Me.lblOverwriteExisting.TabIndex = 6
        '
        'lblExportOption
        '
        Me.lblExportOption.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExportOption.Location = New System.Drawing.Point(84, 19)
        Me.lblExportOption.Name = "lblExportOption"
        Me.lblExportOption.Size = New System.Drawing.Size(231, 16)
        Me.lblExportOption.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(0, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 17)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Export Option:"
        '
        'lblExportTaskName
        '
        Me.lblExportTaskName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblExportTaskName.Location = New System.Drawing.Point(84, 0)
        Me.lblExportTaskName.Name = "lblExportTaskName"
        Me.lblExportTaskName.Size = New System.Drawing.Size(231, 16)
        Me.lblExportTaskName.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Task Name:"
        '
        'ExportSourceDetailPanel
        '
        Me.ExportSourceDetailPanel.Controls.Add(Me.ContentGrid)
        Me.ExportSourceDetailPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExportSourceDetailPanel.Location = New System.Drawing.Point(0, 39)
        Me.ExportSourceDetailPanel.Name = "ExportSourceDetailPanel"
        Me.ExportSourceDetailPanel.Size = New System.Drawing.Size(544, 185)
        Me.ExportSourceDetailPanel.TabIndex = 1
        '
        'ContentGrid
        '
        Me.ContentGrid.ContainingControl = Me
        Me.ContentGrid.DataSource = Nothing
        Me.ContentGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGrid.Location = New System.Drawing.Point(0, 0)
        Me.ContentGrid.Name = "ContentGrid"
        Me.ContentGrid.OcxState = CType(resources.GetObject("ContentGrid.OcxState"), System.Windows.Forms.AxHost.State)
        Me.ContentGrid.Size = New System.Drawing.Size(544, 185)
        Me.ContentGrid.TabIndex = 0
        '
        'SummaryView
        '
        Me.Controls.Add(Me.ExportSourceDetailPanel)
        Me.Controls.Add(Me.TaskDetailPanel)
        Me.Name = "SummaryView"
        Me.TaskDetailPanel.ResumeLayout(False)
        Me.ExportSourceDetailPanel.ResumeLayout(False)
        CType(Me.ContentGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region ' Designer

End Class ' Class SummaryView
