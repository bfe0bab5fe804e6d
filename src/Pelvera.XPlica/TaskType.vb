''' <summary>
''' The kind of an export task. The value is what the Tasks table keeps in [Task Type] and what
''' the task history reads back from it.
''' </summary>
Public Enum TaskType
    ''' <summary>No kind chosen yet.</summary>
    TreeViewPopulateTask = 0
    ''' <summary>Exports library documents to another SharePoint library.</summary>
    SharePoint = 1
    ''' <summary>Exports library documents to the file system.</summary>
    FileSystem = 2
End Enum
