''' <summary>
''' Adds a cursor over a task's items with a read flag per item. DoNext and DoPrevious return False
''' instead of moving when CanMoveNext or CanMovePrevious is False, so callers can test first or
''' just check the result.
''' </summary>
Public Interface ITaskActivityController
    Inherits ITaskHistory

    ''' <summary>
    ''' Gets the unread item count
    ''' </summary>
    ReadOnly Property UnreadItemCount() As Integer

    ''' <summary>
    ''' Revers the read/unread flag of the current item of task
    ''' </summary>
    Sub SetFlagAsRead()

    ''' <summary>
    ''' If there's next item, then moves cursor to next item
    ''' </summary>
    ''' <returns>if moved to next item, then true is returned. Otherwise, false.</returns>
    Function DoNext() As Boolean

    ''' <summary>
    ''' If there's previous item, then moves cursor to previous item
    ''' </summary>
    ''' <returns>if moved to previous item, then true is returned. Otherwise, false.</returns>
    Function DoPrevious() As Boolean

    ''' <summary>
    ''' Finds out if there's a next item
    ''' </summary>
    ''' <returns>if there's a next item, then return true. Otherwise, false.</returns>
    Function CanMoveNext() As Boolean

    ''' <summary>
    ''' Finds out if there's a previous item
    ''' </summary>
    ''' <returns>if there's a previous item, then return true. Otherwise, false.</returns>
    Function CanMovePrevious() As Boolean

End Interface
