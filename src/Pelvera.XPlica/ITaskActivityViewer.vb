''' <summary>
''' The activity log of one run of a task, shown as pages.
''' </summary>
Public Interface ITaskActivityViewer
    Property TaskName() As String
    ''' <summary>The folder of the run's activity log.</summary>
    Property ActivityLogPath() As String
    ''' <summary>The pages of the log, each an ActivityPageView.</summary>
    ReadOnly Property TaskActivityPages() As ArrayList
    Sub Initialize(ByVal pageViewName As String)
    Sub Load(ByVal pageViewName As String)
    ''' <summary>Returns True when loading the page was cancelled.</summary>
    Function CancelLoad(ByVal pageViewName As String) As Boolean
End Interface
