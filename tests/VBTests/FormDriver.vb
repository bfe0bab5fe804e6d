Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Plays the person and the window manager for tests of forms under Xvfb, which runs no window
''' manager: each form that opens while it runs is activated, then handed to Drive (posted, so a
''' modal dialog that it opens does not hold up the timer), or closed when there is no Drive.
''' </summary>
Public NotInheritable Class FormDriver
    Implements IDisposable

    Private WithEvents _timer As New Timer With {.Interval = 50}
    Private ReadOnly _seen As New HashSet(Of Form)
    Private Shared ReadOnly OnActivated As MethodInfo = GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance)

    ''' <summary>The type names of the forms that opened, in order.</summary>
    Public ReadOnly Opened As New List(Of String)

    ''' <summary>Works the form that opened; Nothing closes each form at once.</summary>
    Public Drive As Action(Of Form)

    Public Sub New(Optional ByVal drive As Action(Of Form) = Nothing)
        Me.Drive = drive
        For Each form As Form In Application.OpenForms
            _seen.Add(form)
        Next
        _timer.Start()
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
        For Each form As Form In Application.OpenForms.Cast(Of Form).ToList()
            If form.Visible AndAlso _seen.Add(form) Then
                Opened.Add(form.GetType().Name)
                form.BeginInvoke(New MethodInvoker(Sub()
                                                       OnActivated.Invoke(form, New Object() {EventArgs.Empty})
                                                       If Drive Is Nothing Then form.Close() Else Drive(form)
                                                   End Sub))
            End If
        Next
    End Sub

    ''' <summary>The named control of the form, found among all its children.</summary>
    Public Shared Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        Return CType(form.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Lets the forms work until the condition holds or the time is up.</summary>
    Public Shared Sub WaitUntil(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 30)
        Dim until As Date = Now.AddSeconds(seconds)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _timer.Dispose()
    End Sub
End Class
