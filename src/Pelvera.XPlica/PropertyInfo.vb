''' <summary>
''' One name and value row of a task's properties.
''' </summary>
Public Class PropertyInfo

    Private _name As String
    Private _value As Object

    Public Sub New(ByVal name As String, ByVal value As Object)
        _name = name
        _value = value
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property Value() As Object
        Get
            Return _value
        End Get
    End Property

End Class
