Imports Pelvera.SharePoint.Administration
Imports System
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Data
Imports Pelvera.Application.Configuration
Imports System.Windows.Forms
Imports Pelvera.Application


'Class for handling the Tasks
'Class for handling the creating of tasks
Public Class TaskManager
    Implements Pelvera.XPlica.ITaskManager

    'Create task for exporting documents of selected Document libraries
    Function CreateTask() As String Implements Pelvera.XPlica.ITaskManager.CreateTask
        Dim wizard As New WizardContainer()
        Dim Result As Integer = wizard.ShowDialog()
        ' Any way of closing the dialog other than OK yields an empty task name.
        If Result = DialogResult.OK Then
            Return wizard.TaskName
        End If
        Return ""
    End Function

    'Delete task for exporting documents of selected Document libraries
    Function DeleteTask(ByVal taskName As String) As Boolean Implements Pelvera.XPlica.ITaskManager.DeleteTask
        Return Pelvera.XPlica.TaskManagerBase.DeleteTask(taskName)
    End Function

    'Edit task for exporting documents of selected Document libraries
    Function EditTask(ByVal taskName As String) As Boolean Implements Pelvera.XPlica.ITaskManager.EditTask
        Dim wizard As New WizardContainer()
        wizard.LoadExportTaskDetails(taskName)
        Dim Result As Integer = wizard.ShowDialog()
        ' The base edit runs only after the dialog returns OK; otherwise False is returned
        ' without calling it.
        If Result <> DialogResult.OK Then Return False
        Return Pelvera.XPlica.TaskManagerBase.EditTask(taskName)
    End Function

    'Copy task for exporting documents of selected Document libraries with a new name
    Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, ByVal userName As String, ByVal password As String) As Boolean Implements Pelvera.XPlica.ITaskManager.CopyTask
        Dim Model As New WizardModel("XPlicaGlobalSettings.mdb")
        ' Settings are loaded under the source name, and then the model is renamed so the save
        ' writes them under the destination name.
        Model.ExportTaskName = sourceTaskName
        Model.ScheduleSettings.ScheduleTaskDescription = "Copy Task"
        Model.LoadExportSources()
        Model.ExportTaskName = destinationTaskName

        ' Credentials are applied only to scheduled tasks. For an unscheduled copy, userName
        ' and password are ignored.
        If Model.ScheduleSettings.EnableSchedule Then
            Model.ScheduleSettings.UserName = userName
            Model.ScheduleSettings.Password = password
            Model.ScheduleSettings.HasPasswordChanged = True
        End If
        Model.SaveExportSources()

        ' True is returned whenever the save returns without throwing.
        Return True
    End Function

End Class
