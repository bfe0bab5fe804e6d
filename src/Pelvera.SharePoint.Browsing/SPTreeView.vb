' Shows a server's SharePoint content as a tree that is read lazily: the machine at the root, then
' virtual servers, portal areas, site collections, webs, libraries and folders, while files go
' only to an attached SPListView. A node not yet read holds one child of type Search as a
' placeholder. Expanding or selecting a node runs DoEnumeration, which opens an
' SPProcessStatusUpdater. Its ProcessStart handler then either reads the node from the server
' through EnumerateNode or lists the node's existing children and files in the list view through
' LoadNodeContent. The loaders report progress through the shared startProcessIndex and
' totalProcessCount fields, and EnumerationLevel caps how deep reading goes.
Imports System
Imports System.IO
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Forms
Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.Portal
Imports Microsoft.SharePoint.Administration
Imports Microsoft.SharePoint.Portal.SiteData
Imports Pelvera.SharePoint.Administration
Imports Pelvera.Application.Text
Imports Pelvera.Application.Logging
Public Class SPTreeView
    Inherits System.Windows.Forms.TreeView

#Region "Private Declarations"

    ''' <summary>
    ''' Raised from LoadAllFiles just before files of a list other than currentList are shown, with
    ''' the new list as its argument.
    ''' </summary>
    Public Event ListChange(ByVal sender As Object, ByVal e As ListChangeEventArgs)
    Private Delegate Function AddNodeCallBack(ByVal node As TreeNode) As Integer

    Private _subView As SPListView
    ''' <summary>
    ''' Node types are compared by their order in SPTreeNodeType, so a deeper level compares
    ''' greater; the default File lets reading go all the way down to files.
    ''' </summary>
    Private _enumerationLevel As SPTreeNodeType = SPTreeNodeType.File
    ''' <summary>
    ''' Starts at Root and becomes Library only through MakeRootNode; the EnumerationLevel setter
    ''' requires a level greater than this one.
    ''' </summary>
    Private _rootNodeLevel As SPTreeNodeType = SPTreeNodeType.Root
    Private _showByTitle As Boolean = True
    ''' <summary>
    ''' HasSubView needs both this flag and IsSubViewDirty, so an attached list view is filled only
    ''' while the view is marked as showing the node being read.
    ''' </summary>
    Private IsSubViewAttached As Boolean = False
    Friend IsPortalServer As Boolean = False
    ''' <summary>
    ''' Shared progress counters: each loader sets totalProcessCount and then startProcessIndex
    ''' before it calls a LoadAll helper. The helper copies the start into a local index and reports
    ''' index / total * 100 for each item.
    ''' </summary>
    Friend startProcessIndex, totalProcessCount As Integer
    ''' <summary>
    ''' The list whose files were last shown; LoadAllFiles compares it by root folder URL and parent
    ''' web URL to decide whether ListChange is raised.
    ''' </summary>
    Friend currentList As SPList
    Private IsSubViewDirty As Boolean = False
    ''' <summary>
    ''' Set by DoEnumeration just before the dialog opens, and read by the ProcessStart handler to
    ''' choose between reading from the server and listing what the tree already holds.
    ''' </summary>
    Private HasSearchNode As Boolean = False

#End Region

#Region "Constructor"
    Public Sub New()
        Me.InitializeComponent()
    End Sub
#End Region

#Region "properties"

    Public Property SubView() As SPListView
        Get
            Return _subView
        End Get
        Set(ByVal Value As SPListView)
            ' Attaching a view marks it dirty so the next enumeration fills it, and setting
            ' Nothing detaches it. The view shares this tree's image list, keeps a back reference
            ' through MainView, and is cleared at once.
            IsSubViewAttached = Not (Value Is Nothing)
            IsSubViewDirty = IsSubViewAttached
            _subView = Value
            If Me.HasSubView Then
                _subView.SmallImageList = Me.SPTreeViewImageList
                _subView.MainView = Me
                _subView.InitializeContentView()
            End If
        End Set
    End Property

    Public ReadOnly Property RootNodeLevel() As SPTreeNodeType
        Get
            Return _rootNodeLevel
        End Get
    End Property

    Public Property EnumerationLevel() As SPTreeNodeType
        Get
            Return _enumerationLevel
        End Get
        Set(ByVal Value As SPTreeNodeType)
            ' Both bounds are checked by enum order. For example, after MakeRootNode has set the
            ' root level to Library, setting Library throws, while Folder or File is accepted.
            If Value >= SPTreeNodeType.Web And Value <= SPTreeNodeType.File Then
                If Value > Me.RootNodeLevel Then
                    _enumerationLevel = Value
                Else
                    Throw New ApplicationException("Enumeration level should be greater than root node level")
                End If
            Else
                Throw New ApplicationException("Enumeration level should be in (site (including sub site) to Library)")
            End If
        End Set
    End Property

    Public Property ShowByTitle() As Boolean
        Get
            Return _showByTitle
        End Get
        Set(ByVal Value As Boolean)
            _showByTitle = Value
        End Set
    End Property

#End Region

#Region "Public Methods"
    Public Sub Load()
        InitializeExplorerView()
    End Sub

    ''' <summary>
    ''' Replaces the node's children with a Search placeholder so that DoEnumeration reads the node
    ''' from the server again instead of only listing cached children. Refresh paints
    ''' "Refreshing..." before the dialog opens.
    ''' </summary>
    Public Sub Reload(ByVal rootNode As SPTreeNode)
        If (rootNode IsNot Nothing) Then
            rootNode.Nodes.Clear()
            rootNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Refreshing..."))
            Me.Refresh()
            DoEnumeration(rootNode)
        End If
    End Sub

    Public Sub GoBack()
        Dim currentNode As SPTreeNode = SelectedNode.Parent
        If (currentNode IsNot Nothing) Then
            currentNode.EnsureVisible()
            Me.SelectedNode = currentNode
        End If
    End Sub

    ''' <summary>
    ''' Makes a single library the whole tree. The library must still have something below it to
    ''' enumerate, because its type has to be less than EnumerationLevel. Its children are replaced
    ''' by a placeholder so it is read afresh when expanded or selected, and the root level then
    ''' forbids EnumerationLevel values at or above Library.
    ''' </summary>
    Public Sub MakeRootNode(ByVal libraryNode As SPTreeNode)
        If (Not libraryNode Is Nothing AndAlso libraryNode.Type = SPTreeNodeType.Library) AndAlso (libraryNode.Type < Me.EnumerationLevel) Then
            libraryNode.Nodes.Clear()
            libraryNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Loading..."))
            Nodes.Clear()
            If Me.HasSubView Then
                SubView.InitializeContentView()
            End If
            Nodes.Add(libraryNode)
            _rootNodeLevel = SPTreeNodeType.Library
        Else
            Throw New ApplicationException("Could not be set the SPRootNode")
        End If
    End Sub

#End Region

#Region "Events"
    Private WithEvents processStatusUpdater As SPProcessStatusUpdater
    Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles processStatusUpdater.ProcessStart
        ' The dialog raises this on its worker thread. Loading adds nodes and list items and
        ' repaints both controls, which only the thread that owns them may do (Mono's controls
        ' are not marshalled by the system as Win32 ones are), so the loading runs there while
        ' the worker waits.
        If Me.InvokeRequired Then
            Me.Invoke(New SPProcessStatusDialog.ProcessStartEventHandler(AddressOf processStatusUpdater_ProcessStart), New Object() {sender, e})
            Return
        End If
        ' Updates on both controls are suspended so the many node and item adds paint once.
        ' Finally ends them even when a load fails; errors are logged and not rethrown to the
        ' dialog.
        Try
            Me.BeginUpdate()
            If Me.HasSubView Then SubView.BeginUpdate()
            ' ProcessStartInfo is the node that ShowProcessStatusDialog passed to StartProcess.
            If Not e.ProcessStartInfo Is Nothing AndAlso TypeOf e.ProcessStartInfo Is SPTreeNode Then
                Dim rootNode As SPTreeNode = CType(e.ProcessStartInfo, SPTreeNode)
                If HasSearchNode Then
                    EnumerateNode(rootNode)
                Else
                    LoadNodeContent(rootNode)
                End If
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "processStatusUpdater_ProcessStart", ex.Message)
        Finally
            If Me.HasSubView Then SubView.EndUpdate()
            Me.EndUpdate()
        End Try
    End Sub
#End Region

#Region "Load Tree"
    ''' <summary>
    ''' Builds only the machine node with a placeholder, so nothing is read from the server until
    ''' that node is expanded or selected. IsPortalServer is decided once here, and
    ''' LoadAllVirtualServers and LoadAllSites read it later.
    ''' </summary>
    Private Sub InitializeExplorerView()
        Try
            Me.BeginUpdate()
            Me.Nodes.Clear()
            Dim rootNode As SPTreeNode = New SPTreeNode(SPTreeNodeType.Root, System.Environment.MachineName)
            rootNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching virtual servers..."))
            Me.Nodes.Add(rootNode)
            Me.IsPortalServer = VirtualServer.IsPortalServer
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "InitializeExplorerView", ex.Message)
        Finally
            Me.EndUpdate()
            Me.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Fills the list view with the files of one folder, and does nothing when no list view is
    ''' shown. Column headers are gathered once per call through OnBeforeFilesLoad, and each file's
    ''' column values through OnBeforeFileAdd. Progress continues from startProcessIndex, which the
    ''' caller has set past the sub-folders.
    ''' </summary>
    Private Sub LoadAllFiles(ByVal targetWeb As SPWeb, ByVal targetList As SPList, ByVal targetFolder As SPFolder)
        Dim currentNode As SPTreeNode
        If HasSubView Then
            If Not targetList Is Nothing And Not targetFolder Is Nothing Then
                Try
                    ' Moving between folders of the same library keeps the same root folder and
                    ' web URLs, so ListChange is raised only when another library or another web's
                    ' library is entered.
                    If currentList Is Nothing OrElse _
                     Not currentList.RootFolder.Url.Equals(targetList.RootFolder.Url) OrElse _
                     Not currentList.ParentWeb.Url.Equals(targetList.ParentWeb.Url) Then
                        currentList = targetList
                        RaiseEvent ListChange(Me, New ListChangeEventArgs(currentList))
                    End If
                    Dim fileLoadArgs As BeforeFilesLoadEventArgs = New BeforeFilesLoadEventArgs
                    Me.SubView.OnBeforeFilesLoad(fileLoadArgs)
                    Dim header As Object
                    ' Handlers may add any objects to the header list; only SPColumnHeader entries
                    ' become columns.
                    For Each header In fileLoadArgs._columnHeaderList
                        If TypeOf header Is SPColumnHeader Then
                            Me.SubView.AddColumnHeader(CType(header, SPColumnHeader))
                        End If
                    Next

                    Dim spFileColl As SPFileCollection = targetFolder.Files
                    Dim processIndex As Integer = startProcessIndex
                    Dim fileEnumerator As SPFile
                    For Each fileEnumerator In spFileColl
                        processIndex += 1
                        ' For example, a folder with 2 sub-folders and 6 files gives
                        ' totalProcessCount 8 and a start of 2, so the first file reports 3 / 8 *
                        ' 100 = 37.5.
                        processStatusUpdater.OnProcessStatusUpdate("Loading file '" & fileEnumerator.Url & "'", processIndex / (totalProcessCount) * 100)
                        ' File URLs are relative to the web, so the absolute URL is the web URL, a
                        ' slash and the file URL.
                        currentNode = New SPTreeNode(SPTreeNodeType.File, fileEnumerator.Name, targetWeb.Url & "/" & fileEnumerator.Url)
                        Dim fileAddArgs As BeforeFileAddEventArgs = New BeforeFileAddEventArgs(fileEnumerator)
                        Me.SubView.OnBeforeFileAdd(fileAddArgs)
                        Me.SubView.AddNodeAsItem(currentNode, fileAddArgs._columnList)
                    Next
                Catch ex As Exception
                    ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllFiles", ex.Message)
                End Try
            Else
                MessageBox.Show(processStatusUpdater.UpdaterUI, "List or folder object is nothing", ErrorLogger.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads an area's sub-areas and, when EnumerationLevel reaches Library, its libraries. Both
    ''' progress ranges share one total so that the libraries continue where the areas stop.
    ''' </summary>
    Private Sub LoadAreaContent(ByVal areaNode As SPTreeNode)
        Dim portalContext As PortalContext
        Dim site As SPSite = Nothing
        Dim web As SPWeb = Nothing
        Dim tempArea As Area
        Dim currentSite As SPSite = Nothing
        Dim currentWeb As SPWeb = Nothing
        If (Not areaNode Is Nothing AndAlso areaNode.Type = SPTreeNodeType.Area) Then
            processStatusUpdater.OnProcessStatusUpdate("Loading '" & areaNode.Url & "'")
            Try
                ' The portal site and its context are opened from the node's Guid, while the
                ' area's own web is opened from its Url. Both webs and their sites are closed in
                ' Finally.
                site = New SPSite(areaNode.Guid)
                web = site.OpenWeb
                portalContext = PortalApplication.GetContext(areaNode.Guid)
                currentSite = New SPSite(CStr(areaNode.Url))
                currentWeb = currentSite.OpenWeb
                currentWeb.Lists.IncludeRootFolder = True
                tempArea = AreaManager.GetArea(portalContext, currentWeb.ID)

                ' For example, 3 sub-areas and 5 lists give a total of 8. The areas report 1/8 to
                ' 3/8, and after startProcessIndex is set to 3 the first library reports 4/8,
                ' which is 50.
                totalProcessCount = tempArea.Areas.Count + currentWeb.Lists.Count
                processStatusUpdater.OnProcessStatusUpdate("Loading areas in '" & areaNode.Url & "'")
                startProcessIndex = 0
                LoadAllAreas(areaNode, web, tempArea, currentWeb)
                processStatusUpdater.OnProcessStatusUpdate("Loading libraries in '" & areaNode.Url & "'", -1)
                startProcessIndex = tempArea.Areas.Count
                If EnumerationLevel >= SPTreeNodeType.Library Then
                    LoadAllLibraries(areaNode, currentWeb)
                End If
                processStatusUpdater.OnProcessStatusUpdate("Loading libraries in '" & areaNode.Url & "'", 100)
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAreaContent", ex.Message)
            Finally
                tempArea = Nothing
                portalContext = Nothing
                If Not currentWeb Is Nothing Then currentWeb.Close()
                currentWeb = Nothing
                If Not currentSite Is Nothing Then currentSite.Dispose()
                currentSite = Nothing
                If Not web Is Nothing Then web.Close()
                web = Nothing
                If Not site Is Nothing Then site.Dispose()
                site = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads a site collection or web from its URL: the sub-webs when EnumerationLevel reaches Web,
    ''' then the libraries when it reaches Library. Webs and lists share one progress total in the
    ''' same way as LoadAreaContent.
    ''' </summary>
    Private Sub LoadSiteContent(ByVal siteNode As SPTreeNode)
        If (Not siteNode Is Nothing AndAlso (siteNode.Type = SPTreeNodeType.Site Or siteNode.Type = SPTreeNodeType.Web)) Then
            Dim site As SPSite = Nothing
            Dim web As SPWeb = Nothing
            processStatusUpdater.OnProcessStatusUpdate("Loading '" & siteNode.Url & "'")
            Try
                site = New SPSite(siteNode.Url)
                web = site.OpenWeb
                If (Not web Is Nothing) Then
                    web.Lists.IncludeRootFolder = True
                    totalProcessCount = web.Webs.Count + web.Lists.Count
                    startProcessIndex = 0
                    If EnumerationLevel >= SPTreeNodeType.Web Then
                        LoadAllWebs(siteNode, web)
                    End If
                    processStatusUpdater.OnProcessStatusUpdate("Loading libraries in '" & siteNode.Url & "'", -1)
                    ' Libraries continue the count after the sub-webs even when the webs were
                    ' skipped, so the bar then starts part way.
                    startProcessIndex = web.Webs.Count
                    If EnumerationLevel >= SPTreeNodeType.Library Then
                        LoadAllLibraries(siteNode, web)
                    End If
                    processStatusUpdater.OnProcessStatusUpdate("Loading libraries in '" & siteNode.Url & "'", 100)
                End If
            Catch ex As Exception
                ' The updater's UI is the owner, so the message stays in front of the progress
                ' dialog.
                MessageBox.Show(processStatusUpdater.UpdaterUI, _
                "Unable to enumerate the sites. Please ensure '" + System.Environment.UserDomainName + "\" + System.Environment.UserName + "' has the following rights at virtual server level." + Environment.NewLine + vbTab + "- Browse Directories" + Environment.NewLine + vbTab + "- View Items", _
                ErrorLogger.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadSiteContent", ex.Message)
            Finally
                If Not web Is Nothing Then web.Close()
                web = Nothing
                If Not site Is Nothing Then site.Dispose()
                site = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads a library or folder from its absolute URL. It adds sub-folder nodes unless filesOnly
    ''' is set, then adds the folder's files to the list view. The folder's own list is looked up
    ''' through ContainingDocumentLibrary so that LoadAllFiles can report list changes.
    ''' </summary>
    Private Sub LoadLibraryContent(ByVal libraryNode As SPTreeNode, Optional ByVal filesOnly As Boolean = False)
        If (Not libraryNode Is Nothing AndAlso (libraryNode.Type = SPTreeNodeType.Library Or libraryNode.Type = SPTreeNodeType.Folder)) Then

            Dim site As SPSite = Nothing
            Dim web As SPWeb = Nothing
            Dim folder As SPFolder = Nothing
            Dim list As SPList = Nothing

            processStatusUpdater.OnProcessStatusUpdate("Loading '" & libraryNode.Url & "'")
            Try
                site = New SPSite(libraryNode.Url)
                web = site.OpenWeb
                If (Not web Is Nothing) Then
                    web.IncludeSupportingFolders = False
                    web.Lists.IncludeRootFolder = True
                    folder = web.GetFolder(libraryNode.Url)
                    If Not folder Is Nothing AndAlso folder.Exists Then
                        ' The count of sub-folders plus files is stored in the node's Tag, and
                        ' LoadNodeContent reuses it later as its progress total without going back
                        ' to the server.
                        totalProcessCount = folder.SubFolders.Count + folder.Files.Count
                        startProcessIndex = 0
                        libraryNode.Tag = totalProcessCount
                        ' LoadNodeContent passes filesOnly when the folder nodes already exist, so
                        ' they are not added a second time.
                        If Not filesOnly And EnumerationLevel >= SPTreeNodeType.Folder Then
                            processStatusUpdater.OnProcessStatusUpdate("Loading folders in '" & libraryNode.Url & "'")
                            LoadAllFolders(libraryNode, web, folder)
                        End If
                        list = web.Lists.GetList(folder.ContainingDocumentLibrary, True)
                        startProcessIndex = folder.SubFolders.Count
                        ' An empty folder skips this report, which would otherwise divide by a
                        ' zero total.
                        If totalProcessCount > 0 Then
                            processStatusUpdater.OnProcessStatusUpdate("Loading files in '" & libraryNode.Url & "'", (startProcessIndex / (totalProcessCount) * 100))
                        End If
                        If EnumerationLevel >= SPTreeNodeType.File Then
                            LoadAllFiles(web, list, folder)
                        End If
                        processStatusUpdater.OnProcessStatusUpdate("Loading files in '" & libraryNode.Url & "'", 100)
                    Else
                        MessageBox.Show(processStatusUpdater.UpdaterUI, "The folder that would hold URL " & Quotes(libraryNode.Url) & " does not exist on the server", _
                        ErrorLogger.ActiveErrorLogWriter.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadLibraryContent", "The folder that would hold URL " & Quotes(libraryNode.Url) & " does not exist on the server")
                    End If
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadLibraryContent", ex.Message)
            Finally
                If Not web Is Nothing Then
                    web.Close()
                    web.Dispose()
                End If
                web = Nothing
                If Not site Is Nothing Then site.Dispose()
                site = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists the farm's virtual servers under the machine node. Each one becomes a VirtualServer
    ''' node, or a PortalSite node when a portal is installed on a Ready server.
    ''' </summary>
    Private Sub LoadAllVirtualServers(ByVal rootNode As SPTreeNode)
        Dim globalAdmin As SPGlobalAdmin = Nothing
        Dim currentServer As SPVirtualServer
        Dim currentNode As SPTreeNode
        Dim portalSiteId As Guid
        Dim stateText As String
        If (Not rootNode Is Nothing AndAlso rootNode.Type = SPTreeNodeType.Root) Then
            processStatusUpdater.OnProcessStatusUpdate("Searching virtual servers on '" & rootNode.Text & "'")
            Try
                globalAdmin = New SPGlobalAdmin
                ' The collection has no count of its own, so it is walked once to size the
                ' progress range.
                totalProcessCount = 0
                For Each currentServer In globalAdmin.VirtualServers
                    totalProcessCount += 1
                Next
                startProcessIndex = 0
                Dim processIndex As Integer = startProcessIndex
                For Each currentServer In globalAdmin.VirtualServers
                    processIndex += 1
                    processStatusUpdater.OnProcessStatusUpdate("Loading virtual server '" & currentServer.Url.ToString() & "'", processIndex / (totalProcessCount) * 100)
                    ' Servers in any of these four states get no node at all; every other state
                    ' gets a node, decorated by GetStateString.
                    Select Case currentServer.State
                        Case SPVirtualServerState.NeedExtend, SPVirtualServerState.NeedUpgrade, SPVirtualServerState.Unsupported, SPVirtualServerState.Invalid
                            ' These servers cannot be opened at all (VirtualServer.GetVirtualServer
                            ' skips them as well), so they are not listed.
                        Case Else
                            ' A server in another state is listed with its state text, but only a
                            ' Ready server gets the placeholder that lets it be expanded.
                            stateText = GetStateString(currentServer.State)
                            portalSiteId = Guid.Empty
                            If Me.IsPortalServer AndAlso currentServer.State = SPVirtualServerState.Ready Then
                                Dim topologyPortalSite As Microsoft.SharePoint.Portal.Topology.PortalSite = CType(PortalSite.GetPortalSite(currentServer.VirtualServerId), Microsoft.SharePoint.Portal.Topology.PortalSite)
                                If Not topologyPortalSite Is Nothing Then portalSiteId = topologyPortalSite.ID
                            End If
                            ' A portal's node carries the portal site id, which LoadPortalContent and
                            ' LoadAreaContent open; any other server's node carries its virtual
                            ' server id.
                            If portalSiteId.Equals(Guid.Empty) Then
                                currentNode = New SPTreeNode(SPTreeNodeType.VirtualServer, currentServer.Url.ToString(), currentServer.VirtualServerId, currentServer.Url.ToString())
                            Else
                                currentNode = New SPTreeNode(SPTreeNodeType.PortalSite, currentServer.Url.ToString(), portalSiteId, currentServer.Url.ToString())
                            End If
                            ' GetStateString returns an empty string for states that need no note,
                            ' and then the URL is left as it is.
                            If stateText.Length > 0 Then
                                currentNode.Text = currentNode.Text & " (" & stateText & ")"
                            End If
                            If currentServer.State = SPVirtualServerState.Ready Then
                                currentNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching sites..."))
                            End If
                            AddNode(rootNode, currentNode)
                    End Select
                Next
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllVirtualServers", ex.Message)
            Finally
                If Not globalAdmin Is Nothing Then
                    globalAdmin.Close()
                    globalAdmin.Dispose()
                End If
                globalAdmin = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Lists the site collections of one virtual server. The server is looked up from the node's
    ''' Guid through PortalSite for a portal node or through VirtualServer otherwise. Each site gets
    ''' a Site node with a placeholder, and a site whose web fails IsValidWeb is skipped.
    ''' </summary>
    Private Sub LoadAllSites(ByVal virtualServerNode As SPTreeNode)
        Dim currentServer As SPVirtualServer = Nothing
        Dim site As SPSite
        Dim rootWeb As SPWeb = Nothing
        Dim currentNode As SPTreeNode
        If (Not virtualServerNode Is Nothing AndAlso (virtualServerNode.Type = SPTreeNodeType.VirtualServer Or virtualServerNode.Type = SPTreeNodeType.PortalSite)) Then
            processStatusUpdater.OnProcessStatusUpdate("Loading sites in '" & virtualServerNode.Url & "'")
            Try
                ' A portal node carries the portal site id, which PortalSite resolves to its
                ' virtual server; either lookup returns Nothing when no accessible server matches.
                If virtualServerNode.Type = SPTreeNodeType.PortalSite Then
                    currentServer = PortalSite.GetVirtualServer(virtualServerNode.Guid)
                Else
                    currentServer = VirtualServer.GetVirtualServer(virtualServerNode.Guid)
                End If
                If Not currentServer Is Nothing Then
                    ' Sites.Count is used directly, unlike the two passes over VirtualServers,
                    ' because this collection has a count.
                    totalProcessCount = currentServer.Sites.Count
                    startProcessIndex = 0
                    Dim processIndex As Integer = startProcessIndex
                    For Each site In currentServer.Sites
                        processIndex += 1
                        Try
                            ' A site collection opens on its top-level web.
                            rootWeb = site.OpenWeb
                            processStatusUpdater.OnProcessStatusUpdate("Loading site '" & rootWeb.Url & "'", processIndex / (totalProcessCount) * 100)
                            ' On a portal the areas are webs of the portal site; they are listed
                            ' under the portal's home area instead.
                            If Web.IsValidWeb(rootWeb) AndAlso Not (Me.IsPortalServer AndAlso rootWeb.PortalMember) Then
                                currentNode = New SPTreeNode(SPTreeNodeType.Site, GetNodeText(rootWeb), rootWeb.ID, rootWeb.Url)
                                currentNode.SetImageInfo(rootWeb.WebTemplateId, rootWeb.Configuration)
                                currentNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching..."))
                                AddNode(virtualServerNode, currentNode)
                            End If
                        Catch ex As Exception
                            ' One site that cannot be opened does not stop the others.
                            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllSites", ex.Message)
                        Finally
                            If Not rootWeb Is Nothing Then
                                rootWeb.Close()
                                rootWeb.Dispose()
                            End If
                            rootWeb = Nothing
                        End Try
                    Next
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllSites", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A portal node shows its home area first and then, through LoadAllSites, the rest of the
    ''' server's site collections. The home area is added even if LoadAllSites fails, and
    ''' LoadAllSites still runs if the home area cannot be opened.
    ''' </summary>
    Private Sub LoadPortalContent(ByVal portalNode As SPTreeNode)
        Dim portalWeb As SPWeb = Nothing
        Dim currentNode As SPTreeNode
        If (Not portalNode Is Nothing AndAlso portalNode.Type = SPTreeNodeType.PortalSite) Then
            processStatusUpdater.OnProcessStatusUpdate("Loading '" & portalNode.Url & "'")
            Try
                ' The portal's home area is the top-level web of the portal site. Its node keeps
                ' the portal site id, which LoadAreaContent needs for the portal context.
                portalWeb = New SPSite(portalNode.Guid).OpenWeb
                currentNode = New SPTreeNode(SPTreeNodeType.Area, GetNodeText(portalWeb), portalNode.Guid, portalWeb.Url)
                currentNode.SetImageInfo(portalWeb.WebTemplateId)
                currentNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching areas..."))
                AddNode(portalNode, currentNode)
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadPortalContent", ex.Message)
            Finally
                If Not portalWeb Is Nothing Then
                    portalWeb.Close()
                    portalWeb.Dispose()
                End If
                portalWeb = Nothing
            End Try
            ' The other site collections of the portal's virtual server follow the home area.
            LoadAllSites(portalNode)
        End If
    End Sub

    ''' <summary>
    ''' Adds one Area node per sub-area of parentArea, each with a placeholder that leads back to
    ''' LoadAreaContent. Progress continues from startProcessIndex against the total set by
    ''' LoadAreaContent, and a sub-area that fails is logged with the parent web's URL and skipped.
    ''' </summary>
    Private Sub LoadAllAreas(ByVal areaNode As SPTreeNode, ByVal portalWeb As SPWeb, ByVal parentArea As Area, ByVal areaWeb As SPWeb)
        ' The members of an area are read late-bound: only the portal server defines them.
        Dim subArea As Object
        Dim subAreaSite As SPSite = Nothing
        Dim subAreaWeb As SPWeb = Nothing
        Dim currentNode As SPTreeNode
        Dim processIndex As Integer = startProcessIndex
        For Each subArea In parentArea.Areas
            processIndex += 1
            Try
                ' An area is a web of the portal site. Its web URL may be server-relative, so it
                ' is resolved against the portal web.
                subAreaSite = New SPSite(New Uri(New Uri(portalWeb.Url), CStr(subArea.WebUrl)).ToString())
                subAreaWeb = subAreaSite.OpenWeb
                processStatusUpdater.OnProcessStatusUpdate("Loading area '" & subAreaWeb.Url & "'", processIndex / (totalProcessCount) * 100)
                ' Area nodes keep the portal site id, which LoadAreaContent needs.
                currentNode = New SPTreeNode(SPTreeNodeType.Area, GetNodeText(subAreaWeb), areaNode.Guid, subAreaWeb.Url)
                currentNode.SetImageInfo(subAreaWeb.WebTemplateId)
                currentNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching areas..."))
                AddNode(areaNode, currentNode)
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllAreas", ex.Message, areaWeb.Url)
            Finally
                If Not subAreaWeb Is Nothing Then
                    subAreaWeb.Close()
                    subAreaWeb.Dispose()
                End If
                subAreaWeb = Nothing
                If Not subAreaSite Is Nothing Then subAreaSite.Dispose()
                subAreaSite = Nothing
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Adds a Web node for each sub-web that passes IsValidWeb. Each sub-web object is closed and
    ''' disposed in Finally, whether or not it was listed.
    ''' </summary>
    Private Sub LoadAllWebs(ByVal siteNode As SPTreeNode, ByVal targetWeb As SPWeb)
        Dim subWeb As SPWeb
        Dim currentNode As SPTreeNode
        Dim processIndex As Integer = startProcessIndex
        For Each subWeb In targetWeb.Webs
            processIndex += 1
            Try
                processStatusUpdater.OnProcessStatusUpdate("Loading web '" & subWeb.Url & "'", processIndex / (totalProcessCount) * 100)
                If Web.IsValidWeb(subWeb) Then
                    currentNode = New SPTreeNode(SPTreeNodeType.Web, GetNodeText(subWeb), subWeb.ID, subWeb.Url)
                    currentNode.SetImageInfo(subWeb.WebTemplateId, subWeb.Configuration)
                    ' The placeholder lets the web be expanded; its sub-webs and libraries are read
                    ' then.
                    currentNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching..."))
                    AddNode(siteNode, currentNode)
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllWebs", ex.Message)
            Finally
                subWeb.Close()
                subWeb.Dispose()
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Adds a Library node for each document or picture library of the web, counting progress from
    ''' startProcessIndex. Library nodes carry the list id as their Guid.
    ''' </summary>
    Private Sub LoadAllLibraries(ByVal siteNode As SPTreeNode, ByVal targetWeb As SPWeb)
        Dim rootFolder As SPFolder
        Dim targetList As SPList
        Dim currentNode As SPTreeNode
        Dim processIndex As Integer = startProcessIndex
        ' A library's root folder is a top-level folder of its web, and the folder knows its
        ' library, as in LoadLibraryContent. Top-level folders of no library are passed over.
        For Each rootFolder In targetWeb.Folders
            processIndex += 1
            Try
                processStatusUpdater.OnProcessStatusUpdate("Loading library '" & rootFolder.Url & "'", processIndex / (totalProcessCount) * 100)
                If Not rootFolder.ContainingDocumentLibrary.Equals(Guid.Empty) Then
                    targetList = targetWeb.Lists.GetList(rootFolder.ContainingDocumentLibrary, True)
                    ' Only document and picture libraries hold files; catalogs and other lists
                    ' are left out.
                    If Library.IsDocumentLibrary(targetList) OrElse Library.IsPictureLibrary(targetList) Then
                        ' The absolute library URL is the parent web URL plus the root folder URL,
                        ' which LoadLibraryContent opens again with GetFolder.
                        currentNode = New SPTreeNode(SPTreeNodeType.Library, targetList.Title, rootFolder.ContainingDocumentLibrary, targetWeb.Url & "/" & targetList.RootFolder.Url)
                        ' The placeholder is added only when folders will be read; otherwise the
                        ' library cannot be expanded, and its files are shown only when it is
                        ' selected.
                        If EnumerationLevel >= SPTreeNodeType.Folder Then
                            currentNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching folders..."))
                        End If
                        AddNode(siteNode, currentNode)
                    End If
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllLibraries", ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Adds a Folder node for each direct sub-folder, keyed by its absolute URL so that
    ''' LoadLibraryContent can open it again. Files are not read here.
    ''' </summary>
    Private Sub LoadAllFolders(ByVal libraryNode As SPTreeNode, ByVal targetWeb As SPWeb, ByVal targetFolder As SPFolder)
        Dim subFolder As SPFolder
        Dim currentNode As SPTreeNode
        Dim processIndex As Integer = startProcessIndex
        For Each subFolder In targetFolder.SubFolders
            processIndex += 1
            Try
                processStatusUpdater.OnProcessStatusUpdate("Loading folder '" & subFolder.Url & "'", processIndex / (totalProcessCount) * 100)
                currentNode = New SPTreeNode(SPTreeNodeType.Folder, subFolder.Name, targetWeb.Url & "/" & subFolder.Url)
                ' Only a folder with sub-folders can be expanded; its files are shown in the list
                ' view, which reads them when the folder is selected.
                If subFolder.SubFolders.Count > 0 Then
                    currentNode.Nodes.Add(New SPTreeNode(SPTreeNodeType.Search, "Searching folders..."))
                End If
                AddNode(libraryNode, currentNode)
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "LoadAllFolders", ex.Message)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Shows a node that was already read: its existing child nodes become list items, and for a
    ''' library or folder its files are read again. This runs only while the list view is being
    ''' filled and the node lies within EnumerationLevel.
    ''' </summary>
    Private Sub LoadNodeContent(ByVal rootNode As SPTreeNode)
        If (Not rootNode Is Nothing) And HasSubView AndAlso (rootNode.Type <= (EnumerationLevel)) Then
            startProcessIndex = 0
            If (rootNode.Type = SPTreeNodeType.Library Or rootNode.Type = SPTreeNodeType.Folder) Then
                ' The Tag was stored by LoadLibraryContent. If it is still Nothing, CType gives 0,
                ' and the per-child progress reports below are skipped.
                totalProcessCount = CType(rootNode.Tag, Integer)
            Else
                ' Only direct children are counted, which matches the loop below.
                totalProcessCount = rootNode.GetNodeCount(False)
            End If
            Dim subNode As SPTreeNode
            Dim processIndex As Integer = startProcessIndex
            ' Children are listed only when the level allows anything below this node; a node at
            ' EnumerationLevel shows no items.
            If (EnumerationLevel > rootNode.Type) Then
                subNode = rootNode.FirstNode
                Do While Not (subNode Is Nothing)
                    processIndex += 1
                    If totalProcessCount > 0 Then
                        processStatusUpdater.OnProcessStatusUpdate("Loading '" & subNode.Url & "'", processIndex / (totalProcessCount) * 100)
                    End If
                    SubView.AddNodeAsItem(subNode)
                    subNode = subNode.NextNode
                Loop
            End If
            If (rootNode.Type = SPTreeNodeType.Library Or rootNode.Type = SPTreeNodeType.Folder) Then
                ' The folder nodes already exist in the tree, so only the files are read again.
                LoadLibraryContent(rootNode, True)
            End If
            processStatusUpdater.OnProcessStatusUpdate("", 100)
        End If
    End Sub

    ''' <summary>
    ''' Sends a placeholder node to the loader for its type. Nodes deeper than EnumerationLevel, and
    ''' the Search and File types, are not read.
    ''' </summary>
    Private Sub EnumerateNode(ByVal rootNode As SPTreeNode)
        If (Not rootNode Is Nothing) AndAlso (rootNode.Type <= (EnumerationLevel)) Then
            Select Case rootNode.Type
                Case SPTreeNodeType.Root
                    LoadAllVirtualServers(rootNode)
                Case SPTreeNodeType.VirtualServer
                    LoadAllSites(rootNode)
                Case SPTreeNodeType.PortalSite
                    LoadPortalContent(rootNode)
                Case SPTreeNodeType.Area
                    LoadAreaContent(rootNode)
                Case SPTreeNodeType.Site, SPTreeNodeType.Web
                    LoadSiteContent(rootNode)
                Case SPTreeNodeType.Library, SPTreeNodeType.Folder
                    LoadLibraryContent(rootNode)
                Case Else
                    Return
            End Select
        End If
    End Sub
#End Region

#Region "Tree operations, KeyBoard and Mouse event handling"
    ''' <summary>
    ''' When the expanded node is not the selected one, the list view is marked clean, so
    ''' enumeration only reads the node into the tree. When it is selected and a view is attached,
    ''' nothing runs here and OnAfterSelect fills the view instead; without a view, the node is read
    ''' here.
    ''' </summary>
    Protected Overrides Sub OnAfterExpand(ByVal e As TreeViewEventArgs)
        Try
            Dim treeNode As SPTreeNode = e.Node
            IsSubViewDirty = (treeNode Is Me.SelectedNode)
            If IsSubViewDirty Then
                If (Not IsSubViewAttached) Then
                    DoEnumeration(treeNode)
                End If
            Else
                DoEnumeration(treeNode)
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnAfterExpand", ex.Message)
        Finally
            MyBase.OnAfterExpand(e)
        End Try
    End Sub

    ''' <summary>
    ''' Every selection marks the list view dirty so that it shows the new node. Selections made by
    ''' code or by expanding always enumerate. Keyboard and mouse selections enumerate only when a
    ''' list view is attached, since otherwise expansion alone reads nodes.
    ''' </summary>
    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        Dim treeNode As SPTreeNode = e.Node
        Try
            IsSubViewDirty = True
            Select Case e.Action
                Case TreeViewAction.Unknown, TreeViewAction.Collapse, TreeViewAction.Expand
                    DoEnumeration(treeNode)
                Case TreeViewAction.ByKeyboard
                    If Me.HasSubView Then
                        DoEnumeration(treeNode)
                    End If
                Case TreeViewAction.ByMouse
                    If Me.HasSubView Then
                        ' With hot tracking, a click also expands the node. OnAfterExpand then
                        ' sees a selected node with an attached view and leaves the loading to the
                        ' call below.
                        If HotTracking And Not treeNode.IsExpanded Then treeNode.Expand()
                        DoEnumeration(treeNode)
                    End If
            End Select
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnAfterSelect", ex.Message)
        Finally
            MyBase.OnAfterSelect(e)
        End Try
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Try
            Dim treeNode As SPTreeNode = GetNodeAt(e.X, e.Y)
            If Not (treeNode Is Nothing) Then
                ' The tooltip is set again only when its text changes, which avoids resetting it
                ' on every mouse move over the same node.
                If (treeNode.ToolTipText <> Me.SPTreeViewToolTip.GetToolTip(Me)) Then
                    Me.SPTreeViewToolTip.SetToolTip(Me, treeNode.ToolTipText)
                    Me.SPTreeViewToolTip.Active = True
                End If
            Else
                Me.SPTreeViewToolTip.Active = False
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnMouseMove", ex.Message)
        Finally
            MyBase.OnMouseMove(e)
        End Try
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        Try
            Me.SPTreeViewToolTip.Active = False
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnMouseLeave", ex.Message)
        Finally
            MyBase.OnMouseLeave(e)
        End Try
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As KeyEventArgs)
        Try
            Select Case e.KeyCode
                Case Keys.F5
                    ' F5 works like Reload on the selected node: its children are dropped and read
                    ' again from the server.
                    Me.Reload(SelectedNode)
            End Select
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "OnKeyUp", ex.Message)
        Finally
            MyBase.OnKeyUp(e)
        End Try
    End Sub

#End Region

#Region "Enumerate Nodes"
    ''' <summary>
    ''' Gives the note shown after a virtual server's URL. Partial and unlisted states give an empty
    ''' string, so their nodes show the URL alone, and Other shows the enum's own name.
    ''' </summary>
    Private Function GetStateString(ByVal state As SPVirtualServerState) As String
        Select Case state
            Case SPVirtualServerState.AdministrationRequired
                Return "Extend" ' Extended state: Additional configuration required at the operating system and IIS levels to enable authentication. You should extend this virtual server to create a new IIS virtual server.
            Case SPVirtualServerState.ApplicationContentAssociationRequired
                Return "Upgrade" 'Upgrade state: If the virtual server was detached from one farm and attached to another farm or if its database was restored and content upgraded to the current version of Windows SharePoint Services, the virtual server must be upgraded before it can be used.
            Case SPVirtualServerState.OwnerDoesNotExist
                Return "Not Administrable"
            Case SPVirtualServerState.Other
                Return state.ToString()
            Case SPVirtualServerState.Partial
                Return ""
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Chooses how a node is loaded. A Search placeholder as first child means the node was never
    ''' read, so the server is queried. Otherwise the node is listed from the tree, but only when a
    ''' list view is being filled. The list view is cleared first in both cases.
    ''' </summary>
    Private Sub DoEnumeration(ByVal rootNode As SPTreeNode)
        If (Not rootNode Is Nothing) Then
            If Me.HasSubView Then SubView.InitializeContentView()
            Try
                Dim activeNode As SPTreeNode = rootNode.FirstNode
                If Not (activeNode Is Nothing) Then
                    If activeNode.Type = SPTreeNodeType.Search Then
                        HasSearchNode = True
                        Me.ShowProcessStatusDialog(rootNode)
                        ' The placeholder is removed only after loading, so the new children are
                        ' added after it and the node keeps an expand mark while the dialog runs.
                        activeNode.Remove()
                    ElseIf HasSubView Then
                        HasSearchNode = False
                        Me.ShowProcessStatusDialog(rootNode)
                    End If
                ElseIf HasSubView Then
                    HasSearchNode = False
                    Me.ShowProcessStatusDialog(rootNode)
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPTreeView", "DoEnumeration", ex.Message, rootNode.Url, rootNode.Type)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End If
    End Sub

#End Region

#Region "Helper Functions"

    ''' <summary>
    ''' The field stays set only for the duration of StartProcess. The loaders call through it, so
    ''' the code needs StartProcess to return only after the ProcessStart handler has finished.
    ''' </summary>
    Private Sub ShowProcessStatusDialog(ByVal rootNode As SPTreeNode)
        Dim parentForm As Form = Me.FindForm
        processStatusUpdater = New SPProcessStatusUpdater(False)
        parentForm.Refresh()
        processStatusUpdater.StartProcess(parentForm, "", rootNode)
        processStatusUpdater = Nothing
    End Sub

    ''' <summary>
    ''' True only when a list view is attached and marked to show the node being read; AddNode,
    ''' LoadAllFiles and LoadNodeContent fill the view only then.
    ''' </summary>
    Private ReadOnly Property HasSubView() As Boolean
        Get
            Return IsSubViewAttached And IsSubViewDirty
        End Get
    End Property

    ''' <summary>
    ''' While the list view shows the node being read, the new child is listed there as well, as
    ''' LoadAllFiles does for files.
    ''' </summary>
    Private Sub AddNode(ByVal parentNode As SPTreeNode, ByVal childNode As SPTreeNode)
        parentNode.Nodes.Add(childNode)
        If HasSubView Then SubView.AddNodeAsItem(childNode)
    End Sub

    ''' <summary>
    ''' Sites and webs are shown by title or by name as ShowByTitle says. A top-level web has no
    ''' name, so its Url stands in.
    ''' </summary>
    Private Function GetNodeText(ByVal web As SPWeb) As String
        Dim nodeText As String
        If ShowByTitle Then
            nodeText = web.Title
        Else
            nodeText = web.Name
        End If
        If nodeText Is Nothing OrElse nodeText.Length = 0 Then
            nodeText = web.Url
        End If
        Return nodeText
    End Function
#End Region

End Class
