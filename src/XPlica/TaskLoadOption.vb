''' <summary>
''' Chooses whether task details, task history, or both get loaded.
''' </summary>
Public Enum TaskLoadOption
    LoadBothTaskDetailsAndTaskHistory
    LoadTaskDetailsOnly
    LoadTaskHistoryOnly
End Enum
