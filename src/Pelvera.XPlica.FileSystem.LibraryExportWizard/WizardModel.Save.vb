Imports Pelvera.Application.Text
Imports Pelvera.Application.Data
Imports Pelvera.XPlica.FileSystem.Exporting

Partial Public Class WizardModel

#Region " Methods "

    ''' <summary>
    ''' The reverse of LoadExportSources: writes the Tasks row (added on the first save, later
    ''' saves change only Last Modified), the task flags, the schedule and every source of
    ''' ExportTaskName, replacing the rows stored before. Libraries are numbered from 1 in URL
    ''' order and items from 1 in source URL order within their library; the numbers are written
    ''' back into ExportSourceLists and ExportSourceItems. Errors go back to the caller.
    ''' </summary>
    Public Sub SaveExportSources()
        Dim adoCnGlobalSettings As AdoConnection
        Dim adoRsTasks As AdoRecordset
        Dim adoRsLibrarySourceLists As AdoRecordset
        Dim adoRsLibrarySourceItems As AdoRecordset
        Dim adoRsMetadataColumns As AdoRecordset
        Dim libSourceList As LibrarySourceList
        Dim libSourceListItem As LibrarySourceListItem
        ' The keys are copied into a separate list, so they can be sorted and ExportSourceLists
        ' can be written back to while the loop runs over the copy.
        Dim libraryUrls As New ArrayList(ExportSourceLists.Keys)
        Dim sourceUrls As ArrayList
        Dim libraryIndex As Integer
        Dim sourceIndex As Integer
        ' One timestamp is taken for the whole save, so on a first save Created On and Last
        ' Modified hold the same value.
        Dim savedOn As Date = Now

        Try
            adoCnGlobalSettings = New AdoConnection(databaseFullPath)

            ' If Open returns False, nothing is written and no error is raised, but the Finally
            ' block still runs.
            If adoCnGlobalSettings.Open Then
                adoRsTasks = New AdoRecordset(adoCnGlobalSettings)
                adoRsTasks.Open("Select * From Tasks")
                adoRsTasks.Filter = "[Task Name] = " & Quotes(ExportTaskName)
                ' EOF after filtering means no row exists for this task name. Only then are the
                ' fixed fields (name, creation time, type) set, so later saves keep the original
                ' Created On.
                If adoRsTasks.EOF Then
                    adoRsTasks.AddNew()
                    adoRsTasks.Fields("Task Name") = ExportTaskName
                    adoRsTasks.Fields("Created On") = savedOn
                    adoRsTasks.Fields("Task Type") = Convert.ToByte(TaskType.FileSystem)
                End If
                adoRsTasks.Fields("Last Modified") = savedOn
                adoRsTasks.Update()
                adoRsTasks.Close()

                ClearExportSources(adoCnGlobalSettings)
                ' The flags row is deleted and then inserted, so the task ends up with exactly one
                ' row of flags, however many saves came before.
                adoCnGlobalSettings.Execute("Delete From ExportSources_ToFileSystem Where [Task Name] = @p0", ExportTaskName)
                adoCnGlobalSettings.Execute("Insert Into ExportSources_ToFileSystem ([Task Name], [Export Physical File], [Overwrite Existing], [Create Metadata File]) Values (@p0, @p1, @p2, @p3)", ExportTaskName, ExportPhysicalFile, OverwriteExisting, CreateMetadataFile)

                ' The schedule is saved under the same name and type as the task row, so it has to
                ' be stamped here before SaveScheduleSettings runs.
                ScheduleSettings.ScheduleTaskName = ExportTaskName
                ScheduleSettings.ScheduleTaskType = TaskType.FileSystem
                ScheduleSettings.SaveScheduleSettings()

                Try
                    ' Empty recordsets that carry the tables' columns, ready for AddNew.
                    adoRsLibrarySourceLists = New AdoRecordset(adoCnGlobalSettings)
                    adoRsLibrarySourceLists.Open("Select * From LibrarySourceLists_ToFileSystem Where 1 = 0")
                    adoRsLibrarySourceItems = New AdoRecordset(adoCnGlobalSettings)
                    adoRsLibrarySourceItems.Open("Select * From LibrarySourceItems_ToFileSystem Where 1 = 0")
                    adoRsMetadataColumns = New AdoRecordset(adoCnGlobalSettings)
                    adoRsMetadataColumns.Open("Select * From MetadataColumns_ToFileSystem Where 1 = 0")

                    ' The sort ignores case. For example, keys "b/Docs" and "A/Lib" give A/Lib
                    ' index 1 and b/Docs index 2.
                    libraryUrls.Sort(New CaseInsensitiveComparer)
                    libraryIndex = 0
                    For Each libraryUrl As String In libraryUrls
                        libraryIndex += 1
                        libSourceList = CType(ExportSourceLists(libraryUrl), LibrarySourceList)
                        libSourceList.LibraryIndex = libraryIndex
                        ExportSourceLists(libraryUrl) = libSourceList
                        AddLibrarySourceList(adoRsLibrarySourceLists, adoRsMetadataColumns, libraryIndex, libSourceList)

                        sourceUrls = New ArrayList
                        For Each entry As ExportSource In ExportSources
                            ' A source is numbered only if its ListUrl matches this library,
                            ' ignoring case, and ExportSourceItems has an entry for its SourceUrl.
                            ' Other sources get no item row.
                            If String.Compare(entry.ListUrl, libraryUrl, True) = 0 AndAlso ExportSourceItems.ContainsKey(entry.SourceUrl) Then
                                sourceUrls.Add(entry.SourceUrl)
                            End If
                        Next
                        sourceUrls.Sort(New CaseInsensitiveComparer)

                        ' sourceIndex restarts at 1 for each library, so an item is identified by
                        ' the pair of library index and source index.
                        sourceIndex = 0
                        For Each sourceUrl As String In sourceUrls
                            sourceIndex += 1
                            libSourceListItem = CType(ExportSourceItems(sourceUrl), LibrarySourceListItem)
                            libSourceListItem.LibraryIndex = libraryIndex
                            libSourceListItem.SourceIndex = sourceIndex
                            ' The item is stored back under its URL, so the in-memory collection
                            ' carries the same numbers that were written to the table.
                            ExportSourceItems(sourceUrl) = libSourceListItem
                            AddLibrarySourceListItem(adoRsLibrarySourceItems, libraryIndex, sourceIndex, libSourceListItem)
                        Next
                    Next
                Finally
                    ' A recordset is still Nothing if an earlier Open threw, so the checks let
                    ' cleanup close only the recordsets that were actually opened.
                    For Each adoRs As AdoRecordset In New AdoRecordset() {adoRsLibrarySourceLists, adoRsLibrarySourceItems, adoRsMetadataColumns}
                        If Not adoRs Is Nothing AndAlso adoRs.IsRecordsetStateOpened Then
                            adoRs.Close()
                        End If
                    Next
                End Try
            End If
        Finally
            ' There is no Catch, so any error still reaches the caller after the connection is
            ' closed.
            If Not adoCnGlobalSettings Is Nothing Then
                If adoCnGlobalSettings.IsConnectionStateOpened Then
                    adoCnGlobalSettings.Close()
                End If
                adoCnGlobalSettings = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes one row per selected column of the library: internal name and display name, as
    ''' FetchSelectedMetadataColumns reads them back. The library row must exist first.
    ''' </summary>
    Private Sub AddSelectedMetadataColumns(ByVal adoRsMetadataColumns As AdoRecordset, ByVal libraryIndex As Integer, ByVal libSourceList As LibrarySourceList)
        ' Nothing is written when the recordset is not open or the library has no selected-column
        ' collection. An empty collection adds no rows either.
        If Not adoRsMetadataColumns Is Nothing AndAlso adoRsMetadataColumns.IsRecordsetStateOpened AndAlso Not libSourceList.SelectedMetadataColumns Is Nothing Then
            For Each column As DictionaryEntry In libSourceList.SelectedMetadataColumns
                adoRsMetadataColumns.AddNew()
                adoRsMetadataColumns.Fields("Task Name") = ExportTaskName
                adoRsMetadataColumns.Fields("Library Index") = libraryIndex
                adoRsMetadataColumns.Fields("Internal Name") = CStr(column.Key)
                adoRsMetadataColumns.Fields("Display Name") = CStr(column.Value)
                adoRsMetadataColumns.Update()
            Next
        End If
    End Sub

#End Region

End Class
