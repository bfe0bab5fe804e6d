' Drives the wizard page for per-library metadata-file and file-date options. Two model flags,
' CreateMetadataFile and ExportPhysicalFile, choose both the grid columns in Initialize and the
' matching tab-separated text in GetExportSource, so the two methods must change together. OnEdit
' checks that the selected library can be reached, then opens a MetadataEntryDialog with this
' controller as its column tracker. DoDataExchange moves values between that dialog and
' _libSourceList, and Apply copies them onto other list entries.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica.FileSystem

Public Class MetadataInfoController
    Inherits GridViewControllerBase

    Private metadataFileDialog As Dialogs.MetadataEntryDialog

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Overrides Function Initialize(ByVal contentGrid As AxVSFlex7U.AxVSFlexGrid) As Object
        MyBase.Initialize(contentGrid)

        ' The column count must match the fields GetExportSource returns for the same flags: 4
        ' with both flags, 3 with only the metadata file, 2 otherwise. Metadata layouts also add
        ' IncludeListColumns to the load style (1 Or 4 = 5).
        If _model.CreateMetadataFile And _model.ExportPhysicalFile Then
            LoadStyle = LoadStyleType.LoadListLevel Or LoadStyleType.IncludeListColumns

            _contentGrid.Cols = 4

            _contentGrid.AddItem("Source URL" & vbTab & "Columns to export" & vbTab & "Metadata File Format" & vbTab & "File System Date Settings")

            _contentGrid.FixedRows = 1
        ElseIf _model.CreateMetadataFile Then
            LoadStyle = LoadStyleType.LoadListLevel Or LoadStyleType.IncludeListColumns

            _contentGrid.Cols = 3

            _contentGrid.AddItem("Source URL" & vbTab & "Columns to export" & vbTab & "Metadata File Format")

            _contentGrid.FixedRows = 1
        Else
            LoadStyle = LoadStyleType.LoadListLevel

            _contentGrid.Cols = 2

            _contentGrid.AddItem("Source URL" & vbTab & "File System Date Settings")

            _contentGrid.FixedRows = 1
        End If
    End Function

    Public Overloads Overrides Function GetExportSource(ByVal expSource As Object) As String
        If Not expSource Is Nothing Then
            If TypeOf expSource Is LibrarySourceList Then
                Dim srcList As LibrarySourceList = CType(expSource, LibrarySourceList)

                Dim srcUrl As String = srcList.LibraryUrl

                Dim dtDateSettings As String
                ' Date text is filled only for physical-file export, otherwise it is empty. Both
                ' sync flags give the combined text, one flag gives its own text, and neither
                ' gives "None".
                If _model.ExportPhysicalFile Then
                    If srcList.SynchronizeCreatedDate And srcList.SynchronizeModifiedDate Then
                        dtDateSettings = "Retain original file created and last modified date"
                    ElseIf srcList.SynchronizeCreatedDate Then
                        dtDateSettings = "Retain original file created date"
                    ElseIf srcList.SynchronizeModifiedDate Then
                        dtDateSettings = "Retain original file last modified date"
                    Else
                        dtDateSettings = "None"
                    End If
                Else
                    dtDateSettings = ""
                End If

                Dim metadataColumnsType As String
                Dim metadataFileType As String

                ' Both labels are set only when a metadata file is made, and they appear only in
                ' the layouts that include those columns.
                If _model.CreateMetadataFile Then
                    Select Case srcList.MetadataFileType
                        Case Exporting.MetadataFileType.Csv
                            metadataFileType = "CSV (Comma delimited)"
                        Case Exporting.MetadataFileType.Mdb
                            metadataFileType = "MDB (Microsoft Access)"
                        Case Exporting.MetadataFileType.Xls
                            metadataFileType = "XLS (Microsoft Excel)"
                    End Select

                    Select Case srcList.MetadataColumnType
                        Case Exporting.MetadataColumnType.AllColumns
                            metadataColumnsType = "All Columns"
                        Case Exporting.MetadataColumnType.SystemColumns
                            metadataColumnsType = "System Columns"
                        Case Exporting.MetadataColumnType.CustomColumns
                            metadataColumnsType = "Custom Columns"
                        Case Exporting.MetadataColumnType.SpecificColumns
                            metadataColumnsType = "Selected Columns"
                    End Select
                End If

                ' Branches mirror Initialize, so each row has as many tab-separated fields as the
                ' grid has columns.
                If _model.CreateMetadataFile And _model.ExportPhysicalFile Then
                    Return srcUrl & vbTab & metadataColumnsType & vbTab & metadataFileType & vbTab & dtDateSettings
                ElseIf _model.CreateMetadataFile Then
                    Return srcUrl & vbTab & metadataColumnsType & vbTab & metadataFileType
                Else
                    Return srcUrl & vbTab & dtDateSettings
                End If
            ElseIf TypeOf expSource Is LibrarySourceListItem Then
                Dim srcListItem As LibrarySourceListItem = CType(expSource, LibrarySourceListItem)

                ' Item rows show the tail of SourceUrl after the library URL; a source URL equal
                ' to the library URL gives an empty string.
                Dim itemName As String = srcListItem.SourceUrl.Substring(srcListItem.LibraryUrl.Length)

                Return itemName
            End If
        End If

        Return String.Empty
    End Function

    Public Overloads Overrides Sub Apply(ByRef expSource As Object)

        If Not (expSource Is Nothing) AndAlso (TypeOf expSource Is LibrarySourceList) Then
            ' The unboxed copy is changed and written back through the ByRef parameter, because
            ' changing the copy alone would not reach the caller.
            Dim tempSrcList As LibrarySourceList = CType(expSource, LibrarySourceList)
            tempSrcList.MetadataFileType = _libSourceList.MetadataFileType
            tempSrcList.MetadataColumnType = _libSourceList.MetadataColumnType
            ' The column table moves only for SpecificColumns, and other types keep the target's
            ' own table. A copied table is the same Hashtable instance, shared by both entries.
            If tempSrcList.MetadataColumnType = Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType.SpecificColumns Then
                tempSrcList.SelectedMetadataColumns = _libSourceList.SelectedMetadataColumns
            End If
            tempSrcList.EnableSynchronize = _libSourceList.EnableSynchronize
            tempSrcList.SynchronizeCreatedDate = _libSourceList.SynchronizeCreatedDate
            tempSrcList.SynchronizeModifiedDate = _libSourceList.SynchronizeModifiedDate

            expSource = tempSrcList
        End If

    End Sub

    ''' <summary>
    ''' When toDialog is True, the cached entry is pushed into the dialog; when False, the dialog
    ''' values are read back. The dialog must already have been created by OnEdit.
    ''' </summary>
    Public Overloads Overrides Sub DoDataExchange(ByVal toDialog As Boolean)
        If toDialog Then
            metadataFileDialog.SourceUrl = _libSourceList.LibraryUrl
            metadataFileDialog.MetadataFileType = _libSourceList.MetadataFileType
            metadataFileDialog.MetadataColumnType = _libSourceList.MetadataColumnType
            If _libSourceList.MetadataColumnType = Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType.SpecificColumns Then
                metadataFileDialog.SelectedColumns = _libSourceList.SelectedMetadataColumns
            End If
            metadataFileDialog.chkSynchronizeCreated.Checked = _libSourceList.SynchronizeCreatedDate
            metadataFileDialog.chkSynchronizeModified.Checked = _libSourceList.SynchronizeModifiedDate
        Else
            _libSourceList.MetadataFileType = metadataFileDialog.MetadataFileType
            _libSourceList.MetadataColumnType = metadataFileDialog.MetadataColumnType
            If _libSourceList.MetadataColumnType = Pelvera.XPlica.FileSystem.Exporting.MetadataColumnType.SpecificColumns Then
                _libSourceList.SelectedMetadataColumns = metadataFileDialog.SelectedColumns
            End If
            _libSourceList.SynchronizeCreatedDate = metadataFileDialog.chkSynchronizeCreated.Checked
            _libSourceList.SynchronizeModifiedDate = metadataFileDialog.chkSynchronizeModified.Checked
            ' Synchronizing is on when either date box is checked: created only gives True,
            ' neither gives False.
            _libSourceList.EnableSynchronize = _libSourceList.SynchronizeCreatedDate Or _libSourceList.SynchronizeModifiedDate
        End If
    End Sub

    Public Overloads Overrides Sub OnEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim isEnabled As Boolean = False
        ' The selected row must be below the header and carry RowData, which holds the library
        ' URL.
        Dim selRow As Integer = _contentGrid.Row

        If selRow >= _contentGrid.FixedRows AndAlso Not _contentGrid.RowData(selRow) Is Nothing Then

            Dim srcUrl As String = CType(_contentGrid.RowData(selRow), String)

            ' Without a metadata file no column information is needed, so the dialog opens without
            ' contacting the source.
            If Not _model.CreateMetadataFile Then
                isEnabled = True
            Else
                If srcUrl.Trim().Length > 0 Then
                    ' Opens and at once closes a connection as a reachability check. A failure
                    ' shows the error and leaves isEnabled False, so no dialog opens; a blank URL
                    ' also skips the dialog, without a message.
                    Dim libExportCtrl As New Exporting.LibraryExportController(ErrorLogger.ActiveErrorLogWriter)
                    libExportCtrl.SourceUrl = srcUrl
                    Try
                        If libExportCtrl.OpenSourceConnection Then
                            libExportCtrl.CloseSourceConnection()

                            isEnabled = True
                        End If
                    Catch ex As Exporting.ConnectionFailedException
                        MessageBox.Show("The following error occurred while retrieving metadata options:" & vbCrLf & vbCrLf & ex.Message, "Specify metadata options", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Catch ex As System.Exception
                        MessageBox.Show("The following error occurred while retrieving metadata options:" & vbCrLf & vbCrLf & ex.Message, "Specify metadata options", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                End If
            End If
        Else
            MessageBox.Show("Edit operation is not applicable here", "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        If isEnabled Then

            ' A new dialog is made for each edit; DoDataExchange reads this field, so it must be
            ' set before the base OnEdit runs.
            metadataFileDialog = New Dialogs.MetadataEntryDialog()
            metadataFileDialog.CreateMetadataFile = _model.CreateMetadataFile
            metadataFileDialog.ExporyPhysicalFile = _model.ExportPhysicalFile
            ' Hands this controller, as an IMetadataTracker, to the dialog as its column tracker.
            metadataFileDialog.MetadataColumnTracker = Me

            MyBase.OnEdit(metadataFileDialog, e)
        End If

    End Sub
End Class
