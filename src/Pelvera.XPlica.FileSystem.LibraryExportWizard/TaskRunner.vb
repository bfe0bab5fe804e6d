' Runs one export task and records what it did. CreateTaskActivityPersistance must come first: it
' stores the log folder and activity database path, makes sure the Tasks and
' ListItemProcessCountLog tables exist, opens a recordset on the count table and starts three CSV
' logs with header rows. RunTask then prepares the persistence file at that database path, loads
' the task's export sources from the global settings database, records the persistence path on
' them and hands over to Run. During the export, the controller's event handlers forward progress
' through _eventSource and append CSV rows and count records for the current LibSourceListItem.
' CloseTaskActivityPersistance flushes and releases all of these.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports System.Text
Imports System.IO
Imports Pelvera.Application

'Class responsible for running a particular task
Partial Public Class TaskRunner
    Implements Pelvera.XPlica.ITaskRunner

    'Private Variables
    Private WithEvents libExportController As LibraryExportController
    ''' <summary>
    ''' LibrarySourceIndex, LibrarySourceCount and OverallProgressIndex feed the overall-progress
    ''' formula in both UI update handlers.
    ''' </summary>
    Private LibrarySourceIndex As Integer = 0
    Private LibrarySourceCount As Integer = 0
    Private OverallProgressIndex As Single = 0

    ''' <summary>
    ''' Track and MetadataTrack read the destination prefix from LibSourceList, and the library
    ''' index, source index and URL prefix from LibSourceListItem, so both must be assigned before
    ''' the controller raises those events.
    ''' </summary>
    Private Model As WizardModel
    Private LibSourceList As LibrarySourceList
    Private LibSourceListItem As LibrarySourceListItem

    ''' <summary>
    ''' Status and cancel notifications for callers go out through this source, which
    ''' TaskRunnerEventSource exposes.
    ''' </summary>
    Private _eventSource As New TaskRunnerStatusUpdateEventSource
    Private errorLogWriter As IErrorLogWriter
    ''' <summary>
    ''' CreateTaskActivityPersistance opens this connection; CloseTaskActivityPersistance closes it
    ''' together with its count recordset.
    ''' </summary>
    Private adoCnActivityLog As AdoConnection
    Private adoRsActivityLog As AdoRecordset
    Private adoRsActivityCountLog As AdoRecordset
    Private adoRsMetadataActivityLog As AdoRecordset
    'FileStream Implementation
    Private fsActivityLog As StreamWriter
    ''' <summary>
    ''' Each writer is Nothing until CreateTaskActivityPersistance runs, and the tracking methods
    ''' write nothing while it is Nothing.
    ''' </summary>
    Private fsMetadataActivityLog As StreamWriter
    Private fsErrorActivityLog As StreamWriter

    'Properties

    Private _taskName As String
    ''' <summary>
    ''' Only CreateTaskActivityPersistance sets these two fields. RunTask reads the base file, so
    ''' calling RunTask first would hand an unset path to the persistence storage.
    ''' </summary>
    Private _activityLogPath As String
    Private _activityLogBaseFile As String

    'Track Result of the Task
    Private _nTotalSize As Double
    ''' <summary>
    ''' On each Track event these counters, except _nTotalErrors, are overwritten from the
    ''' controller's running totals. Both Track and MetadataTrack increment _nTotalErrors.
    ''' </summary>
    Private _nExportedSize As Double
    Private _nTotalFiles As Integer
    Private _nFilesExported As Integer
    Private _nTotalFileVersions As Integer
    Private _nFileVersionsExported As Integer
    Private _nTotalFolders As Integer
    Private _nFoldersCreated As Integer
    Private _nFilesIgnored As Integer
    Private _nFilesOverwritten As Integer
    Private _nTotalErrors As Integer

    'PROCESSED - completely processed; the related list item can be safely deleted
    'SKIPPED - not processed as per the export settings criteria; pending for future processing; the related item not to be deleted
    'POSTPONED - pending currently; will be processed in the next iteration
    'ERROR - terminated abnormally due to occurence of an error; the related list item can be safely deleted
    'NOTPROCESSED - forced to cancel; not processed; pending for future processing; the related item not to be deleted
    Private _nExportResult As ExportResult
    ''' <summary>
    ''' This value is stored in the Remarks column, which is a TEXT(255) field.
    ''' </summary>
    Private _strRemarks As String

    'Class Constructor
    Public Sub New(ByVal errorLogWriter As IErrorLogWriter)
        ' Every catch block in this class reports through this writer.
        Me.errorLogWriter = errorLogWriter
        _bCancelTask = False
    End Sub

    Public Function RunTask(ByVal taskName As String) As RunTaskResult Implements Pelvera.XPlica.ITaskRunner.RunTask
        _eventSource.OnTaskRunnerStatusUpdate("Loading task settings...", "", "", 0, 0)

        'Load Existing or Create new Persistance File
        Dim persistance As IPersistanceStorage = New PersistanceStorage(_activityLogBaseFile)
        ' Creates or opens the persistence file at the activity database path; the storage object
        ' is not used again afterwards.
        persistance.CreatePersistance()
        persistance = Nothing

        'Load Persistance File
        _taskName = taskName
        ' The task's export sources are read from the global settings database. They are then
        ' saved back with PersistancePath set, so the stored settings point at this run's activity
        ' file.
        Model = New WizardModel("XPlicaGlobalSettings.mdb")
        Model.ExportTaskName = _taskName
        Model.LoadExportSources()
        Model.PersistancePath = _activityLogBaseFile
        Model.SaveExportSources()

        'Run Export
        Return Run()
    End Function

    Public ReadOnly Property TaskRunnerEventSource() As Pelvera.XPlica.TaskRunnerStatusUpdateEventSource Implements Pelvera.XPlica.ITaskRunner.TaskRunnerEventSource
        Get
            Return _eventSource
        End Get
    End Property

    ''' <summary>
    ''' Must be called before RunTask. Nothing converted to Boolean is False, so this function
    ''' always returns False.
    ''' </summary>
    Public Function CreateTaskActivityPersistance(ByVal activityLogPath As String, ByVal activityLogBaseFile As String) As Boolean Implements Pelvera.XPlica.ITaskRunner.CreateTaskActivityPersistance
        _activityLogPath = activityLogPath
        _activityLogBaseFile = activityLogBaseFile
        'Open Activity Log Database
        adoCnActivityLog = New AdoConnection(_activityLogBaseFile)
        adoCnActivityLog.Open()

        ' The snapshot of the task's settings (RunTask) goes into tables whose foreign keys
        ' reference Tasks, so the activity database gets the same Tasks table as the settings
        ' database.
        If Not adoCnActivityLog.IsTableExists("Tasks") Then
            adoCnActivityLog.Execute("Create Table Tasks ([Task Name] TEXT(255) Constraint Tasks_TaskName_PK Primary Key, [Created On] DATETIME Constraint Tasks_CreatedOn_NN Not NULL, [Last Modified] DATETIME Constraint Tasks_LastModified_NN Not NULL,[Task Type] BYTE)")
        End If

        'Create Table ListItemProcessCountLog if it is not existing
        If Not adoCnActivityLog.IsTableExists("ListItemProcessCountLog") Then
            ' The table holds one row per library/source pair, and its columns match the counters
            ' that TrackListItemProcessCount writes.
            adoCnActivityLog.Execute("CREATE TABLE ListItemProcessCountLog([Library Index] NUMBER, [Source Index] NUMBER, [Total Size] NUMBER, [Exported Size] NUMBER, [Total Files] INTEGER, [Files Exported] INTEGER, [Total File Versions] INTEGER, [File Versions Exported] INTEGER, [Total Folders] INTEGER, [Folders Created] INTEGER, [Files Ignored] INTEGER, [Files Overwritten] INTEGER, [Total Errors] INTEGER, [Export Result] INTEGER, [Remarks] TEXT(255))")
        End If

        adoCnActivityLog.Close()
        'Open Activity Log Database
        adoCnActivityLog.Open()

        ' The recordset covers the whole table so that TrackListItemProcessCount can append rows
        ' to it with AddNew and Update.
        adoRsActivityCountLog = New AdoRecordset(adoCnActivityLog)
        adoRsActivityCountLog.Open("SELECT * FROM ListItemProcessCountLog")

        ' This StreamWriter constructor overwrites any existing file, so each call starts the CSV
        ' logs afresh. The header column order matches the rows built in
        ' libExportController_Track.
        fsActivityLog = New StreamWriter(_activityLogPath & "\" & "DetailedActivityLog.csv")
        fsActivityLog.WriteLine(Text.DoubleQuotes("Library Index") & "," & Text.DoubleQuotes("Source Index") & "," & Text.DoubleQuotes("Source") & "," & Text.DoubleQuotes("Destination") & "," & Text.DoubleQuotes("Size (KB)") & "," & Text.DoubleQuotes("Version ID") & "," & Text.DoubleQuotes("Action Result") & "," & Text.DoubleQuotes("Metadata Remarks") & "," & Text.DoubleQuotes("Remarks"))
        ' Flushing right after the header puts it on disk before any export row arrives.
        fsActivityLog.Flush()

        fsMetadataActivityLog = New StreamWriter(_activityLogPath & "\" & "MetadataActivityLog.csv")
        ' The header order matches the rows built in libExportController_MetadataTrack.
        fsMetadataActivityLog.WriteLine(Text.DoubleQuotes("Library Index") & "," & Text.DoubleQuotes("Source Index") & "," & Text.DoubleQuotes("Source") & "," & Text.DoubleQuotes("Version ID") & "," & Text.DoubleQuotes("Action Name") & "," & Text.DoubleQuotes("Column Name") & "," & Text.DoubleQuotes("Action Result") & "," & Text.DoubleQuotes("Remarks"))
        fsMetadataActivityLog.Flush()

        fsErrorActivityLog = New StreamWriter(_activityLogPath & "\" & "ActivityErrors.csv")
        ' The header order matches the rows built in TrackErrorActivityLog.
        fsErrorActivityLog.WriteLine(Text.DoubleQuotes("Library Index") & "," & Text.DoubleQuotes("Source Index") & "," & Text.DoubleQuotes("Source") & "," & Text.DoubleQuotes("Destination") & "," & Text.DoubleQuotes("Version ID") & "," & Text.DoubleQuotes("Remarks"))
        fsErrorActivityLog.Flush()

        Return Nothing
    End Function

    ''' <summary>
    ''' CreateTaskActivityPersistance must have run first, otherwise the first Flush meets a Nothing
    ''' writer. The writers are closed before the recordset, and the recordset before its
    ''' connection. No value is returned, so the result is False.
    ''' </summary>
    Public Function CloseTaskActivityPersistance() As Boolean Implements Pelvera.XPlica.ITaskRunner.CloseTaskActivityPersistance
        fsErrorActivityLog.Flush()
        fsErrorActivityLog.Close()
        fsErrorActivityLog.Dispose()
        fsErrorActivityLog = Nothing

        fsMetadataActivityLog.Flush()
        fsMetadataActivityLog.Close()
        fsMetadataActivityLog.Dispose()
        fsMetadataActivityLog = Nothing

        fsActivityLog.Flush()
        fsActivityLog.Close()
        fsActivityLog.Dispose()
        fsActivityLog = Nothing

        adoRsActivityCountLog.Close()
        adoRsActivityCountLog = Nothing

        adoCnActivityLog.Close()
        adoCnActivityLog = Nothing
    End Function

    Private _bCancelTask As Boolean
    ''' <summary>
    ''' Any exception is logged rather than rethrown, and the result is always False.
    ''' </summary>
    Public Function CancelTask() As Boolean Implements Pelvera.XPlica.ITaskRunner.CancelTask
        Try
            ' The flag is set first, so it holds even if the notification or the controller call
            ' below throws.
            _bCancelTask = True

            _eventSource.OnTaskRunnerCancel(False)

            ' No controller exists until an export has started, so an earlier cancel only sets the
            ' flag and raises the event.
            If Not libExportController Is Nothing Then
                libExportController.CancelExport = True
            End If
        Catch ex As System.Exception
            errorLogWriter.WriteToLog(Me.GetType().ToString(), "CancelTask", ex.Message())
        End Try
        Return Nothing
    End Function

#Region "Export Result"

#Region "Tracking Activity"
    'Tracking Activities

    Private Sub ClearTrackEntries()

        ' Resets every per-source counter and marks the result Incomplete with empty remarks,
        ' ready for the next source.
        _nTotalSize = 0
        _nExportedSize = 0
        _nTotalFiles = 0
        _nFilesExported = 0
        _nTotalFileVersions = 0
        _nFileVersionsExported = 0
        _nTotalFolders = 0
        _nFoldersCreated = 0
        _nFilesIgnored = 0
        _nFilesOverwritten = 0
        _nTotalErrors = 0
        _nExportResult = ExportResult.Incomplete
        _strRemarks = ""
    End Sub

    Private Sub libExportController_UIUpdate(ByVal status As ILibraryExportStatus) Handles libExportController.UIUpdate
        Try
            ' The current source's progress is scaled into its share of the whole run. With
            ' OverallProgressIndex 25, LibrarySourceIndex 2, 40 percent done and
            ' LibrarySourceCount 4, the overall value is 25*2 + 40/4 = 60.
            Dim overallProgress As Single = OverallProgressIndex * LibrarySourceIndex + status.PercentageCompleted / LibrarySourceCount
            ' When only metadata is exported there is no physical destination, so the metadata
            ' file name is shown instead.
            If libExportController.ExportPhysicalFile Then
                _eventSource.OnTaskRunnerStatusUpdate(status.ActionDisplayName, status.Source, status.Destination, status.PercentageCompleted, overallProgress)
            Else
                _eventSource.OnTaskRunnerStatusUpdate(status.ActionDisplayName, status.Source, libExportController.MetadataFileName, status.PercentageCompleted, overallProgress)
            End If
        Catch ex As System.Exception
            ' Exceptions are logged and swallowed, so a failing status listener does not interrupt
            ' the export.
            errorLogWriter.WriteToLog("ExportRunnerDialog", "libExportController_UIUpdate", ex.Message)
        End Try
    End Sub

    Private Sub libExportController_ExportUIUpdate(ByVal status As IExportStatus) Handles libExportController.ExportUIUpdate
        Try
            Dim overallProgress As Single = OverallProgressIndex * LibrarySourceIndex + status.PercentageCompleted / LibrarySourceCount
            ' The status is converted to ILibraryExportStatus to reach Source and Destination. If
            ' it does not implement that interface, the conversion throws and the update is only
            ' logged.
            Dim libStatus As ILibraryExportStatus = status
            If libExportController.ExportPhysicalFile Then
                _eventSource.OnTaskRunnerStatusUpdate(status.ActionDisplayName, libStatus.Source, libStatus.Destination, status.PercentageCompleted, overallProgress)
            Else
                _eventSource.OnTaskRunnerStatusUpdate(status.ActionDisplayName, libStatus.Source, libExportController.MetadataFileName, status.PercentageCompleted, overallProgress)
            End If
        Catch ex As System.Exception
            errorLogWriter.WriteToLog("TaskRunner", "libExportController_ExportUIUpdate", ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Writes one detailed CSV row per tracked action and copies the controller's running totals.
    ''' It counts failures and logs them, then saves the counts for the current library/source pair.
    ''' </summary>
    Private Sub libExportController_Track(ByVal status As ILibraryExportStatus) Handles libExportController.Track
        'Detailed Activity log file
        Dim strActivityLog As New StringBuilder
        Try
            If Not fsActivityLog Is Nothing Then
                If Not LibSourceListItem.SourceUrl Is Nothing Then
                    ' Stripping the prefix assumes Source begins with LibraryUrl. A string no
                    ' longer than the prefix is written as empty. With a 30-character library
                    ' URL and a 45-character source, the last 15 characters are kept.
                    Dim strSource As String = If(status.Source Is Nothing OrElse status.Source.Length <= LibSourceListItem.LibraryUrl.Length, "", status.Source.Substring(LibSourceListItem.LibraryUrl.Length))
                    ' Destination paths drop the task's destination prefix by the same rule that
                    ' is applied to the source.
                    Dim strDestination As String = If(status.Destination Is Nothing OrElse status.Destination.Length <= LibSourceList.DestinationPath.Length, "", status.Destination.Substring(LibSourceList.DestinationPath.Length))
                    strActivityLog.AppendFormat("{0},{1},{2},{3},", Text.DoubleQuotes(LibSourceListItem.LibraryIndex), Text.DoubleQuotes(LibSourceListItem.SourceIndex), Text.DoubleQuotes(strSource), Text.DoubleQuotes(strDestination))
                    strActivityLog.AppendFormat("{0},{1},{2},{3},{4}", Text.DoubleQuotes(status.Size), Text.DoubleQuotes(status.VersionID), Text.DoubleQuotes(status.ActionResult), Text.DoubleQuotes(IIf(status.Metadata Is Nothing, "", status.Metadata)), Text.DoubleQuotes(IIf(status.Remarks Is Nothing, "", status.Remarks)))
                    fsActivityLog.WriteLine(strActivityLog.ToString())
                    fsActivityLog.Flush()

                    ' The controller reports cumulative totals, so they are assigned rather than
                    ' added.
                    _nTotalSize = status.TotalSize
                    _nExportedSize = status.ExportedSize
                    _nTotalFiles = status.TotalFiles
                    _nFilesExported = status.FilesExported
                    _nTotalFileVersions = status.TotalFileVersions
                    _nFileVersionsExported = status.FileVersionsExported
                    _nTotalFolders = status.TotalFolders
                    _nFoldersCreated = status.FoldersCreated
                    _nFilesIgnored = status.FilesIgnored
                    _nFilesOverwritten = status.FilesOverwritten
                    ' A negative ActionResult marks a failed action. It is counted once and also
                    ' written to the error log.
                    If status.ActionResult < 0 Then
                        _nTotalErrors += 1
                        TrackErrorActivityLog(LibSourceListItem.LibraryIndex, LibSourceListItem.SourceIndex, strSource, strDestination, status.VersionID, status.Remarks)
                    End If

                    ' Each tracked item stores Incomplete with this remark. If the run stops
                    ' partway, the last saved count row therefore already reports abnormal
                    ' termination.
                    _nExportResult = ExportResult.Incomplete  'Terminated abnormally
                    _strRemarks = "Terminated abnormally"

                    TrackListItemProcessCount()
                End If
            End If
        Catch ex As System.Exception
            errorLogWriter.WriteToLog("TaskRunner", "libExportController_Track", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Works like Track but for metadata actions. It writes one metadata CSV row, counts negative
    ''' results as errors and copies them to the error log. The totals and the count table are left
    ''' unchanged.
    ''' </summary>
    Private Sub libExportController_MetadataTrack(ByVal status As IMetadataExportStatus) Handles libExportController.MetadataTrack
        'Detailed Activity log file
        Dim strActivityLog As New StringBuilder
        Try
            If Not fsMetadataActivityLog Is Nothing Then
                Dim libStatus As ILibraryExportStatus = status
                ' Results of -513 are neither written nor counted.
                If Not LibSourceListItem.SourceUrl Is Nothing And status.ActionResult <> -513 Then
                    Dim strSource As String
                    Dim strDestination As String
                    If status.Source Is Nothing Then
                        strSource = ""
                    ElseIf status.Source.Length <= LibSourceListItem.LibraryUrl.Length Then
                        strSource = ""
                    Else
                        strSource = status.Source.Substring(LibSourceListItem.LibraryUrl.Length)
                    End If
                    If libStatus.Destination Is Nothing Then
                        strDestination = ""
                    ElseIf libStatus.Destination.Length <= LibSourceList.DestinationPath.Length Then
                        strDestination = ""
                    Else
                        strDestination = libStatus.Destination.Substring(LibSourceList.DestinationPath.Length)
                    End If

                    strActivityLog.AppendFormat("{0},{1},{2},", Text.DoubleQuotes(LibSourceListItem.LibraryIndex), Text.DoubleQuotes(LibSourceListItem.SourceIndex), Text.DoubleQuotes(strSource))
                    strActivityLog.AppendFormat("{0},{1},{2},{3},{4}", Text.DoubleQuotes(libStatus.VersionID), Text.DoubleQuotes(status.ActionName), Text.DoubleQuotes(status.ColumnName), Text.DoubleQuotes(status.ActionResult), Text.DoubleQuotes(status.MetadataRemarks))

                    fsMetadataActivityLog.WriteLine(strActivityLog.ToString())
                    fsMetadataActivityLog.Flush()

                    If status.ActionResult < 0 Then
                        _nTotalErrors += 1
                        ' For these two results the error remark starts with the column name in
                        ' quotes, followed by " - " and the metadata remarks.
                        If status.ActionResult = -502 Or status.ActionResult = -512 Then
                            TrackErrorActivityLog(LibSourceListItem.LibraryIndex, LibSourceListItem.SourceIndex, strSource, strDestination, libStatus.VersionID, Text.Quotes(status.ColumnName) & " - " & status.MetadataRemarks)
                        Else
                            TrackErrorActivityLog(LibSourceListItem.LibraryIndex, LibSourceListItem.SourceIndex, strSource, strDestination, libStatus.VersionID, status.MetadataRemarks)
                        End If
                    End If
                End If
            End If
        Catch ex As System.Exception
            errorLogWriter.WriteToLog("TaskRunner", "libExportController_MetadataTrack", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Static locals keep the last written library/source pair between calls on this instance. A
    ''' new record is added only when the pair differs from the previous one; otherwise the current
    ''' record is updated in place. For pairs (1,1), (1,1), (1,2) two rows result, and the second
    ''' call overwrites the first row's counts. Starting at -1 makes the first call always add a
    ''' row.
    ''' </summary>
    Private Sub TrackListItemProcessCount()
        Static iLastLibraryIndex As Integer = -1
        Static iLastSourceIndex As Integer = -1
        Try
            If Not adoRsActivityCountLog Is Nothing Then
                If adoRsActivityCountLog.IsRecordsetStateOpened Then
                    If Not LibSourceListItem.SourceUrl Is Nothing Then
                        If iLastLibraryIndex <> LibSourceListItem.LibraryIndex Or iLastSourceIndex <> LibSourceListItem.SourceIndex Then
                            'New  Library Selected
                            adoRsActivityCountLog.AddNew()
                            adoRsActivityCountLog.Fields("Library Index") = LibSourceListItem.LibraryIndex
                            adoRsActivityCountLog.Fields("Source Index") = LibSourceListItem.SourceIndex
                            iLastLibraryIndex = LibSourceListItem.LibraryIndex
                            iLastSourceIndex = LibSourceListItem.SourceIndex
                        End If
                        adoRsActivityCountLog.Fields("Total Size") = _nTotalSize
                        adoRsActivityCountLog.Fields("Exported Size") = _nExportedSize
                        adoRsActivityCountLog.Fields("Total Files") = _nTotalFiles
                        adoRsActivityCountLog.Fields("Files Exported") = _nFilesExported
                        adoRsActivityCountLog.Fields("Total File Versions") = _nTotalFileVersions
                        adoRsActivityCountLog.Fields("File Versions Exported") = _nFileVersionsExported
                        adoRsActivityCountLog.Fields("Total Folders") = _nTotalFolders
                        adoRsActivityCountLog.Fields("Folders Created") = _nFoldersCreated
                        adoRsActivityCountLog.Fields("Files Ignored") = _nFilesIgnored
                        adoRsActivityCountLog.Fields("Files Overwritten") = _nFilesOverwritten
                        adoRsActivityCountLog.Fields("Total Errors") = _nTotalErrors
                        ' ExportResult is stored as its integer value in the INTEGER column.
                        adoRsActivityCountLog.Fields("Export Result") = _nExportResult
                        adoRsActivityCountLog.Fields("Remarks") = _strRemarks
                        ' Update commits either the new row or the changes to the current one.
                        adoRsActivityCountLog.Update()
                    End If
                End If
            End If
        Catch ex As System.Exception
            errorLogWriter.WriteToLog("TaskRunner", "TrackListItemProcessCount", ex.Message)
        End Try
    End Sub

    Private Sub TrackErrorActivityLog(ByVal libraryIndex As Integer, ByVal sourceIndex As Integer, ByVal source As String, ByVal destination As String, ByVal versionID As Integer, ByVal remarks As String)
        'ErrorActivityLog.csv
        'Library Index,Source Index,Source,Destination,Version ID,Remarks
        Dim strActivityLog As New StringBuilder
        Try
            If Not fsErrorActivityLog Is Nothing Then
                ' The two indexes are written unquoted, unlike in the other two logs.
                strActivityLog.AppendFormat("{0},{1},{2},{3},{4},{5}", libraryIndex, sourceIndex, Text.DoubleQuotes(source), Text.DoubleQuotes(destination), Text.DoubleQuotes(versionID), Text.DoubleQuotes(remarks))
                fsErrorActivityLog.WriteLine(strActivityLog.ToString())
                fsErrorActivityLog.Flush()
            End If
        Catch ex As System.Exception
            errorLogWriter.WriteToLog("TaskRunner", "TrackErrorActivityLog", ex)
        End Try
    End Sub
#End Region

#End Region

End Class
