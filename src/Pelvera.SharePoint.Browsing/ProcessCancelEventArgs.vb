' Passes a process name to cancel handlers and collects their cancel decision.
Imports System

Public Class ProcessCancelEventArgs
    Inherits EventArgs

    Friend _cancel As Boolean
    Friend _processName As String

    Friend Sub New(ByVal processName As String, ByVal cancel As Boolean)
        _processName = processName
        _cancel = cancel
    End Sub

    Public ReadOnly Property ProcessName() As String
        Get
            Return _processName
        End Get
    End Property

    ''' <summary>
    ''' Handlers set it; the dialog then reads _cancel directly: True aborts the worker, False
    ''' resumes it.
    ''' </summary>
    Public WriteOnly Property Cancel() As Boolean
        Set(ByVal value As Boolean)
            _cancel = value
        End Set
    End Property


End Class
