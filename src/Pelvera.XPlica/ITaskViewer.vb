''' <summary>
''' A view of a task that fills a grid.
''' </summary>
Public Interface ITaskViewer
    Sub Initialize(ByVal ContentGrid As AxVSFlex7U.AxVSFlexGrid)
    Sub Load()
End Interface

''' <summary>
''' The summary of a task, shown in a grid: Initialize with the grid, then Load.
''' </summary>
Public Interface ITaskSummaryViewer
    Inherits ITaskViewer
    Property TaskName() As String
End Interface

''' <summary>
''' The details of a task.
''' </summary>
Public Interface ITaskDetailsViewer
    Inherits ITaskViewer
    Property TaskName() As String
End Interface
