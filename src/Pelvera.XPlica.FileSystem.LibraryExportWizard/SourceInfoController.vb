' Drives the wizard page where the user picks what to export: list rows with their item rows
' beneath, plus an overwrite option. OnAdd hands the model's ExportSources to a SourceEntryDialog
' and, on OK, rebuilds the model's three collections from the dialog's list. OnRemove deletes a
' whole library or one item by sorting ExportSources and binary-searching it. Both mark the view
' dirty and reload the grid, and Save later moves the option box into the model and flags the
' navigator.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports AxVSFlex7U
Imports Microsoft.VisualC

Public Class SourceInfoController
    Inherits GridViewControllerBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Overrides ReadOnly Property OptionBoxText() As String
        Get
            ' The option text follows the export mode: it names files when physical files are
            ' exported, otherwise only the metadata file.
            If _model.ExportPhysicalFile Then
                Return "&Overwrite files if it already exists in the destination location"
            Else
                Return "&Overwrite metadata file if it already exists in the destination location"
            End If
        End Get
    End Property

    Public Overloads Overrides Function Initialize(ByVal contentGrid As AxVSFlex7U.AxVSFlexGrid) As Object
        MyBase.Initialize(contentGrid)

        ' Item level lists each selected item under its library; the option box starts from the
        ' model's overwrite setting.
        LoadStyle = LoadStyleType.LoadListItemLevel
        _contentGrid.Cols = 2

        _contentGrid.AddItem("Source URL" & vbTab & "Items to export")

        _contentGrid.FixedRows = 1

        OptionBox = _model.OverwriteExisting
    End Function

    Public Overloads Overrides Function GetExportSource(ByVal expSource As Object) As String
        If Not expSource Is Nothing Then
            If TypeOf expSource Is LibrarySourceList Then
                Dim srcList As LibrarySourceList = CType(expSource, LibrarySourceList)

                Return srcList.LibraryUrl
            ElseIf TypeOf expSource Is LibrarySourceListItem Then
                Dim srcListItem As LibrarySourceListItem = CType(expSource, LibrarySourceListItem)
                Dim itemName As String

                ' Equal lengths mean the item is the library itself, shown as "All files and
                ' folders". Otherwise the tail after the library URL is shown: a 10-character
                ' library URL and a 16-character source URL give the last 6 characters.
                If srcListItem.LibraryUrl.Length = srcListItem.SourceUrl.Length Then
                    itemName = "All files and folders"
                Else
                    itemName = srcListItem.SourceUrl.Substring(srcListItem.LibraryUrl.Length)
                End If

                Return itemName
            End If
        End If

        Return String.Empty
    End Function

    Public Overloads Overrides Function Save() As Boolean
        ' Only a dirty page writes back, and it only ever sets the navigator flag to True, unlike
        ' the base Save, which can reset it.
        If _view.IsDirty Then
            _model.OverwriteExisting = OptionBox

            _view.Navigator.IsDirty = True
            _view.IsDirty = False
        End If

        Return True
    End Function


    ''' <summary>
    ''' Unlike the base, this page adds and removes entries but never edits them, and it shows the
    ''' option box.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property CanAdd() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property CanEdit() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property CanRemove() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overloads Overrides ReadOnly Property SupportsOption() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Opens the source browser on the current entries. On OK the model follows its list:
    ''' entries taken out lose their settings, kept ones keep theirs, and new ones get the
    ''' defaults (latest version only; all columns to a CSV file in a folder named after the
    ''' library).
    ''' </summary>
    Public Overloads Overrides Sub OnAdd(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sourceDialog As New Dialogs.SourceEntryDialog
        ' Both tables are keyed by URL: lists by list URL, items by source URL.
        Dim lists As New Hashtable
        Dim items As New Hashtable

        Try
            sourceDialog.ExportSourceEntryList = _model.ExportSources
            If sourceDialog.ShowDialog(_contentGrid.FindForm()) = DialogResult.OK Then
                For Each entry As ExportSource In sourceDialog.ExportSourceEntryList
                    ' Several entries can share a list URL; the ContainsKey check keeps
                    ' Hashtable.Add from throwing on the second one.
                    If Not lists.ContainsKey(entry.ListUrl) Then
                        ' Existing settings are reused, so a list kept in the dialog does not lose
                        ' its earlier edits.
                        If _model.ExportSourceLists.ContainsKey(entry.ListUrl) Then
                            lists.Add(entry.ListUrl, _model.ExportSourceLists(entry.ListUrl))
                        Else
                            Dim srcList As New LibrarySourceList
                            srcList.LibraryUrl = entry.ListUrl
                            srcList.MetadataFileType = MetadataFileType.CSV
                            srcList.MetadataColumnType = MetadataColumnType.AllColumns
                            srcList.DestinationPath = ""
                            srcList.CreateParentFolder = True
                            lists.Add(entry.ListUrl, srcList)
                        End If
                    End If
                    If _model.ExportSourceItems.ContainsKey(entry.SourceUrl) Then
                        ' Indexer assignment replaces a duplicate source URL rather than throwing.
                        items(entry.SourceUrl) = _model.ExportSourceItems(entry.SourceUrl)
                    Else
                        Dim srcListItem As New LibrarySourceListItem
                        srcListItem.LibraryUrl = entry.ListUrl
                        srcListItem.SourceUrl = entry.SourceUrl
                        srcListItem.VersionType = ExportVersionType.LatestVersion
                        srcListItem.VersionFolderName = ""
                        items(entry.SourceUrl) = srcListItem
                    End If
                Next

                ' Rebuilding happens only after the loop, so an exception while collecting leaves
                ' the model unchanged.
                _model.ExportSources.Clear()
                _model.ExportSources.AddRange(sourceDialog.ExportSourceEntryList)
                _model.ExportSourceLists.Clear()
                For Each list As DictionaryEntry In lists
                    _model.ExportSourceLists.Add(list.Key, list.Value)
                Next
                _model.ExportSourceItems.Clear()
                For Each item As DictionaryEntry In items
                    _model.ExportSourceItems.Add(item.Key, item.Value)
                Next

                _view.IsDirty = True
                ' Reloads the grid from the rebuilt model.
                Load()
            End If
        Finally
            ' Runs even when the dialog or the rebuild throws, so the dialog is always disposed.
            sourceDialog.Dispose()
        End Try
    End Sub

    Public Overloads Overrides Sub OnRemove(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim selRow As Integer = _contentGrid.Row

        Dim index As Integer

        ' Header rows sit above FixedRows, so selecting one does nothing; the confirmation
        ' defaults to No.
        If selRow >= _contentGrid.FixedRows Then
            If MessageBox.Show("Are you sure you want to remove?", "Select items", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                ' Marked dirty on Yes, even if the search below finds nothing to remove.
                _view.IsDirty = True

                ' Subtotal rows are library rows; their RowData holds the library URL, while item
                ' rows hold source URLs.
                If _contentGrid.IsSubtotal(selRow) Then
                    Dim libraryUrl As String = CType(_contentGrid.RowData(selRow), String)
                    Dim listSource As New ExportSource(libraryUrl, "")
                    Dim comparer As System.Collections.IComparer
                    Dim tempSource As ExportSource

                    comparer = New ExportSourceListSorter()
                    ' BinarySearch needs the list sorted with the same comparer it searches with.
                    ' The loop removes one match per pass and searches again until BinarySearch
                    ' returns a negative index.
                    _model.ExportSources.Sort(comparer)

                    ' Iterate the ExportSources collection and remove all the source items of selected library
                    Do
                        index = _model.ExportSources.BinarySearch(listSource, comparer)
                        If index >= 0 Then
                            tempSource = CType(_model.ExportSources(index), ExportSource)
                            _model.ExportSources.RemoveAt(index)
                            _model.ExportSourceItems.Remove(tempSource.SourceUrl)
                        End If
                    Loop While index >= 0

                    ' Remove the library source entry from ExportSourceLists hashtable
                    _model.ExportSourceLists.Remove(libraryUrl)

                    ' A full reload, since many rows may have changed at once.
                    Load()
                Else
                    Dim srcUrl As String = CType(_contentGrid.RowData(selRow), String)
                    Dim itemSource As ExportSource = New ExportSource("", srcUrl)
                    Dim comparer As System.Collections.IComparer
                    Dim tempSource As ExportSource

                    ' Sorted again with the item comparer, because the list comparer may have set
                    ' the current order.
                    comparer = New ExportSourceSorter()
                    _model.ExportSources.Sort(comparer)

                    index = _model.ExportSources.BinarySearch(itemSource, comparer)
                    If index >= 0 Then
                        tempSource = CType(_model.ExportSources(index), ExportSource)
                        _model.ExportSources.RemoveAt(index)
                        _model.ExportSourceItems.Remove(tempSource.SourceUrl)

                        ' Only this grid row goes; the rest stays unless the library is now empty
                        ' and Load rebuilds the grid.
                        _contentGrid.RemoveItem(selRow)

                        ' Check the ExportSources collection for any child items under the selected library.
                        ' If no child items exist, the library is removed and the grid is reloaded.
                        comparer = New ExportSourceListSorter()
                        _model.ExportSources.Sort(comparer)
                        ' A negative result means no entry for that list URL remains, so the
                        ' library entry itself is removed.
                        If _model.ExportSources.BinarySearch(New ExportSource(tempSource.ListUrl, ""), comparer) < 0 Then
                            _model.ExportSourceLists.Remove(tempSource.ListUrl)

                            Load()
                        End If
                    End If
                End If

            End If
        End If
    End Sub

End Class
