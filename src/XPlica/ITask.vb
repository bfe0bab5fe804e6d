Imports Pelvera.XPlica

''' <summary>
''' Base contract: every task exposes a name and a type.
''' </summary>
Public Interface ITask

    ''' <summary>
    ''' Name of the task
    ''' </summary>
    ReadOnly Property TaskName() As String

    ''' <summary>
    ''' Type of the task
    ''' </summary>
    ReadOnly Property TaskType() As TaskType

End Interface
