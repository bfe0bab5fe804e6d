' Holds the settings of a file-system export task, and saves and restores them in the database
' file whose path is given to the constructor. CheckAndCreateTables creates the four per-task
' tables. List rows and item rows are linked by the pair (Task Name, Library Index), and so are
' metadata column rows. LoadExportSources reads the task's flags and schedule settings first. It
' then reads each library list with its metadata columns and items, filling ExportSourceLists,
' ExportSourceItems and ExportSources. The private Add helpers and ClearExportSources work on
' recordsets or a connection the caller opens. ExportTaskName must be set before any of these
' calls, because every query filters on it.
Imports System.IO

Imports Pelvera.Application.Text
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.Application.Xml
Imports Pelvera.XPlica.FileSystem.Exporting
Imports System.Collections

' **********************************************************************
'  Module Name  : WizardModel
'  Description  : Represents export task wizard properties.
'  Date Created : 02-Apr-2006
' **********************************************************************

Partial Public Class WizardModel

#Region " Variables Declaration "

    ''' <summary>
    ''' One ExportSource per item row, added in the order rows are read. Items are paired with their
    ''' list URL so the sorter classes below can order them.
    ''' </summary>
    Public ExportSources As ArrayList
    ''' <summary>
    ''' Maps source URL to its LibrarySourceListItem. Hashtable.Add throws on a duplicate key, so
    ''' two items with the same source URL stop the load at the second one.
    ''' </summary>
    Public ExportSourceItems As Hashtable
    ''' <summary>
    ''' Maps library URL to its LibrarySourceList. A duplicate library URL throws in the same way as
    ''' in ExportSourceItems.
    ''' </summary>
    Public ExportSourceLists As Hashtable
    Public ExportTaskName As String
    ''' <summary>
    ''' When False, AddLibrarySourceList stores all three synchronize flags as False, whatever the
    ''' list holds.
    ''' </summary>
    Public ExportPhysicalFile As Boolean
    Public OverwriteExisting As Boolean
    ''' <summary>
    ''' When False, AddLibrarySourceList stores CSV and system columns as the metadata types and
    ''' saves no column rows.
    ''' </summary>
    Public CreateMetadataFile As Boolean
    ''' <summary>
    ''' Both load methods reset this to False when the task row is found.
    ''' </summary>
    Public RunNow As Boolean
    Public ScheduleSettings As ScheduleTaskSettings
    ''' <summary>
    ''' Path of the settings database. Every method that opens its own connection opens it here.
    ''' </summary>
    Private databaseFullPath As String

#End Region

#Region " Properties "

    ''' <summary>
    ''' Lets callers read or replace the database path after construction. Later connections use the
    ''' new value.
    ''' </summary>
    Public Property PersistancePath() As String
        Get
            Return databaseFullPath
        End Get
        Set(ByVal Value As String)
            databaseFullPath = Value
        End Set
    End Property

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Starts a new task with empty collections and all three export flags set to True. Nothing is
    ''' read from the database until a load method is called.
    ''' </summary>
    Public Sub New(ByVal databaseFullPath As String)
        Me.databaseFullPath = databaseFullPath
        ExportSources = New ArrayList
        ExportSourceLists = New Hashtable
        ExportSourceItems = New Hashtable
        ' The schedule starts with an empty task name. LoadExportSources later copies in
        ' ExportTaskName before loading the schedule.
        ScheduleSettings = New ScheduleTaskSettings("", TaskType.FileSystem)
        ScheduleSettings.ScheduleTaskDescription = "Export Task Wizard (To File System)"
        ExportTaskName = ""
        ExportPhysicalFile = True
        OverwriteExisting = True
        CreateMetadataFile = True
    End Sub

#End Region

#Region " Methods "

    ''' <summary>
    ''' Creates only the tables that are missing, so calling it again is harmless. The order
    ''' matters: item and column tables reference LibrarySourceLists_ToFileSystem, which must exist
    ''' first. Two tables also reference a Tasks table that this method does not create.
    ''' </summary>
    Public Sub CheckAndCreateTables()
        Dim adoCnGlobalSettings As AdoConnection

        Try
            adoCnGlobalSettings = New AdoConnection(databaseFullPath)

            If adoCnGlobalSettings.Open Then
                If Not adoCnGlobalSettings.IsTableExists("ExportSources_ToFileSystem") Then
                    ' One row of task-wide flags per task. Rows are removed with their Tasks row
                    ' through ON DELETE CASCADE.
                    adoCnGlobalSettings.Execute("CREATE TABLE ExportSources_ToFileSystem([Task Name] TEXT(255) CONSTRAINT ExportSources_FS_TaskName_FK REFERENCES Tasks([Task Name]) ON DELETE CASCADE, [Export Physical File] YESNO, [Overwrite Existing] YESNO, [Create Metadata File] YESNO)")
                End If

                If Not adoCnGlobalSettings.IsTableExists("LibrarySourceLists_ToFileSystem") Then
                    ' The composite primary key allows each library index only once per task. The
                    ' item and column tables point to this key.
                    adoCnGlobalSettings.Execute("CREATE TABLE LibrarySourceLists_ToFileSystem([Task Name] TEXT(255) CONSTRAINT LibrarySourceLists_FS_TaskName_FK REFERENCES Tasks([Task Name]) ON DELETE CASCADE, [Library Index] NUMBER NOT NULL, [Library URL] MEMO, [Metadata File Type] BYTE, [Metadata Column Type] BYTE, [Destination Path] MEMO, [Create Parent Folder] YESNO, [Flat Structure] YESNO, [Enable Synchronize] YESNO, [Synchronize Created Date] YESNO, [Synchronize Modified Date] YESNO, CONSTRAINT TaskAndLibraryIndex_FS_PK PRIMARY KEY ([Task Name], [Library Index]))")
                End If

                If Not adoCnGlobalSettings.IsTableExists("LibrarySourceItems_ToFileSystem") Then
                    ' Item rows have no primary key of their own. They disappear when their list
                    ' row is deleted.
                    adoCnGlobalSettings.Execute("CREATE TABLE LibrarySourceItems_ToFileSystem([Task Name] TEXT(255), [Library Index] NUMBER NOT NULL, [Source Index] NUMBER NOT NULL, [Source URL] MEMO, [Version Type] BYTE, [Starting Version ID] INTEGER, [Ending Version ID] INTEGER, [Version Folder Name] TEXT(255), CONSTRAINT TaskAndLibraryIndex_FS_Item_FK FOREIGN KEY ([Task Name], [Library Index]) REFERENCES LibrarySourceLists_ToFileSystem([Task Name], [Library Index]) ON DELETE CASCADE)")
                End If

                If Not adoCnGlobalSettings.IsTableExists("MetadataColumns_ToFileSystem") Then
                    ' Holds the chosen columns for lists that use specific columns, one row per
                    ' internal name and display name.
                    adoCnGlobalSettings.Execute("CREATE TABLE MetadataColumns_ToFileSystem([Task Name] TEXT(255), [Library Index] NUMBER NOT NULL, [Internal Name] TEXT(255), [Display Name] TEXT(255), CONSTRAINT TaskAndLibraryIndex_FS_Column_FK FOREIGN KEY ([Task Name], [Library Index]) REFERENCES LibrarySourceLists_ToFileSystem([Task Name], [Library Index]) ON DELETE CASCADE)")
                End If
            End If
        Catch ex As AdoConnectionException
            Throw ex
        Finally
            ' The connection is closed only if it opened. An exception from Open or Execute still
            ' passes through after this cleanup.
            If Not adoCnGlobalSettings Is Nothing AndAlso adoCnGlobalSettings.IsConnectionStateOpened Then
                adoCnGlobalSettings.Close()
                adoCnGlobalSettings = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Writes one list row at the caller's libraryIndex, then its metadata columns. It does nothing
    ''' unless the recordset is open. The caller chooses the indexes and must keep them unique per
    ''' task, because of the primary key.
    ''' </summary>
    Private Sub AddLibrarySourceList(ByVal adoRsLibrarySourceLists As AdoRecordset, ByVal adoRsMetadataColumns As AdoRecordset, ByVal libraryIndex As Integer, ByVal libSourceList As LibrarySourceList)
        If Not adoRsLibrarySourceLists Is Nothing AndAlso adoRsLibrarySourceLists.IsRecordsetStateOpened Then
            adoRsLibrarySourceLists.AddNew()
            adoRsLibrarySourceLists.Fields("Task Name") = ExportTaskName
            adoRsLibrarySourceLists.Fields("Library Index") = libraryIndex
            adoRsLibrarySourceLists.Fields("Library URL") = libSourceList.LibraryUrl

            ' With metadata files off, fixed defaults are stored instead of the list's own
            ' choices. The row then always has values for both BYTE columns.
            If CreateMetadataFile Then
                adoRsLibrarySourceLists.Fields("Metadata File Type") = Convert.ToByte(libSourceList.MetadataFileType)
                adoRsLibrarySourceLists.Fields("Metadata Column Type") = Convert.ToByte(libSourceList.MetadataColumnType)
            Else
                adoRsLibrarySourceLists.Fields("Metadata File Type") = Convert.ToByte(MetadataFileType.CSV)
                adoRsLibrarySourceLists.Fields("Metadata Column Type") = Convert.ToByte(MetadataColumnType.SystemColumns)
            End If

            adoRsLibrarySourceLists.Fields("Destination Path") = libSourceList.DestinationPath
            adoRsLibrarySourceLists.Fields("Create Parent Folder") = libSourceList.CreateParentFolder
            adoRsLibrarySourceLists.Fields("Flat Structure") = libSourceList.FlatStructure

            ' Synchronize settings are kept only when physical files are exported.
            If ExportPhysicalFile Then
                adoRsLibrarySourceLists.Fields("Enable Synchronize") = libSourceList.EnableSynchronize
                adoRsLibrarySourceLists.Fields("Synchronize Created Date") = libSourceList.SynchronizeCreatedDate
                adoRsLibrarySourceLists.Fields("Synchronize Modified Date") = libSourceList.SynchronizeModifiedDate
            Else
                adoRsLibrarySourceLists.Fields("Enable Synchronize") = False
                adoRsLibrarySourceLists.Fields("Synchronize Created Date") = False
                adoRsLibrarySourceLists.Fields("Synchronize Modified Date") = False
            End If
            ' The list row is committed before its columns are added, because column rows need a
            ' matching (Task Name, Library Index) list row.
            adoRsLibrarySourceLists.Update()

            ' The non-short-circuit And evaluates both sides. Columns are saved only when metadata
            ' files are on and the list uses specific columns.
            If CreateMetadataFile And (libSourceList.MetadataColumnType = MetadataColumnType.SpecificColumns) Then
                AddSelectedMetadataColumns(adoRsMetadataColumns, libraryIndex, libSourceList)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one item row under the given library and source indexes. Unlike AddLibrarySourceList,
    ''' it tests only for Nothing, not for an open recordset.
    ''' </summary>
    Private Sub AddLibrarySourceListItem(ByVal adoRsLibrarySourceItems As AdoRecordset, ByVal libraryIndex As Integer, ByVal sourceIndex As Integer, ByVal libSourceListItem As LibrarySourceListItem)
        If Not adoRsLibrarySourceItems Is Nothing Then
            adoRsLibrarySourceItems.AddNew()
            adoRsLibrarySourceItems.Fields("Task Name") = ExportTaskName
            adoRsLibrarySourceItems.Fields("Library Index") = libraryIndex
            adoRsLibrarySourceItems.Fields("Source Index") = sourceIndex
            adoRsLibrarySourceItems.Fields("Source URL") = libSourceListItem.SourceUrl
            adoRsLibrarySourceItems.Fields("Version Type") = Convert.ToByte(libSourceListItem.VersionType)
            adoRsLibrarySourceItems.Fields("Starting Version ID") = Convert.ToInt32(libSourceListItem.StartingVersionID)
            adoRsLibrarySourceItems.Fields("Ending Version ID") = Convert.ToInt32(libSourceListItem.EndingVersionID)
            adoRsLibrarySourceItems.Fields("Version Folder Name") = libSourceListItem.VersionFolderName
            adoRsLibrarySourceItems.Update()
        End If
    End Sub

    ''' <summary>
    ''' Copies the current list row into libSourceList. It does not advance the recordset;
    ''' LoadExportSources calls MoveNext. ByRef lets the caller's variable receive the values even
    ''' if LibrarySourceList is a value type.
    ''' </summary>
    Private Sub FetchLibrarySourceList(ByVal adoRsLibrarySourceLists As AdoRecordset, ByVal adoRsMetadataColumns As AdoRecordset, ByRef libSourceList As LibrarySourceList)
        If Not adoRsLibrarySourceLists Is Nothing AndAlso adoRsLibrarySourceLists.IsRecordsetStateOpened Then
            libSourceList.LibraryIndex = CInt(adoRsLibrarySourceLists.Fields("Library Index"))
            libSourceList.LibraryUrl = CStr(adoRsLibrarySourceLists.Fields("Library URL"))
            ' The stored bytes are converted back into the enum-typed fields. They are not checked
            ' against the enum's members.
            libSourceList.MetadataFileType = CInt(adoRsLibrarySourceLists.Fields("Metadata File Type"))
            libSourceList.MetadataColumnType = CInt(adoRsLibrarySourceLists.Fields("Metadata Column Type"))

            If libSourceList.MetadataColumnType = MetadataColumnType.SpecificColumns AndAlso Not adoRsMetadataColumns Is Nothing AndAlso adoRsMetadataColumns.IsRecordsetStateOpened Then
                ' The column recordset holds every column of the task, so it is filtered to this
                ' list's index. For example, Library Index 3 gives the filter "[Library Index] =
                ' 3".
                adoRsMetadataColumns.Filter = "[Library Index] = " & adoRsLibrarySourceLists.Fields("Library Index")
                FetchSelectedMetadataColumns(adoRsMetadataColumns, libSourceList)
                ' The filter is cleared and the recordset requeried, so the next list's filter
                ' starts from all of the task's columns.
                adoRsMetadataColumns.Filter = ""
                adoRsMetadataColumns.Requery()
            End If

            libSourceList.DestinationPath = adoRsLibrarySourceLists.Fields("Destination Path").ToString
            libSourceList.CreateParentFolder = CBool(adoRsLibrarySourceLists.Fields("Create Parent Folder"))
            libSourceList.FlatStructure = CBool(adoRsLibrarySourceLists.Fields("Flat Structure"))
            libSourceList.EnableSynchronize = CBool(adoRsLibrarySourceLists.Fields("Enable Synchronize"))
            libSourceList.SynchronizeCreatedDate = CBool(adoRsLibrarySourceLists.Fields("Synchronize Created Date"))
            libSourceList.SynchronizeModifiedDate = CBool(adoRsLibrarySourceLists.Fields("Synchronize Modified Date"))
        End If
    End Sub

    ''' <summary>
    ''' Replaces SelectedMetadataColumns with a new table mapping internal name to display name. A
    ''' repeated internal name makes Add throw.
    ''' </summary>
    Private Sub FetchSelectedMetadataColumns(ByVal adoRsMetadataColumns As AdoRecordset, ByRef libSourceList As LibrarySourceList)
        If Not adoRsMetadataColumns Is Nothing Then
            libSourceList.SelectedMetadataColumns = New Hashtable
            ' Requeries first so the loop starts at the first row matching the current filter.
            adoRsMetadataColumns.Requery()

            Do Until adoRsMetadataColumns.EOF
                libSourceList.SelectedMetadataColumns.Add(adoRsMetadataColumns.Fields("Internal Name").ToString, adoRsMetadataColumns.Fields("Display Name").ToString)
                adoRsMetadataColumns.MoveNext()
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Reads the current item row. The parent list's URL and index are copied in so each item
    ''' carries its list.
    ''' </summary>
    Private Sub FetchLibrarySourceListItem(ByVal adoRsLibrarySourceItems As AdoRecordset, ByVal libSourceList As LibrarySourceList, ByRef libSourceListItem As LibrarySourceListItem)
        If Not adoRsLibrarySourceItems Is Nothing AndAlso adoRsLibrarySourceItems.IsRecordsetStateOpened Then
            libSourceListItem.LibraryUrl = libSourceList.LibraryUrl
            libSourceListItem.LibraryIndex = libSourceList.LibraryIndex
            libSourceListItem.SourceUrl = CStr(adoRsLibrarySourceItems.Fields("Source URL"))
            libSourceListItem.SourceIndex = CInt(adoRsLibrarySourceItems.Fields("Source Index"))
            libSourceListItem.VersionType = CInt(adoRsLibrarySourceItems.Fields("Version Type"))
            libSourceListItem.StartingVersionID = CInt(adoRsLibrarySourceItems.Fields("Starting Version ID"))
            libSourceListItem.EndingVersionID = CInt(adoRsLibrarySourceItems.Fields("Ending Version ID"))
            libSourceListItem.VersionFolderName = CStr(adoRsLibrarySourceItems.Fields("Version Folder Name"))
        End If
    End Sub

    ''' <summary>
    ''' Reads only the three task-wide flags. A missing task row is logged and leaves the fields
    ''' unchanged. Errors are logged and never rethrown, so callers cannot tell from the return that
    ''' the load failed.
    ''' </summary>
    Public Sub LoadExportTaskProperties()
        Dim adoCnGlobalSettings As AdoConnection
        Dim adoRsExportSources As AdoRecordset

        Try
            adoCnGlobalSettings = New AdoConnection(databaseFullPath)

            If adoCnGlobalSettings.Open Then
                Try
                    adoRsExportSources = New AdoRecordset(adoCnGlobalSettings)

                    ' The task name is quoted by Quotes and joined straight into the SQL text.
                    If adoRsExportSources.Open("Select * From ExportSources_ToFileSystem Where [Task Name] = " & Quotes(ExportTaskName)) Then
                        ' Either test being true counts as a row being present.
                        If Not adoRsExportSources.EOF OrElse adoRsExportSources.RecordCount > 0 Then
                            ExportPhysicalFile = CBool(adoRsExportSources.Fields("Export Physical File"))
                            OverwriteExisting = CBool(adoRsExportSources.Fields("Overwrite Existing"))
                            CreateMetadataFile = CBool(adoRsExportSources.Fields("Create Metadata File"))
                            RunNow = False
                        Else
                            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportTaskProperties", "Task is not available")
                        End If
                    End If
                Finally
                    ' The recordset is closed in its own Finally, so it is released before the
                    ' outer Finally closes the connection.
                    If Not adoRsExportSources Is Nothing Then
                        If adoRsExportSources.IsRecordsetStateOpened Then
                            adoRsExportSources.Close()
                        End If
                        adoRsExportSources = Nothing
                    End If
                End Try
            End If
        Catch ex As AdoConnectionException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportTaskProperties", ex.Message)
        Catch ex As AdoRecordsetException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportTaskProperties", ex.Message)
        Catch ex As AdoFieldException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportTaskProperties", ex.Message)
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportTaskProperties", ex)
        Finally
            If Not adoCnGlobalSettings Is Nothing Then
                If adoCnGlobalSettings.IsConnectionStateOpened Then
                    adoCnGlobalSettings.Close()
                End If
                adoCnGlobalSettings = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Loads the whole task on one connection, in this order: flags, schedule settings, then lists
    ''' with their columns and items. Like LoadExportTaskProperties, it logs failures instead of
    ''' throwing them.
    ''' </summary>
    Public Sub LoadExportSources()
        Dim adoCnGlobalSettings As AdoConnection
        Dim adoRsExportSources As AdoRecordset
        Dim adoRsLibrarySourceItems As AdoRecordset
        Dim adoRsMetadataColumns As AdoRecordset
        Dim adoRsLibrarySourceLists As AdoRecordset
        Dim libSourceList As LibrarySourceList
        Dim libSourceListItem As LibrarySourceListItem

        Try
            adoCnGlobalSettings = New AdoConnection(databaseFullPath)

            If adoCnGlobalSettings.Open Then
                Try
                    adoRsExportSources = New AdoRecordset(adoCnGlobalSettings)

                    If adoRsExportSources.Open("Select * From ExportSources_ToFileSystem Where [Task Name] = " & Quotes(ExportTaskName)) Then
                        If Not adoRsExportSources.EOF OrElse adoRsExportSources.RecordCount > 0 Then
                            ExportPhysicalFile = CBool(adoRsExportSources.Fields("Export Physical File"))
                            OverwriteExisting = CBool(adoRsExportSources.Fields("Overwrite Existing"))
                            CreateMetadataFile = CBool(adoRsExportSources.Fields("Create Metadata File"))
                            RunNow = False
                        Else
                            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportSources", "Task is not available")
                        End If
                    End If
                Finally
                    If Not adoRsExportSources Is Nothing Then
                        If adoRsExportSources.IsRecordsetStateOpened Then
                            adoRsExportSources.Close()
                        End If
                        adoRsExportSources = Nothing
                    End If
                End Try

                ' The schedule is loaded for the same task name and type used when the model was
                ' built.
                ScheduleSettings.ScheduleTaskName = ExportTaskName
                ScheduleSettings.ScheduleTaskType = TaskType.FileSystem
                ScheduleSettings.LoadScheduleSettings()

                Try
                    adoRsLibrarySourceLists = New AdoRecordset(adoCnGlobalSettings)
                    adoRsMetadataColumns = New AdoRecordset(adoCnGlobalSettings)
                    adoRsLibrarySourceItems = New AdoRecordset(adoCnGlobalSettings)

                    ' And, not AndAlso, so all three Open calls run. The block runs only when all
                    ' three succeed. The Finally below closes whichever ones opened.
                    If adoRsLibrarySourceLists.Open("Select Distinct * From LibrarySourceLists_ToFileSystem Where [Task Name] = " & Quotes(ExportTaskName)) And _
                       adoRsMetadataColumns.Open("Select * From MetadataColumns_ToFileSystem Where [Task Name] = " & Quotes(ExportTaskName)) And _
                       adoRsLibrarySourceItems.Open("SELECT * FROM LibrarySourceItems_ToFileSystem WHERE [Task Name] = " & Quotes(ExportTaskName)) Then
                        ' The collections are cleared only once all three recordsets are open, so
                        ' a failed open leaves the previous contents in place.
                        ExportSourceLists.Clear()
                        ExportSources.Clear()
                        ExportSourceItems.Clear()

                        Do Until adoRsLibrarySourceLists.EOF
                            ' Each pass fills libSourceList from the current list row, gathers
                            ' that list's items, then stores the list.
                            FetchLibrarySourceList(adoRsLibrarySourceLists, adoRsMetadataColumns, libSourceList)

                            Try
                                ' Limits the item recordset to the current list's index. The item
                                ' rows' library URL comes from the parent list, not from the item
                                ' table.
                                adoRsLibrarySourceItems.Filter = "[Library Index] = " & libSourceList.LibraryIndex
                                adoRsLibrarySourceItems.Requery()

                                Do Until adoRsLibrarySourceItems.EOF
                                    FetchLibrarySourceListItem(adoRsLibrarySourceItems, libSourceList, libSourceListItem)
                                    ExportSources.Add(New ExportSource(libSourceListItem.LibraryUrl, libSourceListItem.SourceUrl))
                                    ' An exception from a duplicate key here leaves the
                                    ' collections partly filled when it is logged.
                                    ExportSourceItems.Add(libSourceListItem.SourceUrl, libSourceListItem)
                                    adoRsLibrarySourceItems.MoveNext()
                                Loop
                            Finally
                                ' Runs even when an item fails, so the recordset is back to all of
                                ' the task's items before the next list or before cleanup.
                                adoRsLibrarySourceItems.Filter = ""
                                adoRsLibrarySourceItems.Requery()
                            End Try

                            ' The list is added after its items, so a failure inside the item loop
                            ' leaves that list out of ExportSourceLists.
                            ExportSourceLists.Add(libSourceList.LibraryUrl, libSourceList)
                            adoRsLibrarySourceLists.MoveNext()
                        Loop
                    End If
                Finally
                    If Not adoRsLibrarySourceLists Is Nothing Then
                        If adoRsLibrarySourceLists.IsRecordsetStateOpened Then
                            adoRsLibrarySourceLists.Close()
                        End If
                        adoRsLibrarySourceLists = Nothing
                    End If
                    If Not adoRsMetadataColumns Is Nothing Then
                        If adoRsMetadataColumns.IsRecordsetStateOpened Then
                            adoRsMetadataColumns.Close()
                        End If
                        adoRsMetadataColumns = Nothing
                    End If
                    If Not adoRsLibrarySourceItems Is Nothing Then
                        If adoRsLibrarySourceItems.IsRecordsetStateOpened Then
                            adoRsLibrarySourceItems.Close()
                        End If
                        adoRsLibrarySourceItems = Nothing
                    End If
                End Try
            End If
        Catch ex As AdoConnectionException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportSources", ex.Message)
        Catch ex As AdoRecordsetException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportSources", ex.Message)
        Catch ex As AdoFieldException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportSources", ex.Message)
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("WizardModel", "LoadExportSources", ex)
        Finally
            If Not adoCnGlobalSettings Is Nothing Then
                If adoCnGlobalSettings.IsConnectionStateOpened Then
                    adoCnGlobalSettings.Close()
                End If
                adoCnGlobalSettings = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Deletes this task's list, column and item rows on a connection the caller has opened and
    ''' still owns. If the connection is Nothing or not open, it does nothing. The
    ''' ExportSources_ToFileSystem row is not touched here.
    ''' </summary>
    Public Sub ClearExportSources(ByVal adoCnGlobalSettings As AdoConnection)
        Dim strQuery As String

        If Not adoCnGlobalSettings Is Nothing AndAlso adoCnGlobalSettings.IsConnectionStateOpened Then
            ' With ON DELETE CASCADE, deleting the list rows may already remove the matching
            ' column and item rows. The next two statements then delete whatever remains.
            strQuery = "Delete * From LibrarySourceLists_ToFileSystem Where [Task Name] = " & Quotes(ExportTaskName)
            adoCnGlobalSettings.Execute(strQuery)

            strQuery = "Delete * From MetadataColumns_ToFileSystem Where [Task Name] = " & Quotes(ExportTaskName)
            adoCnGlobalSettings.Execute(strQuery)

            strQuery = "Delete * From LibrarySourceItems_ToFileSystem Where [Task Name] = " & Quotes(ExportTaskName)
            adoCnGlobalSettings.Execute(strQuery)
        End If
    End Sub

#End Region

End Class

Public Class ExportSourceSorter
    Implements IComparer

    ' Methods/Functions 
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim sourceX As ExportSource = CType(x, ExportSource)
        Dim sourceY As ExportSource = CType(y, ExportSource)
        ' String.Compare sorts a Nothing URL before any string.
        Return String.Compare(sourceX.SourceUrl, sourceY.SourceUrl, True)
    End Function
End Class

''' <summary>
''' Orders ExportSource values by ListUrl, ignoring case. This groups the sources of each library
''' together.
''' </summary>
Public Class ExportSourceListSorter
    Implements IComparer

    ' Methods/Functions 
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim sourceX As ExportSource = CType(x, ExportSource)
        Dim sourceY As ExportSource = CType(y, ExportSource)
        ' Sources with the same list URL compare as 0, so their relative order depends on the sort
        ' algorithm.
        Return String.Compare(sourceX.ListUrl, sourceY.ListUrl, True)
    End Function
End Class
