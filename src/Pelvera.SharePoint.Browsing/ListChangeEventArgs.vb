' Event data carrying the SharePoint list that became current, set once at construction and
' exposed read-only.
Imports Microsoft.SharePoint

Public Class ListChangeEventArgs
    Inherits System.EventArgs

    Sub New(ByVal currentList As SPList)
        _currentList = currentList
    End Sub

    Private _currentList As SPList

    ReadOnly Property CurrentList() As SPList
        Get
            Return _currentList
        End Get
    End Property
End Class
