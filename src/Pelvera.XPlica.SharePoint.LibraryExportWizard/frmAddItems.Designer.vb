Partial Class frmAddItems
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "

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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddItems))
        Me.pnlTitle = New System.Windows.Forms.Panel
        Me.LblTitle = New System.Windows.Forms.Label
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.pnlSourceLibrary = New System.Windows.Forms.Panel
        Me.txtSourceURL = New System.Windows.Forms.TextBox
        Me.pnlSourceLibraryCaption = New System.Windows.Forms.Panel
        Me.lblSourceLibraryTitle = New System.Windows.Forms.Label
        Me.pnlSource = New System.Windows.Forms.Panel
        Me.lvSource = New Pelvera.SharePoint.Browsing.SPListView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tvSource = New Pelvera.SharePoint.Browsing.SPTreeView
        Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlItemsToExport = New System.Windows.Forms.Panel
        Me.GrdDetails = New AxVSFlex7U.AxVSFlexGrid
        Me.pnlMiddleToolbar = New System.Windows.Forms.Panel
        Me.tlbrMiddle = New System.Windows.Forms.ToolBar
        Me.tlbrBtnRemove = New System.Windows.Forms.ToolBarButton
        Me.tlbrBtnRemoveAll = New System.Windows.Forms.ToolBarButton
        Me.tlbrBtnChange = New System.Windows.Forms.ToolBarButton
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlDestination = New System.Windows.Forms.Panel
        Me.tvDestination = New Pelvera.SharePoint.Browsing.SPTreeView
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.grpSep2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtDestinationURL = New System.Windows.Forms.TextBox
        Me.pnlAddButton = New System.Windows.Forms.Panel
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblDestination = New System.Windows.Forms.Label
        Me.lblItemsAddedForExport = New System.Windows.Forms.Label
        Me.pnlLables = New System.Windows.Forms.Panel
        Me.grpSep3 = New System.Windows.Forms.GroupBox
        Me.pnlTitle.SuspendLayout()
        Me.pnlSourceLibrary.SuspendLayout()
        Me.pnlSourceLibraryCaption.SuspendLayout()
        Me.pnlSource.SuspendLayout()
        Me.pnlItemsToExport.SuspendLayout()
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMiddleToolbar.SuspendLayout()
        Me.pnlDestination.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlAddButton.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.pnlLables.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTitle.Controls.Add(Me.LblTitle)
        Me.pnlTitle.Controls.Add(Me.grpSep1)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.DockPadding.Right = -2
        Me.pnlTitle.DockPadding.Top = 2
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(708, 34)
        Me.pnlTitle.TabIndex = 0
        '
        'LblTitle
        '
        Me.LblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblTitle.Location = New System.Drawing.Point(0, 2)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(710, 29)
        Me.LblTitle.TabIndex = 0
        Me.LblTitle.Text = "Select folders / files to export. Select destination library or a folder location" & _
            " and click Add button to add items. Select added items and click Remove button t" & _
            "o remove them from export. Press F5 to refresh respective tree-view"
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 31)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(710, 3)
        Me.grpSep1.TabIndex = 1
        Me.grpSep1.TabStop = False
        '
        'pnlSourceLibrary
        '
        Me.pnlSourceLibrary.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSourceLibrary.Controls.Add(Me.txtSourceURL)
        Me.pnlSourceLibrary.Controls.Add(Me.pnlSourceLibraryCaption)
        Me.pnlSourceLibrary.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSourceLibrary.DockPadding.Bottom = 2
        Me.pnlSourceLibrary.DockPadding.Left = 1
        Me.pnlSourceLibrary.DockPadding.Right = 2
        Me.pnlSourceLibrary.DockPadding.Top = 2
        Me.pnlSourceLibrary.Location = New System.Drawing.Point(0, 34)
        Me.pnlSourceLibrary.Name = "pnlSourceLibrary"
        Me.pnlSourceLibrary.Size = New System.Drawing.Size(708, 28)
        Me.pnlSourceLibrary.TabIndex = 1
        '
        'txtSourceURL
        '
        Me.txtSourceURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSourceURL.Location = New System.Drawing.Point(62, 2)
        Me.txtSourceURL.Name = "txtSourceURL"
        Me.txtSourceURL.Size = New System.Drawing.Size(644, 20)
        Me.txtSourceURL.TabIndex = 1
        Me.txtSourceURL.Text = ""
        '
        'pnlSourceLibraryCaption
        '
        Me.pnlSourceLibraryCaption.Controls.Add(Me.lblSourceLibraryTitle)
        Me.pnlSourceLibraryCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSourceLibraryCaption.DockPadding.Left = 2
        Me.pnlSourceLibraryCaption.DockPadding.Right = 1
        Me.pnlSourceLibraryCaption.DockPadding.Top = 5
        Me.pnlSourceLibraryCaption.Location = New System.Drawing.Point(1, 2)
        Me.pnlSourceLibraryCaption.Name = "pnlSourceLibraryCaption"
        Me.pnlSourceLibraryCaption.Size = New System.Drawing.Size(61, 24)
        Me.pnlSourceLibraryCaption.TabIndex = 0
        '
        'lblSourceLibraryTitle
        '
        Me.lblSourceLibraryTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSourceLibraryTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSourceLibraryTitle.Location = New System.Drawing.Point(2, 5)
        Me.lblSourceLibraryTitle.Name = "lblSourceLibraryTitle"
        Me.lblSourceLibraryTitle.Size = New System.Drawing.Size(58, 19)
        Me.lblSourceLibraryTitle.TabIndex = 0
        Me.lblSourceLibraryTitle.Text = "Source: "
        '
        'pnlSource
        '
        Me.pnlSource.Controls.Add(Me.lvSource)
        Me.pnlSource.Controls.Add(Me.Splitter1)
        Me.pnlSource.Controls.Add(Me.tvSource)
        Me.pnlSource.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSource.DockPadding.All = 2
        Me.pnlSource.Location = New System.Drawing.Point(0, 62)
        Me.pnlSource.Name = "pnlSource"
        Me.pnlSource.Size = New System.Drawing.Size(708, 172)
        Me.pnlSource.TabIndex = 2
        '
        'lvSource
        '
        Me.lvSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSource.HideSelection = False
        Me.lvSource.Location = New System.Drawing.Point(197, 2)
        Me.lvSource.Name = "lvSource"
        Me.lvSource.Size = New System.Drawing.Size(509, 168)
        Me.lvSource.TabIndex = 2
        Me.lvSource.View = System.Windows.Forms.View.Details
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(194, 2)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 168)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'tvSource
        '
        Me.tvSource.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvSource.EnumerationLevel = Pelvera.SharePoint.Browsing.SPTreeNodeType.[File]
        Me.tvSource.HideSelection = False
        Me.tvSource.Location = New System.Drawing.Point(2, 2)
        Me.tvSource.Name = "tvSource"
        Me.tvSource.ShowByTitle = True
        Me.tvSource.ShowLines = False
        Me.tvSource.Size = New System.Drawing.Size(192, 168)
        Me.tvSource.Sorted = True
        Me.tvSource.SubView = Me.lvSource
        Me.tvSource.TabIndex = 0
        '
        'imgToolbar
        '
        Me.imgToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 234)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(708, 2)
        Me.Splitter2.TabIndex = 3
        Me.Splitter2.TabStop = False
        '
        'pnlItemsToExport
        '
        Me.pnlItemsToExport.Controls.Add(Me.GrdDetails)
        Me.pnlItemsToExport.Controls.Add(Me.pnlMiddleToolbar)
        Me.pnlItemsToExport.Controls.Add(Me.grpSep3)
        Me.pnlItemsToExport.Controls.Add(Me.Splitter3)
        Me.pnlItemsToExport.Controls.Add(Me.pnlDestination)
        Me.pnlItemsToExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlItemsToExport.DockPadding.Left = 2
        Me.pnlItemsToExport.DockPadding.Right = 2
        Me.pnlItemsToExport.DockPadding.Top = 2
        Me.pnlItemsToExport.Location = New System.Drawing.Point(0, 262)
        Me.pnlItemsToExport.Name = "pnlItemsToExport"
        Me.pnlItemsToExport.Size = New System.Drawing.Size(708, 167)
        Me.pnlItemsToExport.TabIndex = 5
        '
        'GrdDetails
        '
        Me.GrdDetails.ContainingControl = Me
        Me.GrdDetails.DataSource = Nothing
        Me.GrdDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdDetails.Location = New System.Drawing.Point(197, 29)
        Me.GrdDetails.Name = "GrdDetails"
        Me.GrdDetails.OcxState = CType(resources.GetObject("GrdDetails.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdDetails.Size = New System.Drawing.Size(509, 138)
        Me.GrdDetails.TabIndex = 3
        '
        'pnlMiddleToolbar
        '
        Me.pnlMiddleToolbar.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMiddleToolbar.Controls.Add(Me.pnlLables)
        Me.pnlMiddleToolbar.Controls.Add(Me.tlbrMiddle)
        Me.pnlMiddleToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMiddleToolbar.Location = New System.Drawing.Point(197, 5)
        Me.pnlMiddleToolbar.Name = "pnlMiddleToolbar"
        Me.pnlMiddleToolbar.Size = New System.Drawing.Size(509, 24)
        Me.pnlMiddleToolbar.TabIndex = 2
        '
        'tlbrMiddle
        '
        Me.tlbrMiddle.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbrMiddle.AutoSize = False
        Me.tlbrMiddle.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tlbrBtnRemove, Me.tlbrBtnRemoveAll, Me.tlbrBtnChange})
        Me.tlbrMiddle.Divider = False
        Me.tlbrMiddle.Dock = System.Windows.Forms.DockStyle.Right
        Me.tlbrMiddle.DropDownArrows = True
        Me.tlbrMiddle.ImageList = Me.imgToolbar
        Me.tlbrMiddle.Location = New System.Drawing.Point(220, 0)
        Me.tlbrMiddle.Name = "tlbrMiddle"
        Me.tlbrMiddle.ShowToolTips = True
        Me.tlbrMiddle.Size = New System.Drawing.Size(289, 24)
        Me.tlbrMiddle.TabIndex = 0
        Me.tlbrMiddle.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.tlbrMiddle.Wrappable = False
        '
        'tlbrBtnRemove
        '
        Me.tlbrBtnRemove.Enabled = False
        Me.tlbrBtnRemove.ImageIndex = 1
        Me.tlbrBtnRemove.Text = "&Remove"
        '
        'tlbrBtnRemoveAll
        '
        Me.tlbrBtnRemoveAll.Enabled = False
        Me.tlbrBtnRemoveAll.ImageIndex = 2
        Me.tlbrBtnRemoveAll.Text = "R&emove All"
        '
        'tlbrBtnChange
        '
        Me.tlbrBtnChange.Enabled = False
        Me.tlbrBtnChange.ImageIndex = 3
        Me.tlbrBtnChange.Text = "Copy / &Move"
        '
        'Splitter3
        '
        Me.Splitter3.Location = New System.Drawing.Point(194, 2)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(3, 165)
        Me.Splitter3.TabIndex = 1
        Me.Splitter3.TabStop = False
        '
        'pnlDestination
        '
        Me.pnlDestination.Controls.Add(Me.tvDestination)
        Me.pnlDestination.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlDestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlDestination.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlDestination.Location = New System.Drawing.Point(2, 2)
        Me.pnlDestination.Name = "pnlDestination"
        Me.pnlDestination.Size = New System.Drawing.Size(192, 165)
        Me.pnlDestination.TabIndex = 0
        '
        'tvDestination
        '
        Me.tvDestination.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvDestination.EnumerationLevel = Pelvera.SharePoint.Browsing.SPTreeNodeType.Folder
        Me.tvDestination.HideSelection = False
        Me.tvDestination.Indent = 19
        Me.tvDestination.Location = New System.Drawing.Point(0, 0)
        Me.tvDestination.Name = "tvDestination"
        Me.tvDestination.ShowByTitle = True
        Me.tvDestination.ShowLines = False
        Me.tvDestination.Size = New System.Drawing.Size(192, 165)
        Me.tvDestination.Sorted = True
        Me.tvDestination.SubView = Nothing
        Me.tvDestination.TabIndex = 0
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.Transparent
        Me.pnlButtons.Controls.Add(Me.grpSep2)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 429)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(708, 30)
        Me.pnlButtons.TabIndex = 6
        '
        'grpSep2
        '
        Me.grpSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep2.Location = New System.Drawing.Point(0, 0)
        Me.grpSep2.Name = "grpSep2"
        Me.grpSep2.Size = New System.Drawing.Size(708, 3)
        Me.grpSep2.TabIndex = 0
        Me.grpSep2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(607, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 2
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Enabled = False
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(532, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "&OK"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.txtDestinationURL)
        Me.Panel1.Controls.Add(Me.pnlAddButton)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.DockPadding.Bottom = 2
        Me.Panel1.DockPadding.Left = 1
        Me.Panel1.DockPadding.Right = 2
        Me.Panel1.DockPadding.Top = 2
        Me.Panel1.Location = New System.Drawing.Point(0, 236)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(708, 26)
        Me.Panel1.TabIndex = 4
        '
        'txtDestinationURL
        '
        Me.txtDestinationURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtDestinationURL.Location = New System.Drawing.Point(62, 2)
        Me.txtDestinationURL.Name = "txtDestinationURL"
        Me.txtDestinationURL.Size = New System.Drawing.Size(590, 20)
        Me.txtDestinationURL.TabIndex = 1
        Me.txtDestinationURL.Text = ""
        '
        'pnlAddButton
        '
        Me.pnlAddButton.Controls.Add(Me.cmdAdd)
        Me.pnlAddButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlAddButton.DockPadding.Left = 3
        Me.pnlAddButton.Location = New System.Drawing.Point(652, 2)
        Me.pnlAddButton.Name = "pnlAddButton"
        Me.pnlAddButton.Size = New System.Drawing.Size(54, 22)
        Me.pnlAddButton.TabIndex = 2
        '
        'cmdAdd
        '
        Me.cmdAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cmdAdd.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdAdd.Location = New System.Drawing.Point(3, 0)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(51, 22)
        Me.cmdAdd.TabIndex = 0
        Me.cmdAdd.Text = "&Add"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.lblDestination)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.DockPadding.Left = 2
        Me.Panel2.DockPadding.Right = 1
        Me.Panel2.DockPadding.Top = 3
        Me.Panel2.Location = New System.Drawing.Point(1, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(61, 22)
        Me.Panel2.TabIndex = 0
        '
        'lblDestination
        '
        Me.lblDestination.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDestination.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDestination.Location = New System.Drawing.Point(2, 3)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.Size = New System.Drawing.Size(58, 19)
        Me.lblDestination.TabIndex = 0
        Me.lblDestination.Text = "Destination: "
        '
        'lblItemsAddedForExport
        '
        Me.lblItemsAddedForExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblItemsAddedForExport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblItemsAddedForExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItemsAddedForExport.Location = New System.Drawing.Point(3, 4)
        Me.lblItemsAddedForExport.Name = "lblItemsAddedForExport"
        Me.lblItemsAddedForExport.Size = New System.Drawing.Size(215, 19)
        Me.lblItemsAddedForExport.TabIndex = 0
        Me.lblItemsAddedForExport.Text = "Items added for export: "
        '
        'pnlLables
        '
        Me.pnlLables.Controls.Add(Me.lblItemsAddedForExport)
        Me.pnlLables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLables.DockPadding.Bottom = 1
        Me.pnlLables.DockPadding.Left = 3
        Me.pnlLables.DockPadding.Right = 2
        Me.pnlLables.DockPadding.Top = 4
        Me.pnlLables.Location = New System.Drawing.Point(0, 0)
        Me.pnlLables.Name = "pnlLables"
        Me.pnlLables.Size = New System.Drawing.Size(220, 24)
        Me.pnlLables.TabIndex = 2
        '
        'grpSep3
        '
        Me.grpSep3.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep3.Location = New System.Drawing.Point(197, 2)
        Me.grpSep3.Name = "grpSep3"
        Me.grpSep3.Size = New System.Drawing.Size(509, 3)
        Me.grpSep3.TabIndex = 4
        Me.grpSep3.TabStop = False
        '
        'frmAddItems
        '
        Me.AcceptButton = Me.cmdAdd
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(708, 459)
        Me.Controls.Add(Me.pnlItemsToExport)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlSource)
        Me.Controls.Add(Me.pnlSourceLibrary)
        Me.Controls.Add(Me.pnlTitle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddItems"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = mcstrMessageBoxTitle
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlSourceLibrary.ResumeLayout(False)
        Me.pnlSourceLibraryCaption.ResumeLayout(False)
        Me.pnlSource.ResumeLayout(False)
        Me.pnlItemsToExport.ResumeLayout(False)
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMiddleToolbar.ResumeLayout(False)
        Me.pnlDestination.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.pnlAddButton.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.pnlLables.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents LblTitle As System.Windows.Forms.Label
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlSourceLibrary As System.Windows.Forms.Panel
    Friend WithEvents pnlSourceLibraryCaption As System.Windows.Forms.Panel
    Friend WithEvents lblSourceLibraryTitle As System.Windows.Forms.Label
    Friend WithEvents imgToolbar As System.Windows.Forms.ImageList
    Friend WithEvents txtDestinationURL As System.Windows.Forms.TextBox
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlItemsToExport As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents pnlDestination As System.Windows.Forms.Panel
    Friend WithEvents tvDestination As Pelvera.SharePoint.Browsing.SPTreeView
    Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtSourceURL As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents pnlSource As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblDestination As System.Windows.Forms.Label
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents pnlMiddleToolbar As System.Windows.Forms.Panel
    Friend WithEvents tlbrMiddle As System.Windows.Forms.ToolBar
    Friend WithEvents tlbrBtnRemove As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbrBtnRemoveAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbrBtnChange As System.Windows.Forms.ToolBarButton
    Friend WithEvents lvSource As Pelvera.SharePoint.Browsing.SPListView
    Friend WithEvents tvSource As Pelvera.SharePoint.Browsing.SPTreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents GrdDetails As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents pnlAddButton As System.Windows.Forms.Panel
    Friend WithEvents SpColumnHeader1 As Pelvera.SharePoint.Browsing.SPColumnHeader
    Friend WithEvents SpColumnHeader2 As Pelvera.SharePoint.Browsing.SPColumnHeader
    Friend WithEvents lblItemsAddedForExport As System.Windows.Forms.Label
    Friend WithEvents pnlLables As System.Windows.Forms.Panel
    Friend WithEvents grpSep3 As System.Windows.Forms.GroupBox
#End Region

End Class
