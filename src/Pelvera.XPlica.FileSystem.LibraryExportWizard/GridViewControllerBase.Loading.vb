Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica.FileSystem.LibraryExportWizard.Dialogs

Partial Public Class GridViewControllerBase

    Private Const COLUMNS_PLACEHOLDER As String = "Searching columns..."

    ''' <summary>
    ''' Rebuilds the rows below the header from the model: one subtotal row per library in URL
    ''' order (RowData holds the library URL), then as LoadStyle asks its items (RowData holds the
    ''' source URL) under a header row, a node for its metadata columns that is filled when it is
    ''' first opened, and its settings block.
    ''' </summary>
    Public Overridable Function Load() As Boolean Implements IGridViewController.Load
        Dim libraryUrls As New ArrayList(_model.ExportSourceLists.Keys)
        Dim libSourceList As LibrarySourceList

        Grid.OnBeginGridLoad(_contentGrid)
        Try
            _contentGrid.Rows = _contentGrid.FixedRows
            libraryUrls.Sort(New CaseInsensitiveComparer)
            For Each libraryUrl As String In libraryUrls
                libSourceList = CType(_model.ExportSourceLists(libraryUrl), LibrarySourceList)
                Grid.AddSubtotaledItem(_contentGrid, GetExportSource(libSourceList), False, False)
                _contentGrid.RowData(_contentGrid.Rows - 1) = libraryUrl

                If (_loadStyle And LoadStyleType.LoadListItemLevel) <> 0 Then
                    LoadItems(libraryUrl)
                End If

                If (_loadStyle And LoadStyleType.IncludeListColumns) <> 0 Then
                    ' The columns are read from SharePoint only when the node is opened.
                    Grid.AddSubtotaledItem(_contentGrid, ControlChars.Tab & "Columns", True, True)
                    _contentGrid.RowOutlineLevel(_contentGrid.Rows - 1) = 2
                    _contentGrid.RowData(_contentGrid.Rows - 1) = libraryUrl
                    _contentGrid.AddItem(ControlChars.Tab & COLUMNS_PLACEHOLDER)
                    _contentGrid.RowData(_contentGrid.Rows - 1) = New MetadataColumnSearchNode(libraryUrl, libSourceList.MetadataColumnType)
                End If

                If (_loadStyle And LoadStyleType.IncludeListSettings) <> 0 Then
                    LoadSettings(libSourceList)
                End If
            Next
        Finally
            Grid.OnEndGridLoad(_contentGrid, True)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Adds the item rows of one library in source URL order, below the header the first item
    ''' gives. Item text starts in the second column.
    ''' </summary>
    Private Sub LoadItems(ByVal libraryUrl As String)
        Dim sourceUrls As New ArrayList
        Dim header As String

        For Each entry As ExportSource In _model.ExportSources
            If String.Compare(entry.ListUrl, libraryUrl, True) = 0 AndAlso _model.ExportSourceItems.ContainsKey(entry.SourceUrl) Then
                sourceUrls.Add(entry.SourceUrl)
            End If
        Next
        sourceUrls.Sort(New CaseInsensitiveComparer)

        For Each sourceUrl As String In sourceUrls
            If header Is Nothing Then
                header = GetExportSourceHeader(_model.ExportSourceItems(sourceUrl))
                If Not header Is Nothing AndAlso header.Length > 0 Then
                    _contentGrid.AddItem(ControlChars.Tab & header)
                    _contentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontBold, _contentGrid.Rows - 1, 0, _contentGrid.Rows - 1, _contentGrid.Cols - 1) = True
                End If
            End If
            _contentGrid.AddItem(ControlChars.Tab & GetExportSource(_model.ExportSourceItems(sourceUrl)))
            _contentGrid.RowData(_contentGrid.Rows - 1) = sourceUrl
        Next
    End Sub

    ''' <summary>
    ''' The settings block of a library, for controllers whose LoadStyle includes
    ''' IncludeListSettings.
    ''' </summary>
    Protected Overridable Sub LoadSettings(ByVal expSource As Object)
    End Sub

    ''' <summary>
    ''' Edits the entry of the current row with the dialog the subclass made (sender): the entry
    ''' goes into the dialog through DoDataExchange(True) and, on OK, comes back through
    ''' DoDataExchange(False); then it is applied to the entries picked in the Apply To dialog
    ''' and the grid is reloaded.
    ''' </summary>
    Public Overridable Sub OnEdit(ByVal sender As Object, ByVal e As System.EventArgs) Implements IGridViewController.OnEdit
        Dim entryDialog As Form = TryCast(sender, Form)
        Dim selRow As Integer = _contentGrid.Row
        Dim isListLevel As Boolean = (_loadStyle And LoadStyleType.LoadListLevel) <> 0
        Dim url As String
        Dim applyDialog As ApplyOptionDialog

        If entryDialog Is Nothing Then Return
        If selRow >= _contentGrid.FixedRows AndAlso selRow < _contentGrid.Rows Then
            url = TryCast(_contentGrid.RowData(selRow), String)
        End If
        If url Is Nothing OrElse (isListLevel AndAlso Not _model.ExportSourceLists.ContainsKey(url)) OrElse (Not isListLevel AndAlso Not _model.ExportSourceItems.ContainsKey(url)) Then
            MessageBox.Show("Edit operation is not applicable here", "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        applyDialog = New ApplyOptionDialog
        applyDialog.Model = _model
        If isListLevel Then
            _libSourceList = CType(_model.ExportSourceLists(url), LibrarySourceList)
            applyDialog.SourceEntry = New ExportSource(url, url)
        Else
            _libSource = CType(_model.ExportSourceItems(url), LibrarySourceListItem)
            applyDialog.SourceEntry = New ExportSource(_libSource.LibraryUrl, _libSource.SourceUrl)
        End If
        _applyToDialog = applyDialog

        Try
            If TypeOf entryDialog Is IAppliable Then
                CType(entryDialog, IAppliable).ApplyToDialog = applyDialog
            End If
            DoDataExchange(True)

            If entryDialog.ShowDialog(_contentGrid.FindForm()) = DialogResult.OK Then
                DoDataExchange(False)
                If isListLevel Then
                    _model.ExportSourceLists(url) = _libSourceList
                Else
                    _model.ExportSourceItems(url) = _libSource
                End If

                For Each targetUrl As String In applyDialog.SelectedUrls
                    ApplyToEntry(targetUrl, isListLevel)
                Next

                If Not _view Is Nothing Then
                    _view.IsDirty = True
                End If
                Load()
            End If
        Finally
            applyDialog.Dispose()
            entryDialog.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Applies the edited settings to one library, or to one item; an item-level setting given a
    ''' library URL goes to every item of that library.
    ''' </summary>
    Private Sub ApplyToEntry(ByVal targetUrl As String, ByVal isListLevel As Boolean)
        Dim expSource As Object

        If isListLevel Then
            If _model.ExportSourceLists.ContainsKey(targetUrl) Then
                expSource = _model.ExportSourceLists(targetUrl)
                Apply(expSource)
                _model.ExportSourceLists(targetUrl) = expSource
            End If
        ElseIf _model.ExportSourceItems.ContainsKey(targetUrl) Then
            expSource = _model.ExportSourceItems(targetUrl)
            Apply(expSource)
            _model.ExportSourceItems(targetUrl) = expSource
        Else
            For Each entry As ExportSource In _model.ExportSources
                If String.Compare(entry.ListUrl, targetUrl, True) = 0 AndAlso _model.ExportSourceItems.ContainsKey(entry.SourceUrl) Then
                    expSource = _model.ExportSourceItems(entry.SourceUrl)
                    Apply(expSource)
                    _model.ExportSourceItems(entry.SourceUrl) = expSource
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' On the first opening of a library's "Columns" node, replaces its placeholder row with the
    ''' columns that the export would write: the selected ones from the model, or the library's
    ''' columns of that kind read from SharePoint. Missing columns are reported through
    ''' TrackMetadata.
    ''' </summary>
    Private Sub OnGridBeforeCollapse(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_BeforeCollapseEvent)
        Dim placeholderRow As Integer = e.row + 1
        Dim searchNode As MetadataColumnSearchNode
        Dim libSourceList As LibrarySourceList
        Dim libExportCtrl As LibraryExportController
        Dim columnList As MetadataColumnList
        Dim internalNames() As String
        Dim insertRow As Integer

        If e.state <> VSFlex7U.CollapsedSettings.flexOutlineExpanded OrElse placeholderRow >= _contentGrid.Rows Then Return
        If Not TypeOf _contentGrid.RowData(placeholderRow) Is MetadataColumnSearchNode Then Return

        searchNode = CType(_contentGrid.RowData(placeholderRow), MetadataColumnSearchNode)
        libSourceList = CType(_model.ExportSourceLists(searchNode.LibraryUrl), LibrarySourceList)
        columnList = New MetadataColumnList(ErrorLogger.ActiveErrorLogWriter, Me)
        libExportCtrl = New LibraryExportController(ErrorLogger.ActiveErrorLogWriter)
        libExportCtrl.SourceUrl = searchNode.LibraryUrl
        Cursor.Current = Cursors.WaitCursor
        Try
            If libExportCtrl.OpenSourceConnection() Then
                Try
                    If searchNode.MetadataColumns = MetadataColumnType.SpecificColumns Then
                        _selectedMetadataColumnsTable = libSourceList.SelectedMetadataColumns
                        If _selectedMetadataColumnsTable Is Nothing Then _selectedMetadataColumnsTable = New Hashtable
                        ReDim internalNames(_selectedMetadataColumnsTable.Count - 1)
                        _selectedMetadataColumnsTable.Keys.CopyTo(internalNames, 0)
                        columnList.GenerateMetadataColumnList(searchNode.MetadataColumns, libExportCtrl.SourceList.Fields, internalNames)
                    Else
                        columnList.GenerateMetadataColumnList(searchNode.MetadataColumns, libExportCtrl.SourceList.Fields)
                    End If
                Finally
                    libExportCtrl.CloseSourceConnection()
                End Try
            End If
        Catch ex As Exception
            MessageBox.Show("The following error occurred while retrieving metadata columns:" & vbCrLf & vbCrLf & ex.Message, "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            Cursor.Current = Cursors.Default
        End Try

        _contentGrid.RemoveItem(placeholderRow)
        insertRow = placeholderRow
        For Each column As MetadataColumn In columnList
            _contentGrid.AddItem(ControlChars.Tab & column.DisplayName & ControlChars.Tab & MetadataColumn.GetColumnTypeDescription(column.ColumnType), insertRow)
            insertRow += 1
        Next
        If insertRow = placeholderRow Then
            _contentGrid.AddItem(ControlChars.Tab & "No columns", insertRow)
        End If
    End Sub

End Class
