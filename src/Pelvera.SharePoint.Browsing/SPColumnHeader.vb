' Defines a column header that also records a SharePoint field type. SPListView reads that type
' when the column is clicked, to choose date ordering or numeric-or-text ordering.
Imports Microsoft.SharePoint
Imports System.Windows.Forms

Public Class SPColumnHeader
    Inherits System.Windows.Forms.ColumnHeader

    Private _columnType As SPFieldType = SPFieldType.Text

    Public Sub New(ByVal text As String, ByVal width As Integer, ByVal columnType As SPFieldType)
        MyBase.New()
        Me.Text = text
        Me.TextAlign = HorizontalAlignment.Left
        Me.Width = width
        _columnType = columnType
    End Sub

    Public Property ColumnType() As SPFieldType
        Get
            Return _columnType
        End Get
        Set(ByVal value As SPFieldType)
            _columnType = value
        End Set
    End Property

End Class
