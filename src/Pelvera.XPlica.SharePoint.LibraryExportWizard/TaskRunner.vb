' Runs an export task and prepares its activity log. CreateTaskActivityPersistance comes first: it
' records the log locations, verifies the log database, adds the columns and tables the export
' logs to, and writes headers for two CSV logs. RunTask then saves the task's settings into that
' log database, builds an ExportController over the same paths and runs it. Each OnChange status
' is relayed through the event source, and CancelTask flags the controller while it runs. RunTask,
' CreateTaskActivityPersistance and UpdateTaskSettings write errors to the error log instead of
' raising them.
Imports Pelvera.Application.Data
Imports System.IO
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Logging
Imports System
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices


Public Class TaskRunner
    Implements ITaskRunner

#Region "..Declarations.."

    Private WithEvents exportController As Exporting.ExportController
    Private m_TaskRunnerStatusUpdateEventSource As TaskRunnerStatusUpdateEventSource = New TaskRunnerStatusUpdateEventSource()
    Private objExportSettings As Exporting.ExportSettings

    Private mStrActivityLogPath As String
    Private mStrActivityLogFileName As String
    Private mStrActivityLogFilePath As String
    Private mStrActivityLogBaseFile As String

#End Region

#Region "..Constructor.."

#End Region

#Region "..ITaskRunner Implementation.."

    Public ReadOnly Property TaskRunnerEventSource() As TaskRunnerStatusUpdateEventSource Implements ITaskRunner.TaskRunnerEventSource
        Get
            Try
10:                 Return m_TaskRunnerStatusUpdateEventSource
            Catch ex As System.Exception
                ' Err.Erl reports the last numbered line label reached, so the labels such as 10:
                ' let the log show how far a method got.
                ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
            End Try
        End Get
    End Property

    Public Function CloseTaskActivityPersistance() As Boolean Implements ITaskRunner.CloseTaskActivityPersistance
        Return True
    End Function

    Public Function CreateTaskActivityPersistance(ByVal activityLogPath As String, ByVal activityLogBaseFile As String) As Boolean Implements ITaskRunner.CreateTaskActivityPersistance
        ' Each later step runs only if the earlier ones succeed, since any failure jumps to the
        ' Catch. That covers the verify, the ALTER and CREATE statements that add Remarks, count
        ' columns, tblColumnLog and tblStatusLog, and the CSV headers.
        Try
            mStrActivityLogPath = activityLogPath
            mStrActivityLogBaseFile = activityLogBaseFile
            ' The base file path is split at its last backslash: "C:\Logs\Task1.mdb" gives folder
            ' "C:\Logs" and file "Task1.mdb". With no backslash, InStrRev gives 0, and Mid with
            ' length -1 throws, which is logged and ends the method.
            mStrActivityLogFilePath = Mid(activityLogBaseFile, 1, InStrRev(activityLogBaseFile, "\") - 1)
            mStrActivityLogFileName = Mid(activityLogBaseFile, InStrRev(activityLogBaseFile, "\") + 1)
30:             Dim exportManager As ExportManager = New ExportManager(mStrActivityLogFilePath, mStrActivityLogFileName)
40:             exportManager.VerifyDatabase()
50:             exportManager = Nothing
60:             Dim activityLog As AdoConnection = New AdoConnection(mStrActivityLogBaseFile)
70:             activityLog.Open()
80:             activityLog.Execute("Alter table LibrarySourceLists_ToSharePoint Add Remarks Memo")
90:             activityLog.Execute("Alter table LibraryDestinationLists_ToSharePoint Add Remarks Memo, [Total Folders] Number, [Total Files] Number, [Total Versions] Number, [Total Size] Number, [Files Created] Number, [Versions Created] Number, [Files Ignored] Number, [Errors] Number, [Uploaded Size] Number")
100:            activityLog.Execute("Create Table tblColumnLog ([Source Index] Integer, [Dest Index] Integer, [Column Name] Text(255), [Data Type] Text(255), Remarks Memo)")
110:            activityLog.Execute("Create Table tblStatusLog ([Source Index] Integer, [Dest Index] Integer, [Remarks] Text(255))")
120:            CreateCSVLogFiles()
130:            activityLog.Close()
140:            activityLog = Nothing
        Catch ex As System.Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Function

    Public Function RunTask(ByVal taskName As String) As RunTaskResult Implements ITaskRunner.RunTask
        Try
            ' Cancel stays disabled while the settings load. It is enabled below only once exportController
            ' exists, so CancelTask has a controller to flag.
            m_TaskRunnerStatusUpdateEventSource.OnTaskRunnerCancel(False)
            m_TaskRunnerStatusUpdateEventSource.OnTaskRunnerStatusUpdate("Loading task settings. Please wait...", "", "", 0, 0)
            ' Runs before the controller is built. It relies on mStrActivityLogBaseFile, which
            ' CreateTaskActivityPersistance set.
            UpdateTaskSettings(taskName)
            ' The settings come from the first command-line argument, not from taskName; taskName
            ' only names the copy saved by UpdateTaskSettings.
            objExportSettings = New Exporting.ExportSettings( _
            System.Environment.CurrentDirectory & "\" & "XPlicaGlobalSettings.mdb", _
            System.Environment.GetCommandLineArgs()(1))

            exportController = New Exporting.ExportController(objExportSettings, mStrActivityLogPath, mStrActivityLogBaseFile)
            m_TaskRunnerStatusUpdateEventSource.OnTaskRunnerCancel(True)
            Dim returnValue As RunTaskResult = exportController.BeginExport()
            ' IsCancelled is read before the reference is cleared, so a cancel flagged during
            ' BeginExport turns any result into Cancelled.
            Dim LblnIsCancelled As Boolean = exportController.IsCancelled
            ' With the field cleared, later CancelTask calls do nothing.
            exportController = Nothing
            If LblnIsCancelled Then
                Return RunTaskResult.Cancelled
            Else
                Return returnValue
            End If
        Catch ex As System.Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Function

    Public Function CancelTask() As Boolean Implements ITaskRunner.CancelTask
        ' Acts only while RunTask holds a controller, and returns False either way.
        If Not IsNothing(exportController) Then
            exportController.IsCancelled = True
            m_TaskRunnerStatusUpdateEventSource.OnTaskRunnerCancel(False)
        End If
        Return False
    End Function

#End Region

#Region "..Helper Functions.."

    ''' <summary>
    ''' Opens the global settings named by the first command-line argument and sets DatabasePath to
    ''' the activity log base file before SaveAs(TaskName). It therefore depends on
    ''' CreateTaskActivityPersistance having recorded that path.
    ''' </summary>
    Private Sub UpdateTaskSettings(ByVal TaskName As String)
        Try
10:            Dim ObjExportSettings As Exporting.ExportSettings = New Exporting.ExportSettings( _
           System.Environment.CurrentDirectory & "\" & "XPlicaGlobalSettings.mdb", _
           System.Environment.GetCommandLineArgs()(1))
20:            ObjExportSettings.DatabasePath = mStrActivityLogBaseFile
30:            ObjExportSettings.SaveAs(TaskName)
40:            ObjExportSettings.Dispose()
50:            ObjExportSettings = Nothing
        Catch ex As System.Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodBase.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' File.CreateText overwrites existing files, so each call restarts both logs with only a
    ''' header row. The two headers differ only in their last column. Errors here propagate to
    ''' CreateTaskActivityPersistance's Catch.
    ''' </summary>
    Private Sub CreateCSVLogFiles()
        Dim writer As TextWriter = File.CreateText(mStrActivityLogPath & "\DetailedActivityLog.CSV")
        writer.WriteLine("""Source Index"", ""Dest Index"", ""Dest Location Index"", ""Item Index"", ""SNo"", ""Version No"", ""Source Path"", ""Destination Path"", ""Size"",  ""Destination Version"", ""Remarks""")
        writer.Close()
        writer = File.CreateText(mStrActivityLogPath & "\ActivityErrors.CSV")
        writer.WriteLine("""Source Index"", ""Dest Index"", ""Dest Location Index"", ""Item Index"", ""SNo"", ""Version No"", ""Source Path"", ""Destination Path"", ""Size"",  ""Destination Version"", ""Error Description""")
        writer.Close()
    End Sub

#End Region

#Region "..Globals.."

    Private Sub exportController_OnChange(ByVal status As Exporting.CurrentStatus) Handles exportController.OnChange
        ' CInt rounds the percentages to the nearest whole number, with halves going to even, so
        ' 42.5 becomes 42 and 43.5 becomes 44.
        m_TaskRunnerStatusUpdateEventSource.OnTaskRunnerStatusUpdate(status.Action, status.Source, status.Destination, CInt(status.Percentage), CInt(status.OverallPercentage()))
        ' Lets pending window messages, such as a cancel click, be handled while the export is
        ' still running.
        System.Windows.Forms.Application.DoEvents()

    End Sub


#End Region

End Class
