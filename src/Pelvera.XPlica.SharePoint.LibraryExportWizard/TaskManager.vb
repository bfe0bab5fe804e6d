' Implements task maintenance by handing each operation to ExportManager or TaskManagerBase. Copy,
' create and edit each open a new ExportManager on XPlicaGlobalSettings.mdb in the process's
' current working directory, so their results depend on that directory at call time. Delete goes
' through the shared TaskManagerBase.DeleteTask instead. No state is kept between calls.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.XPlica.SharePoint.Exporting

Public Class TaskManager
    Implements ITaskManager

#Region "..Constructor.."


#End Region

#Region "..ITaskManager Implementation.."

    Public Function CopyTask(ByVal sourceTaskName As String, ByVal destinationTaskName As String, _
        ByVal userName As String, ByVal password As String) As Boolean Implements ITaskManager.CopyTask
        ' The With block returns ExportManager's result directly, and the instance is not kept
        ' after the call.
        With New ExportManager(System.Environment.CurrentDirectory, "XPlicaGlobalSettings.mdb")
            Return .CopyTask(sourceTaskName, destinationTaskName, userName, password)
        End With
    End Function

    Public Function CreateTask() As String Implements ITaskManager.CreateTask
        With New ExportManager(System.Environment.CurrentDirectory, "XPlicaGlobalSettings.mdb")
            Return .CreateTask()
        End With
    End Function

    Public Function DeleteTask(ByVal taskName As String) As Boolean Implements ITaskManager.DeleteTask
        Return TaskManagerBase.DeleteTask(taskName)
    End Function

    Public Function EditTask(ByVal taskName As String) As Boolean Implements ITaskManager.EditTask
        With New ExportManager(System.Environment.CurrentDirectory, "XPlicaGlobalSettings.mdb")
            Return .EditTask(taskName)
        End With
    End Function

#End Region

End Class
