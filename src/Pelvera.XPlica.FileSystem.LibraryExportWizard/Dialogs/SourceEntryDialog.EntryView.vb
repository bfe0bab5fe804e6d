Imports Pelvera.SharePoint.Browsing
Imports Pelvera.Application.Logging

Namespace Dialogs
    Partial Public Class SourceEntryDialog

        ''' <summary>
        ''' Rebuilds the grid from ExportSourceEntryList: one subtotal row per library in URL order
        ''' (RowData holds the library URL) with its entries below (RowData holds the source URL),
        ''' which RemoveEntryFromView relies on.
        ''' </summary>
        Private Sub LoadEntryView()
            Dim libraries As New SortedList(New CaseInsensitiveComparer)
            Dim sources As ArrayList

            For Each entry As ExportSource In ExportSourceEntryList
                If Not libraries.ContainsKey(entry.ListUrl) Then
                    libraries.Add(entry.ListUrl, New ArrayList)
                End If
                CType(libraries(entry.ListUrl), ArrayList).Add(entry.SourceUrl)
            Next

            Grid.OnBeginGridLoad(Me.EntryView)
            Try
                Me.EntryView.Rows = Me.EntryView.FixedRows
                For Each library As DictionaryEntry In libraries
                    Dim libraryUrl As String = CStr(library.Key)
                    Grid.AddSubtotaledItem(Me.EntryView, libraryUrl, False, False)
                    Me.EntryView.RowData(Me.EntryView.Rows - 1) = libraryUrl

                    sources = CType(library.Value, ArrayList)
                    sources.Sort(New CaseInsensitiveComparer)
                    For Each sourceUrl As String In sources
                        If sourceUrl.Length <= libraryUrl.Length Then
                            Me.EntryView.AddItem(vbTab & "All files and folders")
                        Else
                            Me.EntryView.AddItem(vbTab & sourceUrl.Substring(libraryUrl.Length))
                        End If
                        Me.EntryView.RowData(Me.EntryView.Rows - 1) = sourceUrl
                    Next
                Next
            Finally
                Grid.OnEndGridLoad(Me.EntryView, True)
            End Try
            EnableRemoveButton(True)
        End Sub

        ''' <summary>
        ''' Runs inside the status updater's progress window: adds the files and folders selected in
        ''' the list view as entries of the library of the tree selection, until all are added, the
        ''' user cancels, or the user keeps a whole-library entry.
        ''' </summary>
        Private Sub processStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs)
            Dim selectedNodes As New ArrayList
            Dim libraryUrl As String
            Dim batchEntryIndex As Integer = 0
            Dim count As Integer = 0

            bCancelProcess = False
            Try
                If currentList Is Nothing Then Exit Sub
                libraryUrl = currentList.ParentWeb.Url & "/" & currentList.RootFolder.Url
                For Each item As ListViewItem In ContentView.SelectedItems
                    If TypeOf item.Tag Is SPTreeNode Then
                        selectedNodes.Add(item.Tag)
                    End If
                Next

                For Each node As SPTreeNode In selectedNodes
                    If bCancelProcess Then Exit For
                    processStatusUpdater.OnProcessStatusUpdate("Adding " & node.Url, CInt(count * 100 / selectedNodes.Count))
                    Select Case AddBatchEntry(libraryUrl, node.Url, batchEntryIndex)
                        Case 1
                            batchEntryIndex += 1
                        Case -2
                            Exit For
                    End Select
                    count += 1
                Next
                ExportSourceEntryList.Sort(New ExportSourceSorter)
                processStatusUpdater.OnProcessStatusUpdate("Done", 100)
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("SourceEntryDialog", "processStatusUpdater_ProcessStart", ex.Message)
            End Try
        End Sub

    End Class
End Namespace
