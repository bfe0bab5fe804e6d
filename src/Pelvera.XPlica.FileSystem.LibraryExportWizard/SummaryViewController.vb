' A GridViewControllerBase controller that writes a read-only summary of export settings into a
' VSFlexGrid. Initialize builds a four-column grid with a fixed header row and asks for item-level
' loading plus list settings. GetExportSource turns each list or item into tab-separated row text,
' and LoadSettings appends a "Settings" block of property/value rows for an entry. The shared
' _model flags CreateMetadataFile and ExportPhysicalFile decide which settings rows appear.
' Progress reporting goes through an optional updater that SetProcessStatusUpdater stores.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.SharePoint.Browsing
Imports Microsoft.SharePoint.Administration


Public Class SummaryViewController
    Inherits GridViewControllerBase

    Public Sub New()

    End Sub

#Region " Variables & Properties "
    Private _processStatusUpdater As SPProcessStatusUpdater
    ''' <summary>
    ''' These progress values are stored together by SetProcessStatusUpdater. The total defaults to
    ''' 1 rather than 0.
    ''' </summary>
    Private _startProcessIndex As Integer = 0
    Private _totalProcessCount As Integer = 1
    ''' <summary>
    ''' A cancellation flag that callers can read and set through CancelLoad.
    ''' </summary>
    Private _cancelLoad As Boolean
#End Region

#Region "Methods"
    Public Sub SetProcessStatusUpdater(ByVal processStatusUpdater As SPProcessStatusUpdater, ByVal startProcessIndex As Integer, ByVal totalProcessCount As Integer)
        _processStatusUpdater = processStatusUpdater
        _startProcessIndex = startProcessIndex
        _totalProcessCount = totalProcessCount
    End Sub

    Public Property CancelLoad() As Boolean
        Get
            Return _cancelLoad
        End Get
        Set(ByVal Value As Boolean)
            _cancelLoad = Value
        End Set
    End Property

#End Region

#Region "Grid loading methods"

    Public Overrides Function Initialize(ByVal contentGrid As AxVSFlex7U.AxVSFlexGrid) As Object
        ' Base initialization runs first; everything after it works on _contentGrid.
        MyBase.Initialize(contentGrid)
        _contentGrid.Cols = 4
        ' AddItem splits the string on tab characters, so this adds one header row whose four
        ' cells become the column titles.
        _contentGrid.AddItem("Source URL" & ControlChars.Tab & "Items to export" & ControlChars.Tab & "Version Settings" & ControlChars.Tab & "Version Folder Name")
        ' The flags are combined with Or, so both item-level loading and list settings are
        ' requested together.
        Me.LoadStyle = LoadStyleType.LoadListItemLevel Or LoadStyleType.IncludeListSettings
        ' Setting FixedRows after the header row is added keeps that first row fixed as the column
        ' header.
        _contentGrid.FixedRows = 1

    End Function

    Public Overrides Function GetExportSourceHeader(ByVal expSource As Object) As String
        ' Extra header text is produced only for LibrarySourceListItem. For any other input the
        ' function reaches its end without a Return and gives Nothing.
        If expSource Is Nothing = False Then
            If TypeOf expSource Is LibrarySourceListItem Then
                Return ControlChars.Tab & "Versions" & ControlChars.Tab & "Version Folder"
            End If
        End If
    End Function

    Public Overrides Function GetExportSource(ByVal expSource As Object) As String
        Dim expMetaDataFileType As String
        Dim expMetaDataColumnType As String
        Dim exportVersionFolder As String
        If expSource Is Nothing = False Then
            If TypeOf expSource Is LibrarySourceList Then
                ' For a library entry the row shows only its LibraryUrl. The metadata labels
                ' worked out below do not go into the returned text.
                Dim lst As LibrarySourceList = CType(expSource, LibrarySourceList)
                If _model.CreateMetadataFile = True Then

                    Select Case lst.MetadataFileType

                        Case MetadataFileType.CSV
                            expMetaDataFileType = "CSV (Comma delimited)"
                        Case MetadataFileType.MDB
                            expMetaDataFileType = "MDB (Microsoft Access)"
                        Case MetadataFileType.XLS
                            expMetaDataFileType = "XLS (Microsoft Excel)"
                    End Select

                    Select Case lst.MetadataColumnType
                        Case MetadataColumnType.AllColumns
                            expMetaDataColumnType = "All Columns"
                        Case MetadataColumnType.SystemColumns
                            expMetaDataColumnType = "System Columns"
                        Case MetadataColumnType.CustomColumns
                            expMetaDataColumnType = "Custom Columns"
                        Case MetadataColumnType.SpecificColumns
                            expMetaDataColumnType = "Selected Columns"
                    End Select
                    Return CType(expSource, LibrarySourceList).LibraryUrl
                Else
                    expMetaDataFileType = ""
                    expMetaDataColumnType = ""
                    Return CType(expSource, LibrarySourceList).LibraryUrl
                End If
            ElseIf TypeOf expSource Is LibrarySourceListItem Then
                Dim exportVersionSetting As String
                Dim item As LibrarySourceListItem = CType(expSource, LibrarySourceListItem)
                ' The item path is SourceUrl with the LibraryUrl prefix removed, which requires
                ' SourceUrl to start with LibraryUrl; if LibraryUrl were longer, Substring would
                ' throw. For example, a 10-character LibraryUrl and a 17-character SourceUrl leave
                ' the last 7 characters. Equal URLs leave an empty path.
                Dim itemPath As String = item.SourceUrl.Substring(item.LibraryUrl.Length)
                Select Case item.VersionType
                    Case ExportVersionType.AllVersions
                        exportVersionSetting = "All versions"
                        exportVersionFolder = item.VersionFolderName
                    Case ExportVersionType.LatestVersion
                        exportVersionSetting = "Latest version only"
                        exportVersionFolder = ""
                    ' The range is shown inclusive of its bounds. For example, StartingVersionID 2
                    ' and EndingVersionID 5 give "Version Range [2 - 5]".
                    Case ExportVersionType.SpecificVersions
                        exportVersionSetting = "Version Range " & "[" & item.StartingVersionID & " - " & item.EndingVersionID & "]"

                        exportVersionFolder = item.VersionFolderName
                End Select

                ' An empty path means the entry covers the whole library, so a descriptive label
                ' replaces the blank path. Both branches return three tab-separated cells that
                ' fill the columns after Source URL.
                If itemPath.Length = 0 Then
                    Return "All files and folders" & ControlChars.Tab & exportVersionSetting & ControlChars.Tab & exportVersionFolder
                Else
                    Return itemPath & ControlChars.Tab & exportVersionSetting & ControlChars.Tab & exportVersionFolder
                End If
            End If
        End If
        Return String.Empty
    End Function

    Protected Overrides Sub LoadSettings(ByVal expSource As Object)

        If expSource Is Nothing = False Then
            ' The subtotal row just added is the last row (Rows - 1), so it is the one given
            ' outline level 2.
            Grid.AddSubtotaledItem(_contentGrid, "Settings", True, False)
            _contentGrid.RowOutlineLevel(_contentGrid.Rows - 1) = 2
            ' Settings rows start with a tab so that column 0 stays empty and property and value
            ' fall into columns 1 and 2.
            _contentGrid.AddItem(ControlChars.Tab & "Property" & ControlChars.Tab & "Value")
            ' Makes the Property/Value sub-header bold across the whole row, from column 0 to
            ' RightCol.
            _contentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontBold, _contentGrid.Rows - 1, 0, _contentGrid.Rows - 1, _contentGrid.RightCol) = True

            ' expSource is typed Object, so DestinationPath is resolved late, at run time.
            _contentGrid.AddItem(ControlChars.Tab & "Destination Path" & ControlChars.Tab & expSource.DestinationPath)

            ' The metadata rows are listed only when the wizard creates a metadata file, and the
            ' date-settings row only when physical files are exported. Each flag is checked on its
            ' own, so either, both or neither block can appear.
            If _model.CreateMetadataFile = True Then

                _contentGrid.AddItem(ControlChars.Tab & "Columns to export" & ControlChars.Tab & GetMetadataColumnType(expSource))
                _contentGrid.AddItem(ControlChars.Tab & "Metadata File Format" & ControlChars.Tab & GetMetadataFileType(expSource))


            End If
            If _model.ExportPhysicalFile = True Then
                _contentGrid.AddItem(ControlChars.Tab & "File System Date Settings" & ControlChars.Tab & GetMetadataFileSystemDateSettings(expSource))
            End If


        End If
    End Sub

    Private Function GetMetadataFileType(ByVal expSource As Object) As String

        ' Maps the list's MetadataFileType to a display label. It returns "" when metadata
        ' creation is off, and Nothing for input that is not a LibrarySourceList.
        If expSource Is Nothing = False Then
            If TypeOf expSource Is LibrarySourceList Then
                Dim lst As LibrarySourceList = CType(expSource, LibrarySourceList)
                Dim expMetaDataFileType As String
                If _model.CreateMetadataFile = True Then


                    Select Case lst.MetadataFileType

                        Case MetadataFileType.CSV
                            expMetaDataFileType = "CSV (Comma delimited)"
                        Case MetadataFileType.MDB
                            expMetaDataFileType = "MDB (Microsoft Access)"
                        Case MetadataFileType.XLS
                            expMetaDataFileType = "XLS (Microsoft Excel)"
                    End Select

                    Return expMetaDataFileType
                Else
                    expMetaDataFileType = ""
                    Return expMetaDataFileType
                End If
            End If
        End If

    End Function

    Private Function GetMetadataColumnType(ByVal expSource As Object) As String
        ' Maps MetadataColumnType to a label. SpecificColumns is shown as "Selected Columns". It
        ' returns "" when metadata creation is off, and Nothing for input that is not a
        ' LibrarySourceList.
        If expSource Is Nothing = False Then
            If TypeOf expSource Is LibrarySourceList Then
                Dim lst As LibrarySourceList = CType(expSource, LibrarySourceList)
                Dim expMetaDataColumnType As String
                If _model.CreateMetadataFile = True Then

                    Select Case lst.MetadataColumnType
                        Case MetadataColumnType.AllColumns
                            expMetaDataColumnType = "All Columns"
                        Case MetadataColumnType.SystemColumns
                            expMetaDataColumnType = "System Columns"
                        Case MetadataColumnType.CustomColumns
                            expMetaDataColumnType = "Custom Columns"
                        Case MetadataColumnType.SpecificColumns
                            expMetaDataColumnType = "Selected Columns"
                    End Select


                    Return expMetaDataColumnType
                Else
                    expMetaDataColumnType = ""
                    Return expMetaDataColumnType
                End If
            End If
        End If

    End Function

    Private Function GetMetadataFileSystemDateSettings(ByVal expSource As Object) As String
        If expSource Is Nothing = False Then
            If TypeOf expSource Is LibrarySourceList Then
                Dim lst As LibrarySourceList = CType(expSource, LibrarySourceList)
                Dim synchDateText As String
                ' The combined case is tested first, then each flag alone, then neither. For
                ' example, created True and modified False gives "Retain original file created
                ' date".
                If lst.SynchronizeCreatedDate = True And lst.SynchronizeModifiedDate = True Then
                    synchDateText = "Retain original file created and last modified date"
                Else
                    If lst.SynchronizeCreatedDate = True Then
                        synchDateText = "Retain original file created date"
                    Else
                        If lst.SynchronizeModifiedDate = True Then
                            synchDateText = "Retain original file last modified date"
                        Else
                            synchDateText = "None"
                        End If

                    End If
                End If
                Return synchDateText
            End If
        End If

    End Function


    Private Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)
        ' Forwards progress only when an updater has been supplied; otherwise the call does
        ' nothing.
        If _processStatusUpdater Is Nothing = False Then
            _processStatusUpdater.OnProcessStatusUpdate(statusText, percentageCompleted)
        End If
    End Sub

#End Region

End Class
