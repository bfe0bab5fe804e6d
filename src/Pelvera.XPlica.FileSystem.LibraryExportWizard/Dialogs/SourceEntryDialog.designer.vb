Namespace Dialogs
Partial Class SourceEntryDialog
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
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents ContainerPanel As System.Windows.Forms.Panel
    Friend WithEvents ExplorerViewPanel As System.Windows.Forms.Panel
    Friend WithEvents EntryViewSplitter As System.Windows.Forms.Splitter
    Friend WithEvents ExplorerViewSplitter As System.Windows.Forms.Splitter
    Friend WithEvents EntryView As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents SourceTools As System.Windows.Forms.ToolBar
    Friend WithEvents EntryViewToolPanel As System.Windows.Forms.Panel
    Friend WithEvents ToolbarImageList As System.Windows.Forms.ImageList

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(SourceEntryDialog))
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.ContainerPanel = New System.Windows.Forms.Panel
        Me.ExplorerViewPanel = New System.Windows.Forms.Panel
        Me.ContentView = New Pelvera.SharePoint.Browsing.SPListView
        Me.ExplorerViewSplitter = New System.Windows.Forms.Splitter
        Me.ExplorerView = New Pelvera.SharePoint.Browsing.SPTreeView
        Me.EntryViewSplitter = New System.Windows.Forms.Splitter
        Me.EntryViewPanel = New System.Windows.Forms.Panel
        Me.EntryView = New AxVSFlex7U.AxVSFlexGrid
        Me.EntryViewToolPanel = New System.Windows.Forms.Panel
        Me.EntryViewTools = New System.Windows.Forms.ToolBar
        Me.btnAddSource = New System.Windows.Forms.ToolBarButton
        Me.btnRemoveSource = New System.Windows.Forms.ToolBarButton
        Me.btnRemoveAllSources = New System.Windows.Forms.ToolBarButton
        Me.ToolbarImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.AddedItemsLabel = New System.Windows.Forms.Label
        Me.SourceToolPanel = New System.Windows.Forms.Panel
        Me.ViewPanel = New System.Windows.Forms.Panel
        Me.txtSourceAddress = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SourceTools = New System.Windows.Forms.ToolBar
        Me.btnSep1 = New System.Windows.Forms.ToolBarButton
        Me.btnRefresh = New System.Windows.Forms.ToolBarButton
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.BannerPanel = New System.Windows.Forms.Panel
        Me.BannerLabel = New System.Windows.Forms.Label
        Me.ContainerPanel.SuspendLayout()
        Me.ExplorerViewPanel.SuspendLayout()
        Me.EntryViewPanel.SuspendLayout()
        CType(Me.EntryView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EntryViewToolPanel.SuspendLayout()
        Me.SourceToolPanel.SuspendLayout()
        Me.ViewPanel.SuspendLayout()
        Me.BannerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(561, 385)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(477, 385)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'ContainerPanel
        '
        Me.ContainerPanel.Controls.Add(Me.ExplorerViewPanel)
        Me.ContainerPanel.Controls.Add(Me.EntryViewSplitter)
        Me.ContainerPanel.Controls.Add(Me.EntryViewPanel)
        Me.ContainerPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContainerPanel.Location = New System.Drawing.Point(0, 62)
        Me.ContainerPanel.Name = "ContainerPanel"
        Me.ContainerPanel.Size = New System.Drawing.Size(652, 316)
        Me.ContainerPanel.TabIndex = 1
        '
        'ExplorerViewPanel
        '
        Me.ExplorerViewPanel.Controls.Add(Me.ContentView)
        Me.ExplorerViewPanel.Controls.Add(Me.ExplorerViewSplitter)
        Me.ExplorerViewPanel.Controls.Add(Me.ExplorerView)
        Me.ExplorerViewPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExplorerViewPanel.Location = New System.Drawing.Point(0, 0)
        Me.ExplorerViewPanel.Name = "ExplorerViewPanel"
        Me.ExplorerViewPanel.Size = New System.Drawing.Size(652, 201)
        Me.ExplorerViewPanel.TabIndex = 0
        '
        'ContentView
        '
        Me.ContentView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentView.HideSelection = False
        Me.ContentView.Location = New System.Drawing.Point(183, 0)
        Me.ContentView.Name = "ContentView"
        Me.ContentView.Size = New System.Drawing.Size(469, 201)
        Me.ContentView.TabIndex = 4
        Me.ContentView.View = System.Windows.Forms.View.Details
        '
        'ExplorerViewSplitter
        '
        Me.ExplorerViewSplitter.Location = New System.Drawing.Point(180, 0)
        Me.ExplorerViewSplitter.Name = "ExplorerViewSplitter"
        Me.ExplorerViewSplitter.Size = New System.Drawing.Size(3, 201)
        Me.ExplorerViewSplitter.TabIndex = 1
        Me.ExplorerViewSplitter.TabStop = False
        '
        'ExplorerView
        '
        Me.ExplorerView.Dock = System.Windows.Forms.DockStyle.Left
        Me.ExplorerView.EnumerationLevel = Pelvera.SharePoint.Browsing.SPTreeNodeType.[File]
        Me.ExplorerView.HideSelection = False
        Me.ExplorerView.HotTracking = True
        Me.ExplorerView.Location = New System.Drawing.Point(0, 0)
        Me.ExplorerView.Name = "ExplorerView"
        Me.ExplorerView.ShowByTitle = True
        Me.ExplorerView.ShowLines = False
        Me.ExplorerView.Size = New System.Drawing.Size(180, 201)
        Me.ExplorerView.Sorted = True
        Me.ExplorerView.SubView = Me.ContentView
        Me.ExplorerView.TabIndex = 3
        '
        'EntryViewSplitter
        '
        Me.EntryViewSplitter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.EntryViewSplitter.Location = New System.Drawing.Point(0, 201)
        Me.EntryViewSplitter.Name = "EntryViewSplitter"
        Me.EntryViewSplitter.Size = New System.Drawing.Size(652, 3)
        Me.EntryViewSplitter.TabIndex = 0
        Me.EntryViewSplitter.TabStop = False
        '
        'EntryViewPanel
        '
        Me.EntryViewPanel.Controls.Add(Me.EntryView)
        Me.EntryViewPanel.Controls.Add(Me.EntryViewToolPanel)
        Me.EntryViewPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.EntryViewPanel.Location = New System.Drawing.Point(0, 204)
        Me.EntryViewPanel.Name = "EntryViewPanel"
        Me.EntryViewPanel.Size = New System.Drawing.Size(652, 112)
        Me.EntryViewPanel.TabIndex = 2
        '
        'EntryView
        '
        Me.EntryView.ContainingControl = Me
        Me.EntryView.DataSource = Nothing
        Me.EntryView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EntryView.Location = New System.Drawing.Point(0, 24)
        Me.EntryView.Name = "EntryView"
        Me.EntryView.OcxState = CType(resources.GetObject("EntryView.OcxState"), System.Windows.Forms.AxHost.State)
        Me.EntryView.Size = New System.Drawing.Size(652, 88)
        Me.EntryView.TabIndex = 1
        '
        'EntryViewToolPanel
        '
        Me.EntryViewToolPanel.Controls.Add(Me.EntryViewTools)
        Me.EntryViewToolPanel.Controls.Add(Me.AddedItemsLabel)
        Me.EntryViewToolPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.EntryViewToolPanel.DockPadding.Top = 2
        Me.EntryViewToolPanel.Location = New System.Drawing.Point(0, 0)
        Me.EntryViewToolPanel.Name = "EntryViewToolPanel"
        Me.EntryViewToolPanel.Size = New System.Drawing.Size(652, 24)
        Me.EntryViewToolPanel.TabIndex = 8
        '
        'EntryViewTools
        '
        Me.EntryViewTools.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.EntryViewTools.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnAddSource, Me.btnRemoveSource, Me.btnRemoveAllSources})
        Me.EntryViewTools.Divider = False
        Me.EntryViewTools.DropDownArrows = True
        Me.EntryViewTools.ImageList = Me.ToolbarImageList
        Me.EntryViewTools.Location = New System.Drawing.Point(180, 2)
        Me.EntryViewTools.Name = "EntryViewTools"
        Me.EntryViewTools.ShowToolTips = True
        Me.EntryViewTools.Size = New System.Drawing.Size(472, 26)
        Me.EntryViewTools.TabIndex = 7
        Me.EntryViewTools.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'btnAddSource
        '
        Me.btnAddSource.Enabled = False
        Me.btnAddSource.ImageIndex = 1
        Me.btnAddSource.Tag = "Add Source"
        Me.btnAddSource.Text = "&Add"
        Me.btnAddSource.ToolTipText = "Add Source"
        '
        'btnRemoveSource
        '
        Me.btnRemoveSource.Enabled = False
        Me.btnRemoveSource.ImageIndex = 2
        Me.btnRemoveSource.Tag = "Remove Source"
        Me.btnRemoveSource.Text = "&Remove"
        Me.btnRemoveSource.ToolTipText = "Remove Source"
        '
        'btnRemoveAllSources
        '
        Me.btnRemoveAllSources.Enabled = False
        Me.btnRemoveAllSources.ImageIndex = 3
        Me.btnRemoveAllSources.Tag = "Remove All"
        Me.btnRemoveAllSources.Text = "Remove A&ll"
        Me.btnRemoveAllSources.ToolTipText = "Remove all source entries"
        '
        'ToolbarImageList
        '
        Me.ToolbarImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ToolbarImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ToolbarImageList.ImageStream = CType(resources.GetObject("ToolbarImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolbarImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'AddedItemsLabel
        '
        Me.AddedItemsLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.AddedItemsLabel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddedItemsLabel.Location = New System.Drawing.Point(0, 2)
        Me.AddedItemsLabel.Name = "AddedItemsLabel"
        Me.AddedItemsLabel.Size = New System.Drawing.Size(180, 22)
        Me.AddedItemsLabel.TabIndex = 6
        Me.AddedItemsLabel.Text = " Items to export:"
        Me.AddedItemsLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SourceToolPanel
        '
        Me.SourceToolPanel.Controls.Add(Me.ViewPanel)
        Me.SourceToolPanel.Controls.Add(Me.SourceTools)
        Me.SourceToolPanel.Controls.Add(Me.GroupBox1)
        Me.SourceToolPanel.Controls.Add(Me.BannerPanel)
        Me.SourceToolPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SourceToolPanel.DockPadding.Top = 3
        Me.SourceToolPanel.Location = New System.Drawing.Point(0, 0)
        Me.SourceToolPanel.Name = "SourceToolPanel"
        Me.SourceToolPanel.Size = New System.Drawing.Size(652, 62)
        Me.SourceToolPanel.TabIndex = 0
        '
        'ViewPanel
        '
        Me.ViewPanel.Controls.Add(Me.txtSourceAddress)
        Me.ViewPanel.Controls.Add(Me.Label2)
        Me.ViewPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewPanel.Location = New System.Drawing.Point(0, 36)
        Me.ViewPanel.Name = "ViewPanel"
        Me.ViewPanel.Size = New System.Drawing.Size(582, 26)
        Me.ViewPanel.TabIndex = 5
        '
        'txtSourceAddress
        '
        Me.txtSourceAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSourceAddress.Location = New System.Drawing.Point(56, 2)
        Me.txtSourceAddress.Name = "txtSourceAddress"
        Me.txtSourceAddress.ReadOnly = True
        Me.txtSourceAddress.Size = New System.Drawing.Size(524, 21)
        Me.txtSourceAddress.TabIndex = 7
        Me.txtSourceAddress.Text = ""
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(4, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Source:"
        '
        'SourceTools
        '
        Me.SourceTools.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.SourceTools.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.btnSep1, Me.btnRefresh})
        Me.SourceTools.Divider = False
        Me.SourceTools.Dock = System.Windows.Forms.DockStyle.Right
        Me.SourceTools.DropDownArrows = True
        Me.SourceTools.ImageList = Me.ToolbarImageList
        Me.SourceTools.Location = New System.Drawing.Point(582, 36)
        Me.SourceTools.Name = "SourceTools"
        Me.SourceTools.ShowToolTips = True
        Me.SourceTools.Size = New System.Drawing.Size(70, 26)
        Me.SourceTools.TabIndex = 0
        Me.SourceTools.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        '
        'btnSep1
        '
        Me.btnSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.btnSep1.Visible = False
        '
        'btnRefresh
        '
        Me.btnRefresh.ImageIndex = 0
        Me.btnRefresh.Tag = "Refresh"
        Me.btnRefresh.Text = "Refresh"
        Me.btnRefresh.ToolTipText = "Refresh selected source (F5)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(652, 3)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        '
        'BannerPanel
        '
        Me.BannerPanel.Controls.Add(Me.BannerLabel)
        Me.BannerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BannerPanel.DockPadding.Left = 5
        Me.BannerPanel.DockPadding.Right = 5
        Me.BannerPanel.DockPadding.Top = 1
        Me.BannerPanel.Location = New System.Drawing.Point(0, 3)
        Me.BannerPanel.Name = "BannerPanel"
        Me.BannerPanel.Size = New System.Drawing.Size(652, 30)
        Me.BannerPanel.TabIndex = 8
        '
        'BannerLabel
        '
        Me.BannerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BannerLabel.Location = New System.Drawing.Point(5, 1)
        Me.BannerLabel.Name = "BannerLabel"
        Me.BannerLabel.Size = New System.Drawing.Size(642, 29)
        Me.BannerLabel.TabIndex = 8
        Me.BannerLabel.Text = "Select libraries, folders or files and click on Add button to export. Select an i" & _
            "tem in bottom grid and click Remove button to remove an item added for export."
        '
        'SourceEntryDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(652, 413)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.ContainerPanel)
        Me.Controls.Add(Me.SourceToolPanel)
        Me.DockPadding.Bottom = 35
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(660, 440)
        Me.Name = "SourceEntryDialog"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select items"
        Me.ContainerPanel.ResumeLayout(False)
        Me.ExplorerViewPanel.ResumeLayout(False)
        Me.EntryViewPanel.ResumeLayout(False)
        CType(Me.EntryView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EntryViewToolPanel.ResumeLayout(False)
        Me.SourceToolPanel.ResumeLayout(False)
        Me.ViewPanel.ResumeLayout(False)
        Me.BannerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContentView As Pelvera.SharePoint.Browsing.SPListView
    Friend WithEvents ExplorerView As Pelvera.SharePoint.Browsing.SPTreeView
    Friend WithEvents EntryViewPanel As System.Windows.Forms.Panel
    Friend WithEvents EntryViewTools As System.Windows.Forms.ToolBar
    Friend WithEvents AddedItemsLabel As System.Windows.Forms.Label
    Friend WithEvents SourceToolPanel As System.Windows.Forms.Panel
    Friend WithEvents btnRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BannerPanel As System.Windows.Forms.Panel
    Friend WithEvents BannerLabel As System.Windows.Forms.Label
    Friend WithEvents ViewPanel As System.Windows.Forms.Panel
    Friend WithEvents btnAddSource As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRemoveSource As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnRemoveAllSources As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtSourceAddress As System.Windows.Forms.TextBox
End Class
End Namespace
