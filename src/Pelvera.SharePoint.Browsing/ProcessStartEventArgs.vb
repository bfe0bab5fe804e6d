' Immutable event data for ProcessStart handlers: an optional process name and an untyped start
' object that the handler must cast itself.
Imports System

Public Class ProcessStartEventArgs
    Inherits EventArgs

    Private _processName As String = Nothing
    Private _processStartInfo As Object

    ''' <summary>
    ''' With this overload, ProcessName returns Nothing rather than an empty string.
    ''' </summary>
    Public Sub New(ByVal processStartInfo As Object)
        _processStartInfo = processStartInfo

    End Sub

    Public Sub New(ByVal processName As String, ByVal processStartInfo As Object)
        _processName = processName
        _processStartInfo = processStartInfo
    End Sub

    Public ReadOnly Property ProcessName() As String
        Get
            Return _processName
        End Get
    End Property

    Public ReadOnly Property ProcessStartInfo() As Object
        Get
            Return _processStartInfo
        End Get
    End Property

End Class
