''' <summary>
''' The name and value rows that describe a saved task.
''' </summary>
Public Interface ITaskProperties
    Property TaskName() As String
    ''' <summary>The rows, each a PropertyInfo.</summary>
    ReadOnly Property TaskPropertyList() As ArrayList
    Sub LoadProperties()
End Interface
