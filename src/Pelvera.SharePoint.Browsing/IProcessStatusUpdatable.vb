''' <summary>
''' Contract for objects that raise ProcessStatusUpdate events carrying status text, optionally with
''' a completion percentage.
''' </summary>
Public Interface IProcessStatusUpdatable

    Event ProcessStatusUpdate(ByVal sender As Object, ByVal e As ProcessStatusUpdateEventArgs)

    Overloads Sub OnProcessStatusUpdate(ByVal statusText As String)

    Overloads Sub OnProcessStatusUpdate(ByVal statusText As String, ByVal percentageCompleted As Integer)

End Interface
