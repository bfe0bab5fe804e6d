Imports System.Security.Principal

''' <summary>
''' What the current user may do on this SharePoint server.
''' </summary>
Public NotInheritable Class ServerRegistry

    Private Sub New()
    End Sub

    ''' <summary>
    ''' True when the user runs as an administrator of this machine, which gives full control of
    ''' the server's content.
    ''' </summary>
    Public Shared ReadOnly Property DoesUserHaveFullControl() As Boolean
        Get
            Try
                Return New WindowsPrincipal(WindowsIdentity.GetCurrent()).IsInRole(WindowsBuiltInRole.Administrator)
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

End Class
