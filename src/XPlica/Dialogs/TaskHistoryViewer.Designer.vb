Namespace Dialogs
Partial Class TaskHistoryViewer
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

    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents btnGo As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnViewActivityLog As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRemove As System.Windows.Forms.ToolBarButton
    Friend WithEvents lblNumberOfDays As System.Windows.Forms.Label
    Friend WithEvents txtNumberOfDays As System.Windows.Forms.TextBox
    Friend WithEvents lblDays As System.Windows.Forms.Label
    Friend WithEvents TaskStatusImageList As System.Windows.Forms.ImageList
    Friend WithEvents btnRemoveAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents TaskStatusTools As System.Windows.Forms.ToolBar
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TaskStatusToolsPanel As System.Windows.Forms.Panel
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents TaskHistoryGrid As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents btnSeperator As System.Windows.Forms.ToolBarButton
    Friend WithEvents chkExpandAll As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TaskHistoryViewer))
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.TaskStatusToolsPanel = New System.Windows.Forms.Panel
        Me.lblDays = New System.Windows.Forms.Label
        Me.txtNumberOfDays = New System.Windows.Forms.TextBox
        Me.lblNumberOfDays = New System.Windows.Forms.Label
        Me.TaskStatusTools = New System.Windows.Forms.ToolBar
        Me.btnGo = New System.Windows.Forms.ToolBarButton
        Me.btnSeperator = New System.Windows.Forms.ToolBarButton
        Me.btnRefresh = New System.Windows.Forms.ToolBarButton
        Me.btnViewActivityLog = New System.Windows.Forms.ToolBarButton
        Me.btnRemove = New System.Windows.Forms.ToolBarButton
        Me.btnRemoveAll = New System.Windows.Forms.ToolBarButton
        Me.TaskStatusImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.cmdClose = New System.Windows.Forms.Button
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.TaskHistoryGrid = New AxVSFlex7U.AxVSFlexGrid
        Me.chkExpandAll = New System.Windows.Forms.CheckBox
        Me.BannerPanel.SuspendLayout()
        Me.TaskStatusToolsPanel.SuspendLayout()
        Me.ContainerPanel.SuspendLayout()
        CType(Me.TaskHistoryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BannerPanel
        '
        Me.BannerPanel.BackColor = System.Drawing.SystemColors.Control
        Me.BannerPanel.Controls.Add(Me.GroupBox1)
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.Location = New System.Drawing.Point(0, 0)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(692, 36)
        Me.BannerPanel.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox1.Location = New System.Drawing.Point(0, 32)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(692, 4)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'BannerLabel
        '
        Me.BannerLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BannerLabel.Location = New System.Drawing.Point(5, 5)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(682, 26)
        Me.BannerLabel.TabIndex = 0
        Me.BannerLabel.Text = "View task status for specified number of days."
        '
        'TaskStatusToolsPanel
        '
        Me.TaskStatusToolsPanel.Controls.Add(Me.lblDays)
        Me.TaskStatusToolsPanel.Controls.Add(Me.txtNumberOfDays)
        Me.TaskStatusToolsPanel.Controls.Add(Me.lblNumberOfDays)
        Me.TaskStatusToolsPanel.Controls.Add(Me.TaskStatusTools)
        Me.TaskStatusToolsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TaskStatusToolsPanel.Location = New System.Drawing.Point(0, 36)
        Me.TaskStatusToolsPanel.Name = "TaskStatusToolsPanel"
        Me.TaskStatusToolsPanel.Size = New System.Drawing.Size(692, 28)
        Me.TaskStatusToolsPanel.TabIndex = 1
        '
        'lblDays
        '
        Me.lblDays.Location = New System.Drawing.Point(144, 4)
        Me.lblDays.Name = "lblDays"
        Me.lblDays.Size = New System.Drawing.Size(28, 20)
        Me.lblDays.TabIndex = 2
        Me.lblDays.Text = "days"
        '
        'txtNumberOfDays
        '
        Me.txtNumberOfDays.Location = New System.Drawing.Point(96, 3)
        Me.txtNumberOfDays.Name = "txtNumberOfDays"
        Me.txtNumberOfDays.Size = New System.Drawing.Size(44, 21)
        Me.txtNumberOfDays.TabIndex = 1
        Me.txtNumberOfDays.Text = "7"
        '
        'lblNumberOfDays
        '
        Me.lblNumberOfDays.Location = New System.Drawing.Point(4, 4)
        Me.lblNumberOfDays.Name = "lblNumberOfDays"
        Me.lblNumberOfDays.Size = New System.Drawing.Size(84, 20)
        Me.lblNumberOfDays.TabIndex = 0
        Me.lblNumberOfDays.Text = "Show status for"
        '
        'TaskStatusTools
        '
        Me.TaskStatusTools.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.TaskStatusTools.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnGo, Me.btnSeperator, Me.btnRefresh, Me.btnViewActivityLog, Me.btnRemove, Me.btnRemoveAll})
        Me.TaskStatusTools.Divider = False
        Me.TaskStatusTools.Dock = System.Windows.Forms.DockStyle.None
        Me.TaskStatusTools.DropDownArrows = True
        Me.TaskStatusTools.ImageList = Me.TaskStatusImageList
        Me.TaskStatusTools.Location = New System.Drawing.Point(172, 0)
        Me.TaskStatusTools.Name = "TaskStatusTools"
        Me.TaskStatusTools.ShowToolTips = True
        Me.TaskStatusTools.Size = New System.Drawing.Size(468, 26)
        Me.TaskStatusTools.TabIndex = 3
        Me.TaskStatusTools.TabStop = True
        Me.TaskStatusTools.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.TaskStatusTools.Wrappable = False
        '
        'btnGo
        '
        Me.btnGo.ImageIndex = 4
        Me.btnGo.Tag = "Go"
        Me.btnGo.Text = "&Go"
        '
        'btnSeperator
        '
        Me.btnSeperator.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'btnRefresh
        '
        Me.btnRefresh.ImageIndex = 3
        Me.btnRefresh.Tag = "Refresh"
        Me.btnRefresh.Text = "Refresh"
        '
        'btnViewActivityLog
        '
        Me.btnViewActivityLog.ImageIndex = 0
        Me.btnViewActivityLog.Tag = "View Activity Log"
        Me.btnViewActivityLog.Text = "View &Activity Log"
        '
        'btnRemove
        '
        Me.btnRemove.ImageIndex = 1
        Me.btnRemove.Tag = "Remove"
        Me.btnRemove.Text = "&Remove"
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.ImageIndex = 2
        Me.btnRemoveAll.Tag = "Remove All"
        Me.btnRemoveAll.Text = "Remove A&ll"
        '
        'TaskStatusImageList
        '
        Me.TaskStatusImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.TaskStatusImageList.ImageStream = CType(resources.GetObject("TaskStatusImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TaskStatusImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Location = New System.Drawing.Point(599, 415)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "&Close"
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.TaskHistoryGrid)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.DockPadding.Left = 5
        Me.ContainerPanel.DockPadding.Right = 5
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 64)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(692, 344)
        Me.ContainerPanel.TabIndex = 2
        '
        'TaskHistoryGrid
        '
        Me.TaskHistoryGrid.ContainingControl = Me
        Me.TaskHistoryGrid.DataSource = Nothing
        Me.TaskHistoryGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TaskHistoryGrid.Location = New System.Drawing.Point(5, 0)
        Me.TaskHistoryGrid.Name = "TaskHistoryGrid"
        Me.TaskHistoryGrid.OcxState = CType(resources.GetObject("TaskHistoryGrid.OcxState"), System.Windows.Forms.AxHost.State)
        Me.TaskHistoryGrid.Size = New System.Drawing.Size(682, 344)
        Me.TaskHistoryGrid.TabIndex = 0
        '
        'chkExpandAll
        '
        Me.chkExpandAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkExpandAll.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkExpandAll.Location = New System.Drawing.Point(4, 418)
        Me.chkExpandAll.Name = "chkExpandAll"
        Me.chkExpandAll.Size = New System.Drawing.Size(80, 16)
        Me.chkExpandAll.TabIndex = 4
        Me.chkExpandAll.Text = "&Expand All"
        '
        'TaskHistoryViewer
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(692, 443)
        Me.Controls.Add(Me.chkExpandAll)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.TaskStatusToolsPanel)
        Me.Controls.Add(Me.BannerPanel)
        Me.DockPadding.Bottom = 35
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(700, 470)
        Me.Name = "TaskHistoryViewer"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Task Status"
        Me.BannerPanel.ResumeLayout(False)
        Me.TaskStatusToolsPanel.ResumeLayout(False)
        Me.ContainerPanel.ResumeLayout(False)
        CType(Me.TaskHistoryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
End Namespace
