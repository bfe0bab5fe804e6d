Imports System.IO
Imports Pelvera.Application.Data

''' <summary>
''' What the task managers of every kind share: the Tasks table of XPlicaGlobalSettings.mdb (in
''' the current directory), the scheduled jobs of the tasks, and the status text the program shows
''' while a part works.
''' </summary>
Public Class TaskManagerBase

    Private Const GlobalSettingsFile As String = "XPlicaGlobalSettings.mdb"

    Private Shared _runTaskNow As Boolean

    ''' <summary>
    ''' Status texts for the program to show (its status bar or splash); the program subscribes.
    ''' </summary>
    Public Shared Event ProcessStatusUpdate(ByVal statusText As String)

    ''' <summary>Set by a wizard when its task is to run as soon as it is saved.</summary>
    Public Shared Property RunTaskNow() As Boolean
        Get
            Return _runTaskNow
        End Get
        Set(ByVal Value As Boolean)
            _runTaskNow = Value
        End Set
    End Property

    ''' <summary>Passes a status text to the program; "" clears it.</summary>
    Public Shared Sub OnProcessStatusUpdate(ByVal statusText As String)
        RaiseEvent ProcessStatusUpdate(statusText)
    End Sub

    ''' <summary>True when the Tasks table holds a task of that name (case ignored).</summary>
    Public Shared Function IsTaskExists(ByVal taskName As String) As Boolean
        Return FindTaskName(taskName) IsNot Nothing
    End Function

    ''' <summary>
    ''' Deletes the task's row from Tasks, which removes its settings through the tables' ON
    ''' DELETE CASCADE, and its scheduled job. False when there is no such task or the delete
    ''' failed.
    ''' </summary>
    Public Shared Function DeleteTask(ByVal taskName As String) As Boolean
        Dim storedName As String = FindTaskName(taskName)
        Dim connection As AdoConnection = Nothing

        If storedName Is Nothing Then Return False
        Try
            connection = New AdoConnection(GlobalSettingsFile)
            If Not connection.Open() Then Return False
            connection.Execute("Delete From Tasks Where [Task Name]=@p0", storedName)
        Catch ex As Exception
            ErrorLog.WriteToLog("TaskManagerBase", "DeleteTask", storedName, ex.Message)
            Return False
        Finally
            CloseConnection(connection)
        End Try

        ScheduleTaskSettings.DeleteScheduledJob(storedName)
        Return True
    End Function

    ''' <summary>
    ''' Records that the task was edited: its [Last Modified] becomes now. False when there is no
    ''' such task.
    ''' </summary>
    Public Shared Function EditTask(ByVal taskName As String) As Boolean
        Dim connection As AdoConnection = Nothing
        Dim tasks As AdoRecordset = Nothing

        Try
            If Not File.Exists(GlobalSettingsFile) Then Return False
            connection = New AdoConnection(GlobalSettingsFile)
            If Not connection.Open() Then Return False
            tasks = New AdoRecordset(connection)
            If tasks.Open("Select * From Tasks") Then
                Do Until tasks.EOF
                    If String.Compare(CStr(tasks.Fields("Task Name")), taskName, True) = 0 Then
                        tasks.Fields("Last Modified") = Now
                        tasks.Update()
                        Return True
                    End If
                    tasks.MoveNext()
                Loop
            End If
            Return False
        Catch ex As Exception
            ErrorLog.WriteToLog("TaskManagerBase", "EditTask", taskName, ex.Message)
            Return False
        Finally
            If tasks IsNot Nothing AndAlso tasks.IsRecordsetStateOpened Then
                tasks.Close()
            End If
            CloseConnection(connection)
        End Try
    End Function

    ''' <summary>
    ''' The name as Tasks keeps it, found without regard to case, or Nothing. A missing settings
    ''' file means there are no tasks; it is not created here.
    ''' </summary>
    Private Shared Function FindTaskName(ByVal taskName As String) As String
        Dim connection As AdoConnection = Nothing
        Dim tasks As AdoRecordset = Nothing

        If taskName Is Nothing OrElse Not File.Exists(GlobalSettingsFile) Then Return Nothing
        Try
            connection = New AdoConnection(GlobalSettingsFile)
            If Not connection.Open() OrElse Not connection.IsTableExists("Tasks") Then Return Nothing
            tasks = New AdoRecordset(connection)
            If tasks.Open("Select [Task Name] From Tasks") Then
                Do Until tasks.EOF
                    If String.Compare(CStr(tasks.Fields("Task Name")), taskName.Trim, True) = 0 Then
                        Return CStr(tasks.Fields("Task Name"))
                    End If
                    tasks.MoveNext()
                Loop
            End If
            Return Nothing
        Catch ex As Exception
            ErrorLog.WriteToLog("TaskManagerBase", "IsTaskExists", taskName, ex.Message)
            Return Nothing
        Finally
            If tasks IsNot Nothing AndAlso tasks.IsRecordsetStateOpened Then
                tasks.Close()
            End If
            CloseConnection(connection)
        End Try
    End Function

    Private Shared Sub CloseConnection(ByVal connection As AdoConnection)
        If connection IsNot Nothing AndAlso connection.IsConnectionStateOpened Then
            connection.Close()
        End If
    End Sub

End Class
