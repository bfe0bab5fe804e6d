Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Logging

Namespace Dialogs
    Partial Public Class MetadataEntryDialog

        ''' <summary>
        ''' Fills the column list with every column of the library at SourceUrl, read from
        ''' SharePoint, and ticks the selected ones when the column type is SpecificColumns. A
        ''' library that cannot be reached leaves the list empty and says why. Called from the
        ''' status dialog's worker thread, it runs on this dialog's own thread.
        ''' </summary>
        Private Sub LoadMetadataColumnList()
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(AddressOf LoadMetadataColumnList))
                Return
            End If

            Dim libExportCtrl As New LibraryExportController(ErrorLogger.ActiveErrorLogWriter)
            Dim columnList As New MetadataColumnList(ErrorLogger.ActiveErrorLogWriter, _tracker)
            Dim index As Integer

            CalledByLoadMetadataColumnList = True
            Try
                lstMetadataColumns.Items.Clear()
                libExportCtrl.SourceUrl = SourceUrl
                If libExportCtrl.OpenSourceConnection() Then
                    Try
                        columnList.GenerateMetadataColumnList(Exporting.MetadataColumnType.AllColumns, libExportCtrl.SourceList.Fields)
                    Finally
                        libExportCtrl.CloseSourceConnection()
                    End Try
                    For Each metadataColumn As MetadataColumn In columnList
                        index = lstMetadataColumns.Items.Add(metadataColumn)
                        If _metadataColumnType = Exporting.MetadataColumnType.SpecificColumns AndAlso Not _selectedColumns Is Nothing Then
                            lstMetadataColumns.SetItemChecked(index, _selectedColumns.ContainsKey(metadataColumn.InternalName))
                        End If
                    Next
                    IsMetadataColumnLoaded = True
                Else
                    MessageBox.Show("No library is found at '" & SourceUrl & "'", "Specify metadata options", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("MetadataEntryDialog", "LoadMetadataColumnList", ex.Message)
                MessageBox.Show("The following error occurred while retrieving metadata columns:" & vbCrLf & vbCrLf & ex.Message, "Specify metadata options", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                CalledByLoadMetadataColumnList = False
            End Try
        End Sub

    End Class
End Namespace
