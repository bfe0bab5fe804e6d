Imports Pelvera.XPlica.FileSystem.Exporting

Partial Public Class TaskRunner

    ''' <summary>
    ''' Exports the task's items library by library, in the order of their indexes, with one
    ''' LibraryExportController set up from each library's and item's settings. The controller's
    ''' events feed the CSV logs and the counters; after each item its outcome is stored in
    ''' ListItemProcessCountLog. Cancellation and the evaluation limit stop the run; an item that
    ''' could not be exported makes the run Failed, and the run goes on with the next item.
    ''' </summary>
    Private Function Run() As RunTaskResult
        ' The libraries are copied out of ExportSourceLists into an ArrayList so that they can be
        ' sorted.
        Dim libraryList As New ArrayList
        Dim itemList As ArrayList
        Dim selectedNames() As String
        Dim itemResult As ExportResult
        Dim result As RunTaskResult = RunTaskResult.Success

        For Each entry As LibrarySourceList In Model.ExportSourceLists.Values
            libraryList.Add(entry)
        Next
        libraryList.Sort(New LibraryIndexComparer)
        LibrarySourceCount = libraryList.Count
        ' With no libraries, the method returns before the controller is created, so the Finally
        ' block does not run and "Export finished" is not sent.
        If LibrarySourceCount = 0 Then
            _eventSource.OnTaskRunnerStatusUpdate("No items to export", "", "", 100, 100)
            Return RunTaskResult.Success
        End If
        ' Each library gets an equal share of the overall progress. With 4 libraries this is 25,
        ' and the UI handlers add 25 for each finished library.
        OverallProgressIndex = 100 / LibrarySourceCount
        LibrarySourceIndex = 0

        ' One controller serves every library and item. The settings below are assigned to it
        ' again for each library before its items run.
        libExportController = New LibraryExportController(errorLogWriter)
        Try
            For Each library As LibrarySourceList In libraryList
                ' CancelTask sets _bCancelTask. It is checked here before each library and again
                ' before each item.
                If _bCancelTask Then Exit For
                LibSourceList = library

                libExportController.ExportPath = LibSourceList.DestinationPath
                libExportController.CreateParentFolder = LibSourceList.CreateParentFolder
                ' IIf returns Object, which is converted back to the FolderStructureType property.
                libExportController.FolderStructure = IIf(LibSourceList.FlatStructure, FolderStructureType.Flat, FolderStructureType.Exact)
                libExportController.OverwriteExisting = Model.OverwriteExisting
                libExportController.ExportPhysicalFile = Model.ExportPhysicalFile
                libExportController.CreateMetadataFile = Model.CreateMetadataFile
                libExportController.MetadataFileFormat = LibSourceList.MetadataFileType
                libExportController.MetadataColumns = LibSourceList.MetadataColumnType
                If LibSourceList.MetadataColumnType = MetadataColumnType.SpecificColumns AndAlso Not LibSourceList.SelectedMetadataColumns Is Nothing Then
                    ' The array is sized to the column count. For 3 selected columns, ReDim (2)
                    ' gives 3 slots, and the dictionary keys fill them from index 0.
                    ReDim selectedNames(LibSourceList.SelectedMetadataColumns.Count - 1)
                    LibSourceList.SelectedMetadataColumns.Keys.CopyTo(selectedNames, 0)
                    libExportController.SelectedInternalNames = selectedNames
                End If
                ' Synchronization is switched on only when physical files are exported.
                libExportController.EnableSynchronize = Model.ExportPhysicalFile AndAlso LibSourceList.EnableSynchronize
                libExportController.SynchronizeCreatedDate = LibSourceList.SynchronizeCreatedDate
                libExportController.SynchronizeModifiedDate = LibSourceList.SynchronizeModifiedDate

                itemList = New ArrayList
                ' Only this library's items are collected. LibraryIndexComparer then orders them
                ' by SourceIndex.
                For Each item As LibrarySourceListItem In Model.ExportSourceItems.Values
                    If item.LibraryIndex = LibSourceList.LibraryIndex Then
                        itemList.Add(item)
                    End If
                Next
                itemList.Sort(New LibraryIndexComparer)

                For Each item As LibrarySourceListItem In itemList
                    If _bCancelTask Then Exit For
                    LibSourceListItem = item

                    ' The counters and result are reset, so this item's count row starts from
                    ' zero. The Track and MetadataTrack handlers raise _nTotalErrors, which the
                    ' check after Export reads.
                    ClearTrackEntries()
                    libExportController.SourceUrl = LibSourceListItem.SourceUrl
                    libExportController.ExportVersion = LibSourceListItem.VersionType
                    libExportController.ExportVersionIDStartingFrom = LibSourceListItem.StartingVersionID
                    libExportController.ExportVersionIDEndingTo = LibSourceListItem.EndingVersionID
                    If Not LibSourceListItem.VersionFolderName Is Nothing AndAlso LibSourceListItem.VersionFolderName.Length > 0 Then
                        libExportController.VersionFolderName = LibSourceListItem.VersionFolderName
                    End If

                    itemResult = libExportController.Export()

                    ' The item's row keeps its counts; its result and remarks replace the
                    ' "Terminated abnormally" that every tracked event writes.
                    If itemResult = ExportResult.Complete AndAlso _nTotalErrors > 0 Then
                        itemResult = ExportResult.Incomplete
                    End If
                    _nExportResult = itemResult
                    Select Case itemResult
                        Case ExportResult.Complete
                            _strRemarks = "Completed"
                        Case ExportResult.Incomplete
                            _strRemarks = "Completed with errors"
                        Case ExportResult.InCompleteByCancellation
                            _strRemarks = "Cancelled by user"
                        Case ExportResult.InCompleteByEvalLimit
                            _strRemarks = "Evaluation limit reached"
                        Case Else
                            ' Any other result, CouldntContinue included, takes the controller's
                            ' own remarks, or the fixed text when those are empty.
                            _strRemarks = IIf(libExportController.Remarks Is Nothing OrElse libExportController.Remarks.Length = 0, "Could not continue the export", libExportController.Remarks)
                    End Select
                    ' A Track event has already added this item's row, so this call rewrites it
                    ' with the final result. If no Track event fired, this call adds the row.
                    TrackListItemProcessCount()

                    Select Case itemResult
                        ' Cancellation does not leave the loop here. The _bCancelTask checks at
                        ' the loop heads end the run.
                        Case ExportResult.InCompleteByCancellation
                            result = RunTaskResult.Cancelled
                        Case ExportResult.InCompleteByEvalLimit
                            result = RunTaskResult.EvalLimitReached
                            Exit For
                        Case ExportResult.CouldntContinue
                            ' Failed replaces only Success. An earlier Cancelled or
                            ' EvalLimitReached is kept.
                            If result = RunTaskResult.Success Then result = RunTaskResult.Failed
                    End Select
                Next

                ' This leaves the library loop as well, after the item loop's Exit For.
                ' LibrarySourceIndex is then left unincremented.
                If result = RunTaskResult.EvalLimitReached Then Exit For
                ' The index grows only after a library's items are done, which keeps the overall
                ' progress formula in step.
                LibrarySourceIndex += 1
            Next
        Catch ex As Exception
            errorLogWriter.WriteToLog("TaskRunner", "Run", ex)
            result = RunTaskResult.Failed
        Finally
            ' This runs after an exception too. The connection lock is cleared before the source
            ' connection is closed.
            libExportController.LockConnection = False
            libExportController.CloseSourceConnection()
        End Try

        ' A cancel request overrides every other result, Failed and EvalLimitReached included.
        If _bCancelTask Then
            result = RunTaskResult.Cancelled
        End If
        _eventSource.OnTaskRunnerStatusUpdate("Export finished", "", "", 100, 100)
        Return result
    End Function

    ''' <summary>
    ''' Orders libraries by LibraryIndex, and items by SourceIndex.
    ''' </summary>
    Private Class LibraryIndexComparer
        Implements IComparer

        Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            ' Only x is type-checked, so both arguments must be the same type. Items compare by
            ' SourceIndex, so 3 against 5 gives a negative value and 3 sorts first.
            If TypeOf x Is LibrarySourceListItem Then
                Return CType(x, LibrarySourceListItem).SourceIndex.CompareTo(CType(y, LibrarySourceListItem).SourceIndex)
            End If
            Return CType(x, LibrarySourceList).LibraryIndex.CompareTo(CType(y, LibrarySourceList).LibraryIndex)
        End Function
    End Class

End Class
