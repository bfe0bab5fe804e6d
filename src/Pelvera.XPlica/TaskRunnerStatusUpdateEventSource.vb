''' <summary>
''' Passes a task runner's progress to the host that shows it: the action, the item's source and
''' destination, the item's and the whole run's percentage, and whether the run can be cancelled
''' now.
''' </summary>
Public Class TaskRunnerStatusUpdateEventSource

    Public Event TaskRunnerStatusUpdate(ByVal action As String, ByVal source As String, ByVal destination As String, ByVal currentPercentage As Integer, ByVal overallPercentage As Integer)
    Public Event TaskRunnerCancel(ByVal canCancel As Boolean)

    Public Sub New()
    End Sub

    ''' <summary>The whole run's percentage may come as a fraction; it is passed on whole.</summary>
    Public Sub OnTaskRunnerStatusUpdate(ByVal action As String, ByVal source As String, ByVal destination As String, ByVal currentPercentage As Integer, ByVal overallPercentage As Single)
        RaiseEvent TaskRunnerStatusUpdate(action, source, destination, currentPercentage, CInt(Math.Floor(overallPercentage)))
    End Sub

    Public Sub OnTaskRunnerCancel(ByVal canCancel As Boolean)
        RaiseEvent TaskRunnerCancel(canCancel)
    End Sub

End Class
