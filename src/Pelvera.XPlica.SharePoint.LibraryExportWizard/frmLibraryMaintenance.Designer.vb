Partial Class frmLibraryMaintenance
    Inherits System.Windows.Forms.Form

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

    Friend WithEvents pnlTitle As System.Windows.Forms.Panel
    Friend WithEvents LblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlItemsToExport As System.Windows.Forms.Panel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents pnlSource As System.Windows.Forms.Panel
    Friend WithEvents GrdDetails As AxVSFlex7U.AxVSFlexGrid
    Friend WithEvents grpSep2 As System.Windows.Forms.GroupBox
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents tvSource As Pelvera.SharePoint.Browsing.SPTreeView
    Friend WithEvents lvSource As Pelvera.SharePoint.Browsing.SPListView
    Friend WithEvents pnlSrcAndDest As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents imgToolbar As System.Windows.Forms.ImageList
    Friend WithEvents pnlMiddleToolbar As System.Windows.Forms.Panel
    Friend WithEvents tlbrMiddle As System.Windows.Forms.ToolBar
    Friend WithEvents tlbrBtnAdd As System.Windows.Forms.ToolBarButton
    Friend WithEvents tlbrBtnRemove As System.Windows.Forms.ToolBarButton
    Friend WithEvents grpSep1 As System.Windows.Forms.GroupBox
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents pnlSourceLibrary As System.Windows.Forms.Panel
    Friend WithEvents txtSourceLibraryURL As System.Windows.Forms.TextBox
    Friend WithEvents pnlSourceLibraryCaption As System.Windows.Forms.Panel
    Friend WithEvents cmdSettings As System.Windows.Forms.Button
    Friend WithEvents pnlIcon As System.Windows.Forms.Panel
    Friend WithEvents pictIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lblSourceLibraryTitle As System.Windows.Forms.Label
    Friend WithEvents tvDestination As Pelvera.SharePoint.Browsing.SPTreeView
    Friend WithEvents pnlDestination As System.Windows.Forms.Panel
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lblItemsAddedForExport As System.Windows.Forms.Label
    Friend WithEvents lblDestination As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlLables As System.Windows.Forms.Panel
    Friend WithEvents tlbrBtnRemoveAll As System.Windows.Forms.ToolBarButton
    Friend WithEvents PnlPlaceHolder As System.Windows.Forms.Panel
    Friend WithEvents pnlBrowse As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmLibraryMaintenance))
        Me.pnlTitle = New System.Windows.Forms.Panel
        Me.LblTitle = New System.Windows.Forms.Label
        Me.pnlIcon = New System.Windows.Forms.Panel
        Me.pictIcon = New System.Windows.Forms.PictureBox
        Me.grpSep1 = New System.Windows.Forms.GroupBox
        Me.pnlItemsToExport = New System.Windows.Forms.Panel
        Me.GrdDetails = New AxVSFlex7U.AxVSFlexGrid
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.pnlDestination = New System.Windows.Forms.Panel
        Me.tvDestination = New Pelvera.SharePoint.Browsing.SPTreeView
        Me.pnlButtons = New System.Windows.Forms.Panel
        Me.cmdSettings = New System.Windows.Forms.Button
        Me.grpSep2 = New System.Windows.Forms.GroupBox
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.pnlSource = New System.Windows.Forms.Panel
        Me.lvSource = New Pelvera.SharePoint.Browsing.SPListView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.tvSource = New Pelvera.SharePoint.Browsing.SPTreeView
        Me.pnlSrcAndDest = New System.Windows.Forms.Panel
        Me.imgToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlMiddleToolbar = New System.Windows.Forms.Panel
        Me.pnlLables = New System.Windows.Forms.Panel
        Me.lblItemsAddedForExport = New System.Windows.Forms.Label
        Me.lblDestination = New System.Windows.Forms.Label
        Me.tlbrMiddle = New System.Windows.Forms.ToolBar
        Me.tlbrBtnAdd = New System.Windows.Forms.ToolBarButton
        Me.tlbrBtnRemove = New System.Windows.Forms.ToolBarButton
        Me.tlbrBtnRemoveAll = New System.Windows.Forms.ToolBarButton
        Me.PnlPlaceHolder = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.pnlSourceLibrary = New System.Windows.Forms.Panel
        Me.txtSourceLibraryURL = New System.Windows.Forms.TextBox
        Me.pnlBrowse = New System.Windows.Forms.Panel
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.pnlSourceLibraryCaption = New System.Windows.Forms.Panel
        Me.lblSourceLibraryTitle = New System.Windows.Forms.Label
        Me.pnlTitle.SuspendLayout()
        Me.pnlIcon.SuspendLayout()
        Me.pnlItemsToExport.SuspendLayout()
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDestination.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.pnlSource.SuspendLayout()
        Me.pnlSrcAndDest.SuspendLayout()
        Me.pnlMiddleToolbar.SuspendLayout()
        Me.pnlLables.SuspendLayout()
        Me.pnlSourceLibrary.SuspendLayout()
        Me.pnlBrowse.SuspendLayout()
        Me.pnlSourceLibraryCaption.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlTitle
        '
        Me.pnlTitle.BackColor = System.Drawing.SystemColors.Window
        Me.pnlTitle.Controls.Add(Me.LblTitle)
        Me.pnlTitle.Controls.Add(Me.pnlIcon)
        Me.pnlTitle.Controls.Add(Me.grpSep1)
        Me.pnlTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTitle.DockPadding.Right = -2
        Me.pnlTitle.DockPadding.Top = 2
        Me.pnlTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTitle.Name = "pnlTitle"
        Me.pnlTitle.Size = New System.Drawing.Size(596, 54)
        Me.pnlTitle.TabIndex = 0
        '
        'LblTitle
        '
        Me.LblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblTitle.Location = New System.Drawing.Point(0, 2)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(542, 49)
        Me.LblTitle.TabIndex = 0
        Me.LblTitle.Text = "Select folders / files to export. Select destination library or a folder location" & _
            " and click Add button to add items. Select added items and click Remove button to" & _
            " remove them from export. Click Export Settings button to specify versions, colu" & _
            "mns and file settings. Press F5 to refresh respective tree-view"
        '
        'pnlIcon
        '
        Me.pnlIcon.Controls.Add(Me.pictIcon)
        Me.pnlIcon.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlIcon.DockPadding.Left = 5
        Me.pnlIcon.DockPadding.Top = 1
        Me.pnlIcon.Location = New System.Drawing.Point(542, 2)
        Me.pnlIcon.Name = "pnlIcon"
        Me.pnlIcon.Size = New System.Drawing.Size(56, 49)
        Me.pnlIcon.TabIndex = 2
        '
        'pictIcon
        '
        Me.pictIcon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pictIcon.Image = CType(resources.GetObject("pictIcon.Image"), System.Drawing.Image)
        Me.pictIcon.Location = New System.Drawing.Point(5, 1)
        Me.pictIcon.Name = "pictIcon"
        Me.pictIcon.Size = New System.Drawing.Size(51, 48)
        Me.pictIcon.TabIndex = 4
        Me.pictIcon.TabStop = False
        '
        'grpSep1
        '
        Me.grpSep1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.grpSep1.Location = New System.Drawing.Point(0, 51)
        Me.grpSep1.Name = "grpSep1"
        Me.grpSep1.Size = New System.Drawing.Size(598, 3)
        Me.grpSep1.TabIndex = 1
        Me.grpSep1.TabStop = False
        '
        'pnlItemsToExport
        '
        Me.pnlItemsToExport.Controls.Add(Me.GrdDetails)
        Me.pnlItemsToExport.Controls.Add(Me.Splitter3)
        Me.pnlItemsToExport.Controls.Add(Me.pnlDestination)
        Me.pnlItemsToExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlItemsToExport.DockPadding.Left = 2
        Me.pnlItemsToExport.DockPadding.Right = 2
        Me.pnlItemsToExport.DockPadding.Top = 2
        Me.pnlItemsToExport.Location = New System.Drawing.Point(0, 240)
        Me.pnlItemsToExport.Name = "pnlItemsToExport"
        Me.pnlItemsToExport.Size = New System.Drawing.Size(596, 133)
        Me.pnlItemsToExport.TabIndex = 4
        '
        'GrdDetails
        '
        Me.GrdDetails.ContainingControl = Me
        Me.GrdDetails.DataSource = Nothing
        Me.GrdDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrdDetails.Location = New System.Drawing.Point(197, 2)
        Me.GrdDetails.Name = "GrdDetails"
        Me.GrdDetails.OcxState = CType(resources.GetObject("GrdDetails.OcxState"), System.Windows.Forms.AxHost.State)
        Me.GrdDetails.Size = New System.Drawing.Size(397, 131)
        Me.GrdDetails.TabIndex = 2
        '
        'Splitter3
        '
        Me.Splitter3.Location = New System.Drawing.Point(194, 2)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(3, 131)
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
        Me.pnlDestination.Size = New System.Drawing.Size(192, 131)
        Me.pnlDestination.TabIndex = 0
        '
        'tvDestination
        '
        Me.tvDestination.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvDestination.EnumerationLevel = Pelvera.SharePoint.Browsing.SPTreeNodeType.Library
        Me.tvDestination.HideSelection = False
        Me.tvDestination.Indent = 19
        Me.tvDestination.Location = New System.Drawing.Point(0, 0)
        Me.tvDestination.Name = "tvDestination"
        Me.tvDestination.ShowByTitle = True
        Me.tvDestination.ShowLines = False
        Me.tvDestination.Size = New System.Drawing.Size(192, 131)
        Me.tvDestination.Sorted = True
        Me.tvDestination.SubView = Nothing
        Me.tvDestination.TabIndex = 0
        '
        'pnlButtons
        '
        Me.pnlButtons.BackColor = System.Drawing.Color.Transparent
        Me.pnlButtons.Controls.Add(Me.cmdSettings)
        Me.pnlButtons.Controls.Add(Me.grpSep2)
        Me.pnlButtons.Controls.Add(Me.cmdCancel)
        Me.pnlButtons.Controls.Add(Me.cmdOK)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlButtons.Location = New System.Drawing.Point(0, 373)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(596, 30)
        Me.pnlButtons.TabIndex = 5
        '
        'cmdSettings
        '
        Me.cmdSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSettings.Enabled = False
        Me.cmdSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdSettings.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSettings.ImageIndex = 2
        Me.cmdSettings.Location = New System.Drawing.Point(311, 6)
        Me.cmdSettings.Name = "cmdSettings"
        Me.cmdSettings.Size = New System.Drawing.Size(104, 23)
        Me.cmdSettings.TabIndex = 1
        Me.cmdSettings.Text = "&Export Settings"
        '
        'grpSep2
        '
        Me.grpSep2.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpSep2.Location = New System.Drawing.Point(0, 0)
        Me.grpSep2.Name = "grpSep2"
        Me.grpSep2.Size = New System.Drawing.Size(596, 3)
        Me.grpSep2.TabIndex = 0
        Me.grpSep2.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdCancel.Location = New System.Drawing.Point(495, 6)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "&Cancel"
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Enabled = False
        Me.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdOK.Location = New System.Drawing.Point(420, 6)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "&OK"
        '
        'pnlSource
        '
        Me.pnlSource.Controls.Add(Me.lvSource)
        Me.pnlSource.Controls.Add(Me.Splitter1)
        Me.pnlSource.Controls.Add(Me.tvSource)
        Me.pnlSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlSource.ForeColor = System.Drawing.SystemColors.ControlText
        Me.pnlSource.Location = New System.Drawing.Point(2, 2)
        Me.pnlSource.Name = "pnlSource"
        Me.pnlSource.Size = New System.Drawing.Size(592, 128)
        Me.pnlSource.TabIndex = 0
        '
        'lvSource
        '
        Me.lvSource.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvSource.HideSelection = False
        Me.lvSource.Location = New System.Drawing.Point(195, 0)
        Me.lvSource.Name = "lvSource"
        Me.lvSource.Size = New System.Drawing.Size(397, 128)
        Me.lvSource.TabIndex = 2
        Me.lvSource.View = System.Windows.Forms.View.Details
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(192, 0)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(3, 128)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'tvSource
        '
        Me.tvSource.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvSource.EnumerationLevel = Pelvera.SharePoint.Browsing.SPTreeNodeType.Web
        Me.tvSource.HideSelection = False
        Me.tvSource.Location = New System.Drawing.Point(0, 0)
        Me.tvSource.Name = "tvSource"
        Me.tvSource.ShowByTitle = True
        Me.tvSource.ShowLines = False
        Me.tvSource.Size = New System.Drawing.Size(192, 128)
        Me.tvSource.Sorted = True
        Me.tvSource.SubView = Me.lvSource
        Me.tvSource.TabIndex = 0
        '
        'pnlSrcAndDest
        '
        Me.pnlSrcAndDest.Controls.Add(Me.pnlSource)
        Me.pnlSrcAndDest.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSrcAndDest.DockPadding.All = 2
        Me.pnlSrcAndDest.Location = New System.Drawing.Point(0, 78)
        Me.pnlSrcAndDest.Name = "pnlSrcAndDest"
        Me.pnlSrcAndDest.Size = New System.Drawing.Size(596, 132)
        Me.pnlSrcAndDest.TabIndex = 2
        '
        'imgToolbar
        '
        Me.imgToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgToolbar.ImageStream = CType(resources.GetObject("imgToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlMiddleToolbar
        '
        Me.pnlMiddleToolbar.BackColor = System.Drawing.SystemColors.Control
        Me.pnlMiddleToolbar.Controls.Add(Me.pnlLables)
        Me.pnlMiddleToolbar.Controls.Add(Me.tlbrMiddle)
        Me.pnlMiddleToolbar.Controls.Add(Me.PnlPlaceHolder)
        Me.pnlMiddleToolbar.Controls.Add(Me.GroupBox1)
        Me.pnlMiddleToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMiddleToolbar.Location = New System.Drawing.Point(0, 212)
        Me.pnlMiddleToolbar.Name = "pnlMiddleToolbar"
        Me.pnlMiddleToolbar.Size = New System.Drawing.Size(596, 28)
        Me.pnlMiddleToolbar.TabIndex = 3
        '
        'pnlLables
        '
        Me.pnlLables.Controls.Add(Me.lblItemsAddedForExport)
        Me.pnlLables.Controls.Add(Me.lblDestination)
        Me.pnlLables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLables.DockPadding.Bottom = 1
        Me.pnlLables.DockPadding.Left = 3
        Me.pnlLables.DockPadding.Top = 5
        Me.pnlLables.Location = New System.Drawing.Point(0, 6)
        Me.pnlLables.Name = "pnlLables"
        Me.pnlLables.Size = New System.Drawing.Size(368, 22)
        Me.pnlLables.TabIndex = 8
        '
        'lblItemsAddedForExport
        '
        Me.lblItemsAddedForExport.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblItemsAddedForExport.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblItemsAddedForExport.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblItemsAddedForExport.Location = New System.Drawing.Point(198, 5)
        Me.lblItemsAddedForExport.Name = "lblItemsAddedForExport"
        Me.lblItemsAddedForExport.Size = New System.Drawing.Size(136, 16)
        Me.lblItemsAddedForExport.TabIndex = 8
        Me.lblItemsAddedForExport.Text = "Items added for export: "
        '
        'lblDestination
        '
        Me.lblDestination.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblDestination.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDestination.Location = New System.Drawing.Point(3, 5)
        Me.lblDestination.Name = "lblDestination"
        Me.lblDestination.Size = New System.Drawing.Size(195, 16)
        Me.lblDestination.TabIndex = 9
        Me.lblDestination.Text = "Destination Location: "
        '
        'tlbrMiddle
        '
        Me.tlbrMiddle.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tlbrMiddle.AutoSize = False
        Me.tlbrMiddle.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tlbrBtnAdd, Me.tlbrBtnRemove, Me.tlbrBtnRemoveAll})
        Me.tlbrMiddle.Divider = False
        Me.tlbrMiddle.Dock = System.Windows.Forms.DockStyle.Right
        Me.tlbrMiddle.DropDownArrows = True
        Me.tlbrMiddle.ImageList = Me.imgToolbar
        Me.tlbrMiddle.Location = New System.Drawing.Point(368, 6)
        Me.tlbrMiddle.Name = "tlbrMiddle"
        Me.tlbrMiddle.ShowToolTips = True
        Me.tlbrMiddle.Size = New System.Drawing.Size(228, 22)
        Me.tlbrMiddle.TabIndex = 0
        Me.tlbrMiddle.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.tlbrMiddle.Wrappable = False
        '
        'tlbrBtnAdd
        '
        Me.tlbrBtnAdd.Enabled = False
        Me.tlbrBtnAdd.ImageIndex = 0
        Me.tlbrBtnAdd.Text = "&Add"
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
        'PnlPlaceHolder
        '
        Me.PnlPlaceHolder.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlPlaceHolder.Location = New System.Drawing.Point(0, 3)
        Me.PnlPlaceHolder.Name = "PnlPlaceHolder"
        Me.PnlPlaceHolder.Size = New System.Drawing.Size(596, 3)
        Me.PnlPlaceHolder.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(596, 3)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'Splitter2
        '
        Me.Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter2.Location = New System.Drawing.Point(0, 210)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(596, 2)
        Me.Splitter2.TabIndex = 22
        Me.Splitter2.TabStop = False
        '
        'pnlSourceLibrary
        '
        Me.pnlSourceLibrary.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSourceLibrary.Controls.Add(Me.txtSourceLibraryURL)
        Me.pnlSourceLibrary.Controls.Add(Me.pnlBrowse)
        Me.pnlSourceLibrary.Controls.Add(Me.pnlSourceLibraryCaption)
        Me.pnlSourceLibrary.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSourceLibrary.DockPadding.Bottom = 2
        Me.pnlSourceLibrary.DockPadding.Left = 1
        Me.pnlSourceLibrary.DockPadding.Right = 2
        Me.pnlSourceLibrary.DockPadding.Top = 2
        Me.pnlSourceLibrary.Location = New System.Drawing.Point(0, 54)
        Me.pnlSourceLibrary.Name = "pnlSourceLibrary"
        Me.pnlSourceLibrary.Size = New System.Drawing.Size(596, 24)
        Me.pnlSourceLibrary.TabIndex = 1
        '
        'txtSourceLibraryURL
        '
        Me.txtSourceLibraryURL.BackColor = System.Drawing.SystemColors.Window
        Me.txtSourceLibraryURL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtSourceLibraryURL.Location = New System.Drawing.Point(94, 2)
        Me.txtSourceLibraryURL.Name = "txtSourceLibraryURL"
        Me.txtSourceLibraryURL.ReadOnly = True
        Me.txtSourceLibraryURL.Size = New System.Drawing.Size(472, 20)
        Me.txtSourceLibraryURL.TabIndex = 1
        Me.txtSourceLibraryURL.Text = ""
        '
        'pnlBrowse
        '
        Me.pnlBrowse.Controls.Add(Me.cmdBrowse)
        Me.pnlBrowse.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlBrowse.Location = New System.Drawing.Point(566, 2)
        Me.pnlBrowse.Name = "pnlBrowse"
        Me.pnlBrowse.Size = New System.Drawing.Size(28, 20)
        Me.pnlBrowse.TabIndex = 3
        '
        'cmdBrowse
        '
        Me.cmdBrowse.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdBrowse.Location = New System.Drawing.Point(3, 0)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(24, 20)
        Me.cmdBrowse.TabIndex = 2
        Me.cmdBrowse.Text = "..."
        '
        'pnlSourceLibraryCaption
        '
        Me.pnlSourceLibraryCaption.Controls.Add(Me.lblSourceLibraryTitle)
        Me.pnlSourceLibraryCaption.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSourceLibraryCaption.DockPadding.Left = 2
        Me.pnlSourceLibraryCaption.DockPadding.Right = 1
        Me.pnlSourceLibraryCaption.DockPadding.Top = 3
        Me.pnlSourceLibraryCaption.Location = New System.Drawing.Point(1, 2)
        Me.pnlSourceLibraryCaption.Name = "pnlSourceLibraryCaption"
        Me.pnlSourceLibraryCaption.Size = New System.Drawing.Size(93, 20)
        Me.pnlSourceLibraryCaption.TabIndex = 0
        '
        'lblSourceLibraryTitle
        '
        Me.lblSourceLibraryTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblSourceLibraryTitle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSourceLibraryTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSourceLibraryTitle.Location = New System.Drawing.Point(2, 3)
        Me.lblSourceLibraryTitle.Name = "lblSourceLibraryTitle"
        Me.lblSourceLibraryTitle.Size = New System.Drawing.Size(90, 17)
        Me.lblSourceLibraryTitle.TabIndex = 0
        Me.lblSourceLibraryTitle.Text = "Source Library: "
        '
        'frmLibraryMaintenance
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(596, 403)
        Me.Controls.Add(Me.pnlItemsToExport)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.pnlMiddleToolbar)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.pnlSrcAndDest)
        Me.Controls.Add(Me.pnlSourceLibrary)
        Me.Controls.Add(Me.pnlTitle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(604, 430)
        Me.Name = "frmLibraryMaintenance"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select folders and files"
        Me.pnlTitle.ResumeLayout(False)
        Me.pnlIcon.ResumeLayout(False)
        Me.pnlItemsToExport.ResumeLayout(False)
        CType(Me.GrdDetails, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDestination.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlSource.ResumeLayout(False)
        Me.pnlSrcAndDest.ResumeLayout(False)
        Me.pnlMiddleToolbar.ResumeLayout(False)
        Me.pnlLables.ResumeLayout(False)
        Me.pnlSourceLibrary.ResumeLayout(False)
        Me.pnlBrowse.ResumeLayout(False)
        Me.pnlSourceLibraryCaption.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
