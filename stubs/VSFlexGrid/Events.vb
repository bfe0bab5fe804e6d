' Stand-in for a third-party ActiveX grid: the event-argument classes and handler delegates of
' its interop wrapper, with the fields the program's handlers read and write.
Namespace AxVSFlex7U

    Public Class _IVSFlexGridEvents_AfterUserResizeEvent
        Public row As Integer
        Public col As Integer
        Public Sub New(ByVal row As Integer, ByVal col As Integer)
            Me.row = row
            Me.col = col
        End Sub
    End Class

    Public Class _IVSFlexGridEvents_BeforeCollapseEvent
        Public row As Integer
        Public state As Short
        Public cancel As Boolean
        Public Sub New(ByVal row As Integer, ByVal state As Short, ByVal cancel As Boolean)
            Me.row = row
            Me.state = state
            Me.cancel = cancel
        End Sub
    End Class

    Public Class _IVSFlexGridEvents_BeforeRowColChangeEvent
        Public oldRow As Integer
        Public oldCol As Integer
        Public newRow As Integer
        Public newCol As Integer
        Public cancel As Boolean
        Public Sub New(ByVal oldRow As Integer, ByVal oldCol As Integer, ByVal newRow As Integer, ByVal newCol As Integer, ByVal cancel As Boolean)
            Me.oldRow = oldRow
            Me.oldCol = oldCol
            Me.newRow = newRow
            Me.newCol = newCol
            Me.cancel = cancel
        End Sub
    End Class

    Public Class _IVSFlexGridEvents_KeyDownEvent
        Public keyCode As Short
        Public shift As Short
        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class

    ''' <summary>button: 1 left, 2 right, 4 middle; shift: 1 Shift, 2 Ctrl, 4 Alt; x, y in pixels.</summary>
    Public Class _IVSFlexGridEvents_MouseDownEvent
        Public button As Short
        Public shift As Short
        Public x As Single
        Public y As Single
        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            Me.button = button
            Me.shift = shift
            Me.x = x
            Me.y = y
        End Sub
    End Class

    ''' <summary>
    ''' Here the MouseMove and MouseUp argument classes derive from the MouseDown one, so code
    ''' written for MouseDown arguments also accepts them, unlike the interop wrapper that AxImp
    ''' generates, where each event-argument class stands alone with its own fields.
    ''' </summary>
    Public Class _IVSFlexGridEvents_MouseMoveEvent
        Inherits _IVSFlexGridEvents_MouseDownEvent
        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            MyBase.New(button, shift, x, y)
        End Sub
    End Class

    Public Class _IVSFlexGridEvents_MouseUpEvent
        Inherits _IVSFlexGridEvents_MouseDownEvent
        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Single, ByVal y As Single)
            MyBase.New(button, shift, x, y)
        End Sub
    End Class

    Public Delegate Sub _IVSFlexGridEvents_AfterUserResizeEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_AfterUserResizeEvent)
    Public Delegate Sub _IVSFlexGridEvents_BeforeCollapseEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_BeforeCollapseEvent)
    Public Delegate Sub _IVSFlexGridEvents_BeforeRowColChangeEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_BeforeRowColChangeEvent)
    Public Delegate Sub _IVSFlexGridEvents_KeyDownEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_KeyDownEvent)
    Public Delegate Sub _IVSFlexGridEvents_MouseDownEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_MouseDownEvent)
    Public Delegate Sub _IVSFlexGridEvents_MouseMoveEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_MouseMoveEvent)
    Public Delegate Sub _IVSFlexGridEvents_MouseUpEventHandler(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_MouseUpEvent)

End Namespace
