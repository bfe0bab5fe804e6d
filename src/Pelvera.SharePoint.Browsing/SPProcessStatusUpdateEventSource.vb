''' <summary>
''' The percentage starts at 0 and is never reset, so a reused source starts from its last reported
''' value.
''' </summary>
Friend Class SPProcessStatusUpdateEventSource
    Implements IProcessStatusUpdatable

    Public Event ProcessStatusUpdate As IProcessStatusUpdatable.ProcessStatusUpdateEventHandler Implements IProcessStatusUpdatable.ProcessStatusUpdate

    ' Holds the previous percentage complete value if this is not 
    ' a valid value then the control will consider the previous value 
    Private previousPercentageCompleted As Integer = 0

    ' Status text update event triggered with the previous value of percentage completed from the previous update
    Public Sub OnProcessStatusUpdate(ByVal statusText As String) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, previousPercentageCompleted))
    End Sub

    ' Status text update event triggered with new value of percentage completed
    Public Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer) Implements IProcessStatusUpdatable.OnProcessStatusUpdate
        ' Values outside 0 to 100 are ignored and the last accepted value is sent instead. For
        ' example, 40 and then 150 reports 40 both times.
        If (percentageCompleted >= 0) And (percentageCompleted <= 100) Then
            previousPercentageCompleted = percentageCompleted
        End If
        RaiseEvent ProcessStatusUpdate(Me, New ProcessStatusUpdateEventArgs(statusText, previousPercentageCompleted))
    End Sub

End Class
