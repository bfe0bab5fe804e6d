<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents MainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuTask As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCopy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRun As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCancel As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTaskStatus As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCleanupHistory As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSummary As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTools As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUserSid As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuReadme As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents lvwTasks As System.Windows.Forms.ListView
    Friend WithEvents colTaskName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTaskType As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCreatedOn As System.Windows.Forms.ColumnHeader
    Friend WithEvents colLastModified As System.Windows.Forms.ColumnHeader
    Friend WithEvents RunPanel As System.Windows.Forms.Panel
    Friend WithEvents lblRunAction As System.Windows.Forms.Label
    Friend WithEvents prgRun As System.Windows.Forms.ProgressBar
    Friend WithEvents sbStatus As System.Windows.Forms.StatusBar
    Friend WithEvents DetailsSplitter As System.Windows.Forms.Splitter
    Friend WithEvents tabDetails As System.Windows.Forms.TabControl
    Friend WithEvents pageDetails As System.Windows.Forms.TabPage
    Friend WithEvents pageProperties As System.Windows.Forms.TabPage
    Friend WithEvents DetailsGrid As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents lvwProperties As System.Windows.Forms.ListView
    Friend WithEvents colPropertyName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPropertyValue As System.Windows.Forms.ColumnHeader

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MainMenu = New System.Windows.Forms.MainMenu(Me.components)
        Me.mnuTask = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuCopy = New System.Windows.Forms.MenuItem
        Me.mnuSep1 = New System.Windows.Forms.MenuItem
        Me.mnuRun = New System.Windows.Forms.MenuItem
        Me.mnuCancel = New System.Windows.Forms.MenuItem
        Me.mnuSep2 = New System.Windows.Forms.MenuItem
        Me.mnuTaskStatus = New System.Windows.Forms.MenuItem
        Me.mnuCleanupHistory = New System.Windows.Forms.MenuItem
        Me.mnuSummary = New System.Windows.Forms.MenuItem
        Me.mnuSep3 = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.mnuTools = New System.Windows.Forms.MenuItem
        Me.mnuUserSid = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuReadme = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.lvwTasks = New System.Windows.Forms.ListView
        Me.colTaskName = New System.Windows.Forms.ColumnHeader
        Me.colTaskType = New System.Windows.Forms.ColumnHeader
        Me.colCreatedOn = New System.Windows.Forms.ColumnHeader
        Me.colLastModified = New System.Windows.Forms.ColumnHeader
        Me.RunPanel = New System.Windows.Forms.Panel
        Me.lblRunAction = New System.Windows.Forms.Label
        Me.prgRun = New System.Windows.Forms.ProgressBar
        Me.sbStatus = New System.Windows.Forms.StatusBar
        Me.DetailsSplitter = New System.Windows.Forms.Splitter
        Me.tabDetails = New System.Windows.Forms.TabControl
        Me.pageDetails = New System.Windows.Forms.TabPage
        Me.pageProperties = New System.Windows.Forms.TabPage
        Me.DetailsGrid = New AxVSFlex7U.AxVSFlexGrid
        Me.lvwProperties = New System.Windows.Forms.ListView
        Me.colPropertyName = New System.Windows.Forms.ColumnHeader
        Me.colPropertyValue = New System.Windows.Forms.ColumnHeader
        CType(Me.DetailsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.RunPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuTask, Me.mnuTools, Me.mnuHelp})
        '
        'mnuTask
        '
        Me.mnuTask.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuNew, Me.mnuEdit, Me.mnuDelete, Me.mnuCopy, Me.mnuSep1, Me.mnuRun, Me.mnuCancel, Me.mnuSep2, Me.mnuTaskStatus, Me.mnuCleanupHistory, Me.mnuSummary, Me.mnuSep3, Me.mnuExit})
        Me.mnuTask.Text = "&Task"
        Me.mnuNew.Text = "&New Task..."
        Me.mnuNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.mnuEdit.Text = "&Edit..."
        Me.mnuDelete.Text = "&Delete"
        Me.mnuDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.mnuCopy.Text = "&Copy..."
        Me.mnuSep1.Text = "-"
        Me.mnuRun.Text = "&Run"
        Me.mnuRun.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.mnuCancel.Text = "C&ancel"
        Me.mnuCancel.Enabled = False
        Me.mnuSep2.Text = "-"
        Me.mnuTaskStatus.Text = "Task &Status..."
        Me.mnuCleanupHistory.Text = "Clean&up History..."
        Me.mnuSummary.Text = "Su&mmary..."
        Me.mnuSep3.Text = "-"
        Me.mnuExit.Text = "E&xit"
        '
        'mnuTools
        '
        Me.mnuTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuUserSid})
        Me.mnuTools.Text = "T&ools"
        Me.mnuUserSid.Text = "Get User &SID..."
        '
        'mnuHelp
        '
        Me.mnuHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuReadme, Me.mnuAbout})
        Me.mnuHelp.Text = "&Help"
        Me.mnuReadme.Text = "&Readme"
        Me.mnuAbout.Text = "&About..."
        '
        'lvwTasks
        '
        Me.lvwTasks.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colTaskName, Me.colTaskType, Me.colCreatedOn, Me.colLastModified})
        Me.lvwTasks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwTasks.FullRowSelect = True
        Me.lvwTasks.HideSelection = False
        Me.lvwTasks.MultiSelect = False
        Me.lvwTasks.Name = "lvwTasks"
        Me.lvwTasks.TabIndex = 0
        Me.lvwTasks.View = System.Windows.Forms.View.Details
        Me.colTaskName.Text = "Task Name"
        Me.colTaskName.Width = 200
        Me.colTaskType.Text = "Task Type"
        Me.colTaskType.Width = 190
        Me.colCreatedOn.Text = "Created On"
        Me.colCreatedOn.Width = 140
        Me.colLastModified.Text = "Last Modified"
        Me.colLastModified.Width = 140
        '
        'RunPanel
        '
        Me.RunPanel.Controls.Add(Me.lblRunAction)
        Me.RunPanel.Controls.Add(Me.prgRun)
        Me.RunPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RunPanel.Name = "RunPanel"
        Me.RunPanel.Size = New System.Drawing.Size(680, 44)
        Me.RunPanel.Visible = False
        Me.lblRunAction.Location = New System.Drawing.Point(8, 4)
        Me.lblRunAction.Name = "lblRunAction"
        Me.lblRunAction.Size = New System.Drawing.Size(664, 16)
        Me.prgRun.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.prgRun.Location = New System.Drawing.Point(8, 22)
        Me.prgRun.Name = "prgRun"
        Me.prgRun.Size = New System.Drawing.Size(664, 16)
        '
        'DetailsSplitter
        '
        Me.DetailsSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DetailsSplitter.Name = "DetailsSplitter"
        '
        'tabDetails
        '
        Me.tabDetails.Controls.Add(Me.pageDetails)
        Me.tabDetails.Controls.Add(Me.pageProperties)
        Me.tabDetails.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.tabDetails.Name = "tabDetails"
        Me.tabDetails.Size = New System.Drawing.Size(680, 180)
        Me.tabDetails.TabIndex = 1
        Me.pageDetails.Controls.Add(Me.DetailsGrid)
        Me.pageDetails.Name = "pageDetails"
        Me.pageDetails.Text = "Details"
        Me.pageProperties.Controls.Add(Me.lvwProperties)
        Me.pageProperties.Name = "pageProperties"
        Me.pageProperties.Text = "Properties"
        Me.DetailsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsGrid.Name = "DetailsGrid"
        Me.lvwProperties.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colPropertyName, Me.colPropertyValue})
        Me.lvwProperties.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwProperties.FullRowSelect = True
        Me.lvwProperties.Name = "lvwProperties"
        Me.lvwProperties.View = System.Windows.Forms.View.Details
        Me.colPropertyName.Text = "Property"
        Me.colPropertyName.Width = 180
        Me.colPropertyValue.Text = "Value"
        Me.colPropertyValue.Width = 440
        '
        'sbStatus
        '
        Me.sbStatus.Name = "sbStatus"
        Me.sbStatus.Size = New System.Drawing.Size(680, 20)
        '
        'MainWindow
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(680, 520)
        Me.Controls.Add(Me.lvwTasks)
        Me.Controls.Add(Me.DetailsSplitter)
        Me.Controls.Add(Me.tabDetails)
        Me.Controls.Add(Me.RunPanel)
        Me.Controls.Add(Me.sbStatus)
        Me.Menu = Me.MainMenu
        Me.Name = "MainWindow"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "XPlica"
        CType(Me.DetailsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RunPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
