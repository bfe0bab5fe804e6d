''' <summary>
''' Event data through which a handler can replace the column-header list, which is stored as a
''' shallow copy.
''' </summary>
Public Class BeforeFilesLoadEventArgs
    Inherits EventArgs

    Friend _columnHeaderList As ArrayList

    Public Sub New()
        _columnHeaderList = New ArrayList
    End Sub

    Public WriteOnly Property ColumnHeaderList() As ArrayList
        Set(ByVal value As ArrayList)
            _columnHeaderList = CType(value.Clone, ArrayList)
        End Set
    End Property

End Class
