''' <summary>
''' Times are exposed as formatted strings, not DateTime values. Remarks and Unread apply to the
''' currently selected item.
''' </summary>
Public Interface ITaskHistory
    Inherits ITask

    ''' <summary>
    ''' Start time of task
    ''' </summary>
    ReadOnly Property StartTime() As String

    ''' <summary>
    ''' End time of task
    ''' </summary>
    ReadOnly Property EndTime() As String

    ''' <summary>
    ''' Time elapsed by the task
    ''' </summary>
    ReadOnly Property ElapsedTime() As String

    ''' <summary>
    ''' Remarks of the selected item of task
    ''' </summary>
    ReadOnly Property Remarks() As String

    ''' <summary>
    ''' Log path
    ''' </summary>
    ReadOnly Property ActivityLogPath() As String

    ''' <summary>
    ''' Gets or sets flag of the selected item of task
    ''' </summary>
    Property Unread() As Boolean

End Interface
