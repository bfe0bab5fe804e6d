''' <summary>
''' Event data for a status update: a status text plus a completion percentage, which the
''' one-argument constructor sets to 0. Both values are fixed at construction and exposed only
''' through read-only properties.
''' </summary>
Public Class ProcessStatusUpdateEventArgs
    Inherits System.EventArgs

    Sub New(ByVal statusText As String)
        _statusText = statusText
        _percentageCompleted = 0
    End Sub

    Sub New(ByVal statusText As String, ByVal percentageCompleted As Integer)
        _statusText = statusText
        _percentageCompleted = percentageCompleted
    End Sub

    Private _statusText As String
    Private _percentageCompleted As Integer

    ReadOnly Property StatusText() As String
        Get
            Return _statusText
        End Get
    End Property

    ReadOnly Property PercentageCompleted() As Integer
        Get
            Return _percentageCompleted
        End Get
    End Property

End Class
