Imports System.IO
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

''' <summary>
''' A test that works forms as a person does: each form that opens is handed to the handler for its
''' type name, a message box is answered Yes (or its first button) with its text kept, and any
''' other form is closed. What goes wrong in a handler is thrown again after the action.
''' </summary>
Public MustInherit Class FormScript

    Protected ReadOnly handlers As New Dictionary(Of String, Action(Of Form))
    Protected ReadOnly messages As New List(Of String)
    Private failure As Exception

    ''' <summary>Runs the action while the handlers work the forms it opens.</summary>
    Protected Sub Work(ByVal action As Action)
        Using driver As New FormDriver(AddressOf Handle)
            action()
        End Using
        If failure IsNot Nothing Then Throw New Exception("While driving a form: " & failure.ToString(), failure)
    End Sub

    Private Sub Handle(ByVal form As Form)
        Dim name As String = form.GetType().Name
        Try
            If name = "MessageBoxForm" Then
                messages.Add(CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
                Dim buttons As Button() = form.Controls.OfType(Of Button)().ToArray()
                Dim answer As Button = buttons.FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes)
                If answer Is Nothing Then answer = buttons.First()
                answer.PerformClick()
            ElseIf handlers.ContainsKey(name) Then
                handlers(name)(form)
            ElseIf name <> "SPProcessStatusDialog" Then
                form.Close()
            End If
        Catch ex As Exception
            If failure Is Nothing Then failure = ex
            form.Close()
        End Try
    End Sub

    Protected Shared Function Find(Of T As Control)(ByVal form As Control, ByVal name As String) As T
        Return FormDriver.Find(Of T)(form, name)
    End Function

    ''' <summary>Clicks the button as the mouse does, which gives it the focus first.</summary>
    Protected Shared Sub Click(ByVal form As Control, ByVal name As String)
        Dim button As Button = Find(Of Button)(form, name)
        button.Select()
        button.PerformClick()
    End Sub

    ''' <summary>Clicks the toolbar button with this tag (or text), as the mouse does.</summary>
    Protected Shared Sub ClickTool(ByVal form As Control, ByVal toolBar As String, ByVal tag As String)
        Dim tools As ToolBar = Find(Of ToolBar)(form, toolBar)
        Dim button As ToolBarButton = tools.Buttons.Cast(Of ToolBarButton)().Single(Function(b) CStr(If(b.Tag, b.Text)) = tag)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tools, New Object() {New ToolBarButtonClickEventArgs(button)})
    End Sub

End Class

Public Module TestFiles

    ''' <summary>Copies a folder with everything in it, e.g. the sample farm into a test's own folder.</summary>
    Public Sub CopyFolder(ByVal source As String, ByVal target As String)
        Directory.CreateDirectory(target)
        For Each file As String In Directory.GetFiles(source)
            System.IO.File.Copy(file, Path.Combine(target, Path.GetFileName(file)))
        Next
        For Each folder As String In Directory.GetDirectories(source)
            CopyFolder(folder, Path.Combine(target, Path.GetFileName(folder)))
        Next
    End Sub

End Module
