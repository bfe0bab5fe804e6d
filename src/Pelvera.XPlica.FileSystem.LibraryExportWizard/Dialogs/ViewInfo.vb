' Holds a view's display title with its GUID, and shows only the title when converted to text.
Namespace Dialogs

    ''' <summary>
    ''' Represent the info about view - title, guid
    ''' </summary>
    Public Structure ViewInfo
        Public Title As String
        Public [Guid] As System.Guid
        Public Sub New(ByVal viewTitle As String, ByVal viewGuid As System.Guid)
            Me.Guid = viewGuid
            Me.Title = viewTitle
        End Sub
        ''' <summary>
        ''' A default-constructed value has a Nothing title, so this returns Nothing.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Title
        End Function

    End Structure

End Namespace
