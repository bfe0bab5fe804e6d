''' <summary>
''' Dialog for browsing a SharePoint tree in ExplorerView that reports the selected node's Url, Guid
''' and type, or empty values when nothing is selected. BrowseUpto passes through to the tree's
''' EnumerationLevel, and BrowseFor may not exceed it; BrowseFor gates OK: with None, OK is enabled,
''' otherwise the node's type must share a bit with BrowseFor, so Folder (256) And Library Or Folder
''' (384) gives 256 and enables it. AfterSelect records SPTreeNode selections in _lastSelectedNode,
''' which GetSelectedNode answers when the tree reports none. Toggling title or name display reloads
''' from the root node, and the first activation expands it.
''' </summary>
Public Class SPBrowserDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ExplorerView.Load()

    End Sub

    Public Property BannerText() As String
        Get
            Return lblBanner.Text
        End Get
        Set(ByVal Value As String)
            lblBanner.Text = Value
        End Set
    End Property

    Public Property RootNode() As SPTreeNode
        Get
            Dim theNode As SPTreeNode = Nothing
            Try
                theNode = CType(ExplorerView.Nodes(0), SPTreeNode)
            Catch exp As System.Exception
                Throw New System.ApplicationException("Could not get root node", exp)
            End Try
            Return theNode
        End Get
        Set(ByVal Value As SPTreeNode)
            Try
                ExplorerView.MakeRootNode(Value)
            Catch exp As System.Exception
                Throw New System.ApplicationException("Could not set root node", exp)
            End Try
        End Set
    End Property

    Public Property BrowseUpto() As SPTreeNodeType
        Get
            Return ExplorerView.EnumerationLevel
        End Get
        Set(ByVal Value As SPTreeNodeType)
            ExplorerView.EnumerationLevel = Value
        End Set
    End Property

    Dim _browseFor As SPTreeNodeType = SPTreeNodeType.None

    Public Property BrowseFor() As SPTreeNodeType
        Get
            Return _browseFor
        End Get
        Set(ByVal Value As SPTreeNodeType)
            If Value <= BrowseUpto Then
                _browseFor = Value
                EnableButtons(GetSelectedNode)
            Else
                Throw New System.ApplicationException("Could not set the value that is greater than BrowseUpto property")
            End If
        End Set
    End Property

    Public ReadOnly Property Url() As String
        Get
            Dim selectedNode As SPTreeNode = Me.GetSelectedNode()
            If Not (selectedNode Is Nothing) Then
                Return selectedNode.Url
            Else
                Return ""
            End If
        End Get
    End Property

    Public ReadOnly Property Guid() As Guid
        Get
            Dim selectedNode As SPTreeNode = Me.GetSelectedNode()
            If Not (selectedNode Is Nothing) Then
                Return selectedNode.Guid
            Else
                Dim emptyguid As Guid
                Return emptyguid
            End If
        End Get
    End Property

    Public ReadOnly Property UrlType() As SPTreeNodeType
        Get
            Dim selectedNode As SPTreeNode = Me.GetSelectedNode()
            If Not (selectedNode Is Nothing) Then
                Return selectedNode.Type
            Else
                Return SPTreeNodeType.None
            End If
        End Get
    End Property

    Private Sub optShowByTitle_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShowByTitle.CheckedChanged
        If Not Me.ExplorerView.ShowByTitle Then
            ExplorerView.ShowByTitle = True
            ReloadBrowser()
        End If
    End Sub

    Private Sub optShowByName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optShowByName.CheckedChanged
        If Me.ExplorerView.ShowByTitle Then
            ExplorerView.ShowByTitle = False
            ReloadBrowser()
        End If
    End Sub

    ' Mono forgets the tree's selection when ShowDialog returns; the properties read this then.
    Dim _lastSelectedNode As SPTreeNode = Nothing

    Private Sub ExplorerView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ExplorerView.AfterSelect
        If Not e.Node Is Nothing AndAlso TypeOf e.Node Is SPTreeNode Then
            _lastSelectedNode = CType(e.Node, SPTreeNode)
            EnableButtons(CType(e.Node, SPTreeNode))
        End If
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As EventArgs)
        Static previouslyActivated As Boolean = False
        MyBase.OnActivated(e)
        Me.Refresh()
        If Not previouslyActivated Then
            previouslyActivated = True
            ExplorerView.Nodes(0).Expand()
        End If
    End Sub

    Private Sub ReloadBrowser()
        Try
            ExplorerView.Reload(RootNode)
        Catch exp As System.Exception
            Throw New System.ApplicationException("Could not set as Show By Title", exp)
        End Try
    End Sub

    Private Function GetSelectedNode() As SPTreeNode
        Dim oSelectedNode As Object = Nothing
        Dim oSelectedEntry As SPTreeNode = Nothing
        ' Any failure reading the selection counts as no selection, which answers the node last
        ' selected; a selected node that is not an SPTreeNode counts as nothing selected.
        Try
            oSelectedNode = ExplorerView.SelectedNode
        Catch exp As System.Exception
            oSelectedNode = Nothing
        Finally
            If Not oSelectedNode Is Nothing AndAlso TypeOf oSelectedNode Is SPTreeNode Then
                oSelectedEntry = CType(oSelectedNode, SPTreeNode)
            ElseIf oSelectedNode Is Nothing Then
                oSelectedEntry = _lastSelectedNode
            End If
        End Try
        Return oSelectedEntry
    End Function

    Private Sub EnableButtons(ByVal selectedNode As SPTreeNode)
        If BrowseFor = SPTreeNodeType.None Then
            cmdOK.Enabled = True
        ElseIf Not selectedNode Is Nothing Then
            If ((selectedNode.Type And BrowseFor)) Then
                cmdOK.Enabled = True
            Else
                cmdOK.Enabled = False
            End If
        Else
            cmdOK.Enabled = False
        End If

    End Sub

End Class
