' Lets the user choose SharePoint libraries, folders and files for export. The tree (ExplorerView)
' and the file list (ContentView) supply candidates, and the grid (EntryView) shows the chosen
' ExportSource entries. Every add or remove first edits ExportSourceEntryList and then either
' calls LoadEntryView or removes a single grid row, so the list holds the real state. Focus
' handlers decide which view feeds the Add action and which toolbar buttons are enabled, and the
' Alt shortcuts pass through the same enabled checks. AddEntry asks the user before a
' whole-library entry and folder or file entries from that library replace one another.
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Logging
Imports Microsoft.SharePoint
Namespace Dialogs
    Partial Public Class SourceEntryDialog
        Inherits System.Windows.Forms.Form
#Region "Constructor"
        Private Delegate Sub ReloadCallBack(ByVal node As SPTreeNode)
        Sub New()
            ' InitializeComponent must run before the handlers are attached, because EntryView and
            ' ExplorerView are created there.
            MyBase.New()
            InitializeComponent()
            AddHandler Me.EntryView.KeyDownEvent, AddressOf Grid.OnGridKeyDown
            AddHandler Me.EntryView.Enter, AddressOf Grid.OnGridGotFocus
            AddHandler Me.EntryView.Leave, AddressOf Grid.OnGridLostFocus
            ' The tree is loaded here so that OnActivated can expand its first root node the first
            ' time the form is shown.
            Me.ExplorerView.Load()
            Me.InitializeEntryView()
            AddHandler processStatusUpdater.ProcessStart, AddressOf processStatusUpdater_ProcessStart
        End Sub
#End Region

        ''' <summary>
        ''' Holds the ExportSource entries the user has chosen. It starts empty, and every add and
        ''' remove path edits it.
        ''' </summary>
        Private _exportSourceEntries As New ArrayList
        Public Property ExportSourceEntryList() As ArrayList
            Get
                Return Me._exportSourceEntries
            End Get
            Set(ByVal Value As ArrayList)
                ' ArrayList.Clone makes a shallow copy, so later edits in this dialog do not
                ' change the caller's list object. A Nothing value fails here, before anything is
                ' cleared.
                Dim newEntries As ArrayList = CType(Value.Clone, ArrayList)
                ' The old list object is emptied before it is replaced, so anyone still holding it
                ' from the getter sees it become empty.
                Me._exportSourceEntries.Clear()
                Me._exportSourceEntries = newEntries
                Me._exportSourceEntries.TrimToSize()
                Me.LoadEntryView()
            End Set
        End Property

        ''' <summary>
        ''' Alt+A adds, Alt+R removes and Alt+L removes everything, but only when Alt is pressed
        ''' without Ctrl or Shift. Each action checks its own button's Enabled state, so a shortcut
        ''' does nothing while its button is disabled.
        ''' </summary>
        Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
            Try
                If e.Alt And Not e.Control And Not e.Shift Then
                    Select Case e.KeyCode
                        Case Keys.A
                            AddEntryIntoView()
                        Case Keys.R
                            RemoveEntryFromView()
                        Case Keys.L
                            RemoveAllEntryFromView()
                    End Select
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SourceEntryDialog", "OnKeyDown", ex.Message)
            Finally
                ' Runs in Finally, so the base KeyDown handling still happens when an action
                ' throws and the error is only logged.
                MyBase.OnKeyDown(e)
            End Try
        End Sub

#Region "EntryView Methods"
        ''' <summary>
        ''' Runs the batch add from the content view. Its ProcessStart handler is wired in the
        ''' constructor, and its window owns the prompts that AddBatchEntry shows.
        ''' </summary>
        Dim WithEvents processStatusUpdater As New SPProcessStatusUpdater(True)
        Dim bCancelProcess As Boolean = False
        Friend currentView As SPView
        Friend currentViewChangedByLoadingNewLibrary As Boolean
        Friend currentViewChanged As Boolean
        ''' <summary>
        ''' Set by the focus handlers. It records whether the tree or the content list was focused
        ''' last, so Add uses the right source even after a toolbar click.
        ''' </summary>
        Dim IsExplorerViewSelectedPreviously As Boolean = True
        ''' <summary>
        ''' Updated by ExplorerView_ListChange. A folder entry builds its library URL from this, so
        ''' it must match the list that holds the selected folder.
        ''' </summary>
        Friend currentList As SPList
        Friend columnList As MetadataColumnList
        Friend metadataTable As LibraryMetadataTable

        Private Sub InitializeEntryView()
            ' Rows is set to 0 and the header is added with AddItem, so the header is the only row
            ' when FixedRows turns it into the fixed row 0. Data rows then start at index 1, which
            ' is why the remove paths test rowIndex against FixedRows.
            Me.EntryView.Clear()
            Me.EntryView.FixedCols = 0
            Me.EntryView.Rows = 0
            Me.EntryView.Cols = 2
            Me.EntryView.AddItem("Source URL" & vbTab & "Items to export")
            Me.EntryView.FixedRows = 1
            Me.EntryView.ColAlignment(0) = VSFlex7U.AlignmentSettings.flexAlignLeftTop
            Me.EntryView.MergeCol(0) = True
            Me.EntryView.WordWrap = True
            Me.EntryView.AutoResize = True
            Me.EntryView.AllowUserResizing = VSFlex7U.AllowUserResizeSettings.flexResizeColumns
            Me.EntryView.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
            Me.EntryView.GridLines = VSFlex7U.GridStyleSettings.flexGridFlatVert
            Me.EntryView.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
            Me.EntryView.OutlineBar = VSFlex7U.OutlineBarSettings.flexOutlineBarSymbolsLeaf
            Me.EntryView.BackColor = Color.White
            Me.EntryView.BackColorAlternate = Color.WhiteSmoke
            Grid.ResizeContentGrid(Me.EntryView)
            Grid.AutoSizeContentGrid(Me.EntryView)
        End Sub

        ''' <summary>
        ''' When the tree was focused last, the selected node is added directly. Otherwise the
        ''' selection in the content list is processed under the status updater, and LoadEntryView
        ''' is called right after StartProcess.
        ''' </summary>
        Private Sub AddEntryIntoView()
            If btnAddSource.Enabled Then
                If IsExplorerViewSelectedPreviously Then
                    Dim node As SPTreeNode = CType(ExplorerView.SelectedNode, SPTreeNode)
                    If node IsNot Nothing Then
                        Select Case node.Type
                            Case SPTreeNodeType.Library
                                ' For a library node, the library URL and the source URL are the
                                ' same. AddEntry treats that as a request to export the whole
                                ' library.
                                Me.AddEntry(node.Url, node.Url)
                            Case SPTreeNodeType.Folder
                                ' A folder is stored under its library's URL: the web URL joined
                                ' to the root folder URL. For example, web W with root folder Docs
                                ' gives W/Docs.
                                Me.AddEntry(currentList.ParentWeb.Url & "/" & currentList.RootFolder.Url, node.Url)
                            Case Else
                                ' Any other node type gets a warning and nothing is added.
                                MessageBox.Show("Only libraries, folders and files can be added", "Select items", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Select
                    End If
                Else
                    If ContentView.SelectedItems.Count > 0 Then
                        processStatusUpdater.StartProcess(Me, "", Nothing)
                        LoadEntryView()
                    End If
                End If
            End If
        End Sub

        Private Sub RemoveEntryFromView()
            Dim position As Integer
            Dim rowIndex As Integer
            rowIndex = EntryView.Row
            ' Nothing happens unless the current grid row is past the fixed header row.
            If btnRemoveSource.Enabled AndAlso rowIndex >= EntryView.FixedRows Then
                Dim result As DialogResult = MessageBox.Show("Are you sure you want to remove?", "Select items", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If result = DialogResult.Yes Then
                    ' RowData holds the library URL on a subtotal row and the source path on an
                    ' ordinary entry row.
                    Dim sourcePath As String = CStr(EntryView.RowData(rowIndex))
                    If EntryView.IsSubtotal(rowIndex) Then
                        Dim libraryUrl As String = sourcePath
                        Dim comparer As System.Collections.IComparer = New ExportSourceListSorter
                        ' BinarySearch only works on a list sorted by the same comparer, so the
                        ' list is sorted first. The probe carries only the library URL, so a match
                        ' depends on how ExportSourceListSorter compares entries.
                        ExportSourceEntryList.Sort(comparer)
                        ' RemoveAt keeps the remaining items in order, so the search is repeated
                        ' without sorting again. The loop ends when the search returns a negative
                        ' value, meaning no entry of that library is left.
                        Do
                            position = ExportSourceEntryList.BinarySearch(New ExportSource(libraryUrl, ""), comparer)
                            If position >= 0 Then
                                ExportSourceEntryList.RemoveAt(position)
                            End If
                        Loop While position >= 0
                        Me.LoadEntryView()
                    Else
                        Dim comparer As System.Collections.IComparer = New ExportSourceSorter
                        ExportSourceEntryList.Sort(comparer)
                        position = ExportSourceEntryList.BinarySearch(New ExportSource("", sourcePath), comparer)
                        If position >= 0 Then
                            Dim entry As ExportSource
                            entry = CType(ExportSourceEntryList.Item(position), ExportSource)
                            ExportSourceEntryList.RemoveAt(position)
                            ' The single grid row is removed in place, so the whole grid does not
                            ' need to be reloaded.
                            EntryView.RemoveItem(rowIndex)
                            comparer = New ExportSourceListSorter
                            ExportSourceEntryList.Sort(comparer)
                            ' The list is sorted again by library and checked for other entries
                            ' from the same library. If none remain, LoadEntryView rebuilds the
                            ' grid so that library's summary row also goes away.
                            position = ExportSourceEntryList.BinarySearch(New ExportSource(entry.ListUrl, ""), comparer)
                            If position < 0 Then
                                Me.LoadEntryView()
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        Private Sub RemoveAllEntryFromView()
            Dim rowIndex As Integer
            rowIndex = EntryView.Row
            ' Like Remove, this needs a current data row, even though it clears the whole list.
            If btnRemoveAllSources.Enabled AndAlso rowIndex >= EntryView.FixedRows Then
                Dim result As DialogResult = MessageBox.Show("Are you sure you want to remove all source entries?", "Select items", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                If result = DialogResult.Yes Then
                    ExportSourceEntryList.Clear()
                    Me.LoadEntryView()
                End If
            End If
        End Sub

        Private Sub AddEntry(ByVal libraryUrl As String, ByVal sourceUrl As String)
            Dim position As Integer
            Dim entry As New ExportSource(libraryUrl, sourceUrl)
            Dim sourceEntry As New ExportSource(libraryUrl, "")
            ' Contains uses ExportSource equality. An exact duplicate only triggers a warning and
            ' changes nothing in the list.
            If ExportSourceEntryList.Contains(entry) Then
                MessageBox.Show("'" & sourceUrl & "' is already added", "Select items", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            ElseIf libraryUrl = sourceUrl Then
                Dim comparer As System.Collections.IComparer = New ExportSourceListSorter
                ExportSourceEntryList.Sort(comparer)
                ' The list was just sorted by ExportSourceListSorter, so this search and the
                ' repeated searches after each RemoveAt stay valid.
                position = ExportSourceEntryList.BinarySearch(sourceEntry, comparer)
                If position >= 0 Then
                    Dim result As DialogResult = MessageBox.Show("Folders / files added for export from this library will be removed and the entire library will be added for export." & vbCrLf & vbCrLf & "Do you wish to continue? ", "Select items", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    ' If the user answers No, nothing is added and the existing folder or file
                    ' entries stay.
                    If result = DialogResult.Yes Then
                        Try
                            Do
                                ExportSourceEntryList.RemoveAt(position)
                                position = ExportSourceEntryList.BinarySearch(sourceEntry, comparer)
                            Loop While position >= 0
                            ExportSourceEntryList.Add(entry)
                        Catch ex As Exception
                            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SourceEntryDialog", "AddEntry", ex)
                        End Try

                    End If
                Else
                    ExportSourceEntryList.Add(entry)
                End If
                ' The list is sorted by ExportSourceSorter whichever way the prompt was answered,
                ' so this branch leaves the list in that order.
                ExportSourceEntryList.Sort(New ExportSourceSorter)
            Else
                ' A folder or file is blocked if its whole library is already listed. That library
                ' entry is the one whose library and source URLs are both libraryUrl.
                position = ExportSourceEntryList.IndexOf(New ExportSource(libraryUrl, libraryUrl))
                If position <> -1 Then
                    Dim result As DialogResult = MessageBox.Show("The selected folder / file is already added for export as the entire library contents are added for export." & vbCrLf & vbCrLf & "Do you wish to remove entire library and add the selected folder / file?", "Select items", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.Yes Then
                        ' On Yes, the folder or file entry takes the library entry's slot. On No,
                        ' nothing changes.
                        ExportSourceEntryList(position) = entry
                    End If
                Else
                    ExportSourceEntryList.Add(entry)
                End If
            End If
            Me.LoadEntryView()
        End Sub

        ''' <summary>
        ''' Works like AddEntry for one item of a batch, but does not reload the grid. It returns -1
        ''' for a duplicate, -2 when the user refuses to replace a listed whole library, and 1
        ''' otherwise. Its prompts are owned by the status updater's window.
        ''' </summary>
        Private Function AddBatchEntry(ByVal libraryUrl As String, ByVal sourceUrl As String, ByVal batchEntryIndex As Integer) As Integer
            Dim position As Integer
            Dim entry As New ExportSource(libraryUrl, sourceUrl)
            Dim sourceEntry As New ExportSource(libraryUrl, "")
            If ExportSourceEntryList.Contains(entry) Then
                Return -1
            ElseIf libraryUrl = sourceUrl Then
                Dim comparer As System.Collections.IComparer = New ExportSourceListSorter
                ExportSourceEntryList.Sort(comparer)
                position = ExportSourceEntryList.BinarySearch(sourceEntry, comparer)
                If position >= 0 Then
                    Dim result As DialogResult = MessageBox.Show(Me.processStatusUpdater.UpdaterUI, "Folders / files added for export from this library will be removed and the entire library will be added for export." & vbCrLf & vbCrLf & "Do you wish to continue? ", "Select items", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.Yes Then
                        Try
                            Do
                                ExportSourceEntryList.RemoveAt(position)
                                position = ExportSourceEntryList.BinarySearch(sourceEntry, comparer)
                            Loop While position >= 0
                            ExportSourceEntryList.Add(entry)
                        Catch ex As Exception
                            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SourceEntryDialog", "AddEntry", ex.Message)
                        End Try

                    End If
                Else
                    ExportSourceEntryList.Add(entry)
                End If
                ' As in AddEntry, the list is reordered by ExportSourceSorter after a
                ' whole-library request.
                ExportSourceEntryList.Sort(New ExportSourceSorter)
            ElseIf batchEntryIndex = 0 Then
                position = ExportSourceEntryList.IndexOf(New ExportSource(libraryUrl, libraryUrl))
                If position <> -1 Then
                    Dim result As DialogResult = MessageBox.Show(Me.processStatusUpdater.UpdaterUI, "The selected folder / file is already added for export as the entire library contents are added for export." & vbCrLf & vbCrLf & "Do you wish to remove entire library and add the selected folder / file?", "Select items", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If result = DialogResult.Yes Then
                        ExportSourceEntryList(position) = entry
                        Return 1
                    Else
                        ' -2 tells the caller that the user kept the whole-library entry.
                        Return -2
                    End If
                Else
                    ExportSourceEntryList.Add(entry)
                End If
            Else
                ExportSourceEntryList.Add(entry)
            End If
            Return 1
        End Function
#End Region

        ''' <summary>
        ''' Refresh sends an F5 keystroke instead of calling a refresh method, and only while a tree
        ''' node is selected.
        ''' </summary>
        Private Sub SourceTools_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles SourceTools.ButtonClick
            If e.Button.Tag = "Refresh" Then
                Dim node As SPTreeNode = CType(ExplorerView.SelectedNode, SPTreeNode)
                If node IsNot Nothing Then
                    SendKeys.Send("{F5}")
                End If
            End If
        End Sub

        Private Sub EntryView_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryView.DblClick
            ' A double-click passes to Grid's row-expand handler, which keeps the behavior shared
            ' with the other grids.
            Grid.OnGridRowExpanded(sender, e)
        End Sub
        Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
            ' A Static local keeps its value between calls, so focusing the tree and expanding its
            ' first root node happens only on the first activation. Nodes(0) must exist by then.
            Static explorerViewLoaded As Boolean = False
            MyBase.OnActivated(e)
            Me.Refresh()
            If Not explorerViewLoaded Then
                explorerViewLoaded = True
                Me.Select()
                Me.ExplorerView.Select()
                Me.ExplorerView.Nodes(0).Expand()
            End If
        End Sub

        Private Sub ContentView_BeforeFilesLoad(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.BeforeFilesLoadEventArgs) Handles ContentView.BeforeFilesLoad
            Dim headerList As New ArrayList
            ' These three headers fix the order of the extra columns. ContentView_BeforeFileAdd
            ' must supply its values in the same order.
            headerList.Add(New SPColumnHeader("File Size (KB)", 100, SPFieldType.Number))
            headerList.Add(New SPColumnHeader("Modified Date", 100, SPFieldType.DateTime))
            headerList.Add(New SPColumnHeader("Modified By", 100, SPFieldType.Text))
            e.ColumnHeaderList = headerList
        End Sub

        Private Sub ContentView_BeforeFileAdd(ByVal sender As System.Object, ByVal e As Pelvera.SharePoint.Browsing.BeforeFileAddEventArgs) Handles ContentView.BeforeFileAdd
            Dim itemList As New ArrayList
            Try
                ' Size is shown in kilobytes using the format #.00. For example, 2560 bytes gives
                ' 2.5, shown as 2.50, and 512 bytes gives .50, with no leading zero.
                itemList.Add(Format(e.File.Length / 1024, "#.00"))
                itemList.Add(e.File.TimeLastModified.ToLocalTime())
                Try
                    itemList.Add(e.File.ModifiedBy.LoginName)
                Catch ex As Exception
                    ' If the modifier cannot be read, an empty string is added so the row still
                    ' has three values.
                    itemList.Add("")
                End Try
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SourceEntryDialog", "ContentView_BeforeFileAdd", ex.Message)
            Finally
                ' Runs in Finally, so even after an error the row gets whatever values were
                ' collected.
                e.ColumnList = itemList
            End Try
        End Sub

        Private Sub ExplorerView_ListChange(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ListChangeEventArgs) Handles ExplorerView.ListChange
            currentList = e.CurrentList
        End Sub
        Private Sub EntryViewToolPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles EntryViewToolPanel.Paint
            Dim borderStyle As Border3DStyle
            Dim panelGraphics As Graphics = e.Graphics
            borderStyle = Border3DStyle.Etched
            ' The line starts 2 pixels left of the label and is raised by the panel's top dock
            ' padding. Its width is the label plus the toolbar plus 2, and Inflate adds 1 pixel on
            ' each side. For example, a label at (10, 8) that is 80 wide, with top padding 4 and a
            ' toolbar 50 wide, gives a rectangle at x 7 and y 4 that is 134 wide.
            Dim borderLocation As Point = AddedItemsLabel.Location
            borderLocation.X = borderLocation.X - 2
            borderLocation.Y = borderLocation.Y - EntryViewToolPanel.DockPadding.Top
            Dim borderRectangle As Rectangle
            Dim borderSize As Size = AddedItemsLabel.Size
            borderSize.Width = borderSize.Width + (EntryViewTools.Width + 2)
            ' The height is forced to zero, so only one edge of the etched border is drawn.
            borderSize.Height = 0
            borderRectangle = New Rectangle(borderLocation, borderSize)
            borderRectangle.Inflate(1, 0)
            ControlPaint.DrawBorder3D(panelGraphics, borderRectangle, borderStyle)
        End Sub
        Private Sub EntryViewTools_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles EntryViewTools.ButtonClick
            ' The actions are chosen by the button Tag strings, which must match the Tags set on
            ' the toolbar buttons.
            If e.Button.Tag = "Add Source" Then
                AddEntryIntoView()
            ElseIf e.Button.Tag = "Remove Source" Then
                RemoveEntryFromView()
            ElseIf e.Button.Tag = "Remove All" Then
                RemoveAllEntryFromView()
            End If
        End Sub
        Private Sub processStatusUpdater_ProcessCancel(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessCancelEventArgs) Handles processStatusUpdater.ProcessCancel
            ' Records the user's cancel request in bCancelProcess and leaves e.Cancel set to
            ' False.
            bCancelProcess = True
            e.Cancel = False
        End Sub
        Private Sub ExplorerView_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles ExplorerView.BeforeSelect
            If Not e.Node Is Nothing AndAlso TypeOf (e.Node) Is SPTreeNode Then
                ' The address box is updated before the selection finishes, so it shows the URL of
                ' the node being selected.
                Me.txtSourceAddress.Text = CType(e.Node, SPTreeNode).Url
            End If
        End Sub
        Private Sub ExplorerView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles ExplorerView.AfterSelect
            If Not (e.Node Is Nothing) AndAlso TypeOf (e.Node) Is SPTreeNode Then
                Me.EnableAddButton(e.Node)
            End If
        End Sub
        Private Sub ExplorerView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExplorerView.GotFocus
            IsExplorerViewSelectedPreviously = True
            If ExplorerView.SelectedNode IsNot Nothing AndAlso TypeOf (ExplorerView.SelectedNode) Is SPTreeNode Then
                Me.EnableAddButton(ExplorerView.SelectedNode)
            End If
        End Sub

        Private Sub ContentView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentView.SelectedIndexChanged
            ' This call passes False, so site-level nodes also enable Add while the content list
            ' is being used.
            Me.EnableAddButton(ExplorerView.SelectedNode, False)
        End Sub

        Private Sub ContentView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentView.GotFocus
            IsExplorerViewSelectedPreviously = False
            If (ExplorerView.SelectedNode IsNot Nothing) AndAlso TypeOf (ExplorerView.SelectedNode) Is SPTreeNode Then
                Me.EnableAddButton(ExplorerView.SelectedNode, False)
            End If
        End Sub

        Private Sub EnableAddButton(ByVal selectedNode As SPTreeNode, Optional ByVal IsExplorerViewActivated As Boolean = True)
            If selectedNode IsNot Nothing Then
                ' Type is tested as a bit mask: if the Library, Folder or File bit is set, Add is
                ' enabled whichever view is active.
                If selectedNode.Type And (SPTreeNodeType.Library Or SPTreeNodeType.Folder Or SPTreeNodeType.File) Then
                    Me.btnAddSource.Enabled = True
                ElseIf Not IsExplorerViewActivated And selectedNode.Type And (SPTreeNodeType.Area Or SPTreeNodeType.Site Or SPTreeNodeType.Web) Then
                    Me.btnAddSource.Enabled = True
                Else
                    Me.btnAddSource.Enabled = False
                End If
            Else
                Me.btnAddSource.Enabled = False
            End If
        End Sub
        Private Sub EnableRemoveButton(Optional ByVal IsEntryViewFocused As Boolean = True)
            Dim isEntryViewActive As Boolean
            ' Remove is allowed only when EntryView is the form's active control. The LostFocus
            ' handler passes False, so both remove buttons turn off when the grid loses focus.
            If Me.ActiveControl Is Nothing OrElse Me.ActiveControl IsNot EntryView Then
                isEntryViewActive = False
            Else
                isEntryViewActive = True
            End If
            ' Rows > FixedRows means at least one data row exists below the header. Remove All
            ' always follows the state of Remove.
            Me.btnRemoveSource.Enabled = (EntryView.Rows > EntryView.FixedRows) And isEntryViewActive And IsEntryViewFocused
            Me.btnRemoveAllSources.Enabled = btnRemoveSource.Enabled
        End Sub
        Private Sub EntryView_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryView.GotFocus
            EnableRemoveButton(True)
        End Sub
        Private Sub EntryView_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles EntryView.LostFocus
            EnableRemoveButton(False)
        End Sub
    End Class
End Namespace
