' Event data for a file about to be added, letting a handler supply that file's column values. The
' setter stores a shallow copy, and assigning Nothing throws.
Imports Microsoft.SharePoint

Public Class BeforeFileAddEventArgs
    Inherits EventArgs

    Private _file As SPFile
    Friend _columnList As ArrayList

    Public Sub New(ByVal file As SPFile)
        _file = file
        _columnList = New ArrayList
    End Sub

    Public WriteOnly Property ColumnList() As ArrayList
        Set(ByVal value As ArrayList)
            _columnList = CType(value.Clone, ArrayList)
        End Set
    End Property

    Public ReadOnly Property File() As SPFile
        Get
            Return _file
        End Get
    End Property

End Class
