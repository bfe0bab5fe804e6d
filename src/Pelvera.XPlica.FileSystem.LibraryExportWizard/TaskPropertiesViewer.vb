' Builds a list of label/value pairs that describe an export task. LoadProperties reads the task's
' settings through a WizardModel and turns its flags into readable entries. If the task is
' registered with the scheduler, it then adds schedule details obtained from a late-bound COM job
' scheduler. Callers read TaskPropertyList, which hands back a shallow copy, so they cannot add to
' or remove from the internal list. Failures are written to the error log rather than thrown.
Imports System
Imports System.Collections
Imports Pelvera.Application.Logging
Imports Pelvera.SharePoint.Administration
Imports Microsoft.VisualBasic


Public Class TaskPropertiesViewer : Implements ITaskProperties

#Region " Private Variables"
    Private _taskName As String
    Private Const _GlobalSettingsFile As String = "XPlicaGlobalSettings.mdb"
    Private _model As WizardModel
    ''' <summary>
    ''' Cleared on each successful LoadProperties, so repeated loads do not duplicate entries.
    ''' </summary>
    Private _taskPropertyList As New ArrayList
#End Region

#Region " ITaskProperties "

#Region " Properties "

#Region " TaskName "
    Public Property TaskName() As String Implements ITaskProperties.TaskName
        Get
            Return _taskName
        End Get
        Set(ByVal Value As String)
            _taskName = Value
        End Set
    End Property

#End Region

#Region " TaskPropertyList "
    ''' <summary>
    ''' 	Returns a copy of the ArrayList object which 
    '''		contains the properties of the task
    ''' </summary>
    ReadOnly Property TaskPropertyList() As ArrayList Implements ITaskProperties.TaskPropertyList
        Get
            Return CType(_taskPropertyList.Clone(), ArrayList)
        End Get
    End Property
#End Region

#End Region

#Region " LoadProperties "

    ''' <summary>
    '''     Loads the properties of the task which is selected by the user.
    ''' </summary>
    Public Sub LoadProperties() Implements ITaskProperties.LoadProperties
        'Task Properties List
        Dim _scheduleInfo As Object
        Dim scheduledTask As Object
        Dim nextRunTime As Object = Nothing
        Dim _JobScheduler As Object

        Try
            _model = New WizardModel(_GlobalSettingsFile)
            _model.ExportTaskName = _taskName


            ' If this throws, the outer Catch logs it before the Clear below, so the previous list
            ' is left unchanged.
            _model.LoadExportTaskProperties()

            _taskPropertyList.Clear()

            Dim optionText As String

            ' Worked cases: both flags true gives "both"; only ExportPhysicalFile true gives
            ' "physical files only"; anything else, including both false, gives "metadata only".
            If _model.CreateMetadataFile And _model.ExportPhysicalFile Then
                optionText = "Export both physical files and metadata"
            ElseIf _model.ExportPhysicalFile Then
                optionText = "Export physical files only"
            Else
                optionText = "Export metadata only"
            End If

            _taskPropertyList.Add(New PropertyInfo("Export Option", optionText))

            ' A File Settings entry appears only when overwriting is on, and its wording follows
            ' whether physical files are exported.
            If _model.OverwriteExisting Then
                If _model.ExportPhysicalFile Then
                    optionText = "Overwrite files if it already exists in the destination location"
                Else
                    optionText = "Overwrite metadata file if it already exists in the destination location"
                End If
                _taskPropertyList.Add(New PropertyInfo("File Settings", optionText))
            End If


            ' A separate Try, so a scheduler failure still keeps the option entries already added;
            ' the failure is logged on its own.
            Try
                ' CreateObject binds by ProgID at run time, so every member used on these Object
                ' variables is resolved late.
                _JobScheduler = CreateObject("VSSSCHEDULEMGR.JobScheduler")
                _JobScheduler.ScheduleHandle = "VSSSCHEDULEMGRLIB_1286"
                ' Schedule rows are added only for tasks that ScheduleTaskSettings reports as
                ' existing.
                If Not _JobScheduler Is Nothing And ScheduleTaskSettings.IsTaskExists(_taskName, True) Then
                    scheduledTask = _JobScheduler.EditTask(_taskName)
                    If Not scheduledTask Is Nothing Then
                        _scheduleInfo = scheduledTask.GetSchedules(nextRunTime)
                        ' Only the first element of the returned schedule array is shown as the
                        ' Schedule text.
                        _taskPropertyList.Add(New PropertyInfo("Schedule", _scheduleInfo(0)))
                        _scheduleInfo = Nothing
                        _taskPropertyList.Add(New PropertyInfo("Next Run Time", ScheduleTaskSettings.GetNextRunTime(scheduledTask)))
                        _taskPropertyList.Add(New PropertyInfo("Last Run Time", ScheduleTaskSettings.GetLastRunTime(scheduledTask)))
                        _taskPropertyList.Add(New PropertyInfo("Last Run Status", ScheduleTaskSettings.GetLastRunStatusDescription(scheduledTask)))
                        scheduledTask = Nothing
                    End If
                    _JobScheduler = Nothing
                End If
            Catch ex As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskDetailsViewer", "LoadProperties", ex.Message)
            Finally
                ' Releases the COM references whether or not the scheduler calls succeeded.
                scheduledTask = Nothing
                _JobScheduler = Nothing
            End Try

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskDetailsViewer", "LoadProperties", ex.Message)
        End Try
    End Sub

#End Region

#End Region

End Class
