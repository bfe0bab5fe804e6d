' Lists SPTreeNode entries as rows of a detail view and links mouse and keyboard actions back to a
' companion SPTreeView. Code in the assembly builds the view with InitializeContentView,
' AddColumnHeader and AddNodeAsItem. It raises BeforeFilesLoad and BeforeFileAdd so handlers can
' pass column lists back through the event arguments. Double-click, Enter, Backspace and F5 act on
' the tree view held in MainView, so MainView must be set first. Clicking a header installs a
' ListViewItemComparer, whose shared state flips the sort direction when the same header is
' clicked again.
Imports System.Globalization
Imports Microsoft.SharePoint
Imports Pelvera.Application.Logging
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Administration

Public Class SPListView

    Public Event BeforeFilesLoad As BeforeFilesLoadEventHandler
    Public Event Initialize As InitializeEventHandler
    Public Event BeforeFileAdd As BeforeFileAddEventHandler

    ''' <summary>
    ''' While this is Nothing, the navigation keys and double-click throw, and the exception is only
    ''' logged.
    ''' </summary>
    Private _mainView As SPTreeView

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' RaiseEvent runs handlers synchronously, so once this returns the caller can read
    ''' e._columnHeaderList to pick up any list a handler assigned.
    ''' </summary>
    Friend Sub OnBeforeFilesLoad(ByVal e As BeforeFilesLoadEventArgs)
        RaiseEvent BeforeFilesLoad(Me, e)
    End Sub

    ''' <summary>
    ''' Once handlers have run, e._columnList holds any column values a handler supplied for e.File.
    ''' </summary>
    Friend Sub OnBeforeFileAdd(ByVal e As BeforeFileAddEventArgs)
        RaiseEvent BeforeFileAdd(Me, e)
    End Sub

    Friend Property MainView() As SPTreeView
        Get
            Return _mainView
        End Get
        Set(ByVal value As SPTreeView)
            _mainView = value
        End Set
    End Property

    Friend Sub AddNodeAsItem(ByVal node As SPTreeNode)
        Dim item As New SPListViewItem(node)
        Items.Add(item)
    End Sub

    ''' <summary>
    ''' Subitems are appended in the order given, so their positions must match the column headers.
    ''' </summary>
    Friend Sub AddNodeAsItem(ByVal node As SPTreeNode, ByVal subItem As String)
        Dim item As New SPListViewItem(node)
        item.SubItems.Add(subItem)
        Items.Add(item)
    End Sub

    Friend Sub AddNodeAsItem(ByVal node As SPTreeNode, ByVal subItems() As String)
        Dim item As New SPListViewItem(node)
        Dim subItem As String
        For Each subItem In subItems
            item.SubItems.Add(subItem)
        Next
        Items.Add(item)
    End Sub

    Friend Sub AddNodeAsItem(ByVal node As SPTreeNode, ByVal subItemList As ArrayList)
        Dim item As New SPListViewItem(node)
        Dim subItem As String
        For Each subItem In subItemList
            item.SubItems.Add(subItem)
        Next
        Items.Add(item)
    End Sub

    Friend Sub AddColumnHeader(ByVal columnHeader As SPColumnHeader)
        Columns.Add(columnHeader)
    End Sub

    ''' <summary>
    ''' Clear removes both items and columns, so each call rebuilds the headers from scratch.
    ''' Initialize is raised only after the default Name and Type columns exist.
    ''' </summary>
    Friend Sub InitializeContentView()
        Clear()
        View = View.Details
        Me.AddColumnHeader(New SPColumnHeader("Name", 250, SPFieldType.Text))
        Me.AddColumnHeader(New SPColumnHeader("Type", 100, SPFieldType.Text))

        RaiseEvent Initialize(Me, New EventArgs)
    End Sub

    ''' <summary>
    ''' Errors are logged, not rethrown, and the Finally block always runs the base handler so
    ''' DoubleClick subscribers still fire.
    ''' </summary>
    Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
        Try
            OnContentViewEnumeration()
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPListView", "OnDoubleClick", ex.Message)
        Finally
            MyBase.OnDoubleClick(e)
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' = binds tighter than And, so this reads as Control And (KeyCode = A).
            If e.Control And e.KeyCode = Keys.A Then
                Dim itemView As ListViewItem
                For Each itemView In Items
                    itemView.Selected = True
                Next
            End If
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPListView", "OnKeyDown", ex.Message)
        Finally
            MyBase.OnKeyDown(e)
        End Try
    End Sub


    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        Try
            ' F5 reloads the node selected in the tree, not the focused list item.
            Select Case e.KeyCode
                Case Keys.Enter
                    OnContentViewEnumeration()
                Case Keys.Back
                    MainView.GoBack()
                Case Keys.F5
                    MainView.Reload(CType(MainView.SelectedNode, SPTreeNode))
            End Select
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPListView", "OnKeyUp", ex.Message)
        Finally
            MyBase.OnKeyUp(e)
        End Try
    End Sub

    Protected Overrides Sub OnColumnClick(ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Try
            ' Setting ListViewItemSorter re-sorts at once. A header that isn't an SPColumnHeader
            ' makes the cast fail; the failure is logged and the previous sorter stays in place.
            Me.ListViewItemSorter = New ListViewItemComparer(e.Column, CType(Me.Columns(e.Column), SPColumnHeader).ColumnType)
        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("SPListView", "OnColumnClick", ex.Message)
        Finally
            MyBase.OnColumnClick(e)
        End Try
    End Sub

    ''' <summary>
    ''' Method to deal with
    ''' content view enumeration
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnContentViewEnumeration()
        ' Only a focused item whose Tag is a non-file SPTreeNode is navigated. Files, untagged
        ' items and an empty list do nothing.
        If Me.Items.Count > 0 Then
            Dim focusedItem As ListViewItem = Me.FocusedItem
            If Not focusedItem Is Nothing Then
                If Not focusedItem.Tag Is Nothing Then
                    If TypeOf focusedItem.Tag Is SPTreeNode Then
                        Dim node As SPTreeNode = CType(focusedItem.Tag, SPTreeNode)
                        If node.Type <> SPTreeNodeType.File Then
                            node.EnsureVisible()
                            Me.MainView.SelectedNode = node
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Friend Class ListViewItemComparer
        Implements IComparer

        Private colIndex As Integer
        Private colType As SPFieldType
        ''' <summary>
        ''' These are shared so the direction survives from one click to the next. Clicking column 2
        ''' twice sorts ascending, then descending; clicking column 0 next resets to ascending.
        ''' </summary>
        Private Shared previousColumnIndex As Integer = -1
        Private Shared ascendingOrder As Boolean = True

        ''' <summary>
        ''' Leaves the shared direction untouched, so it sorts column 0 as text in whatever
        ''' direction the last click set.
        ''' </summary>
        Public Sub New()
            colIndex = 0
            colType = SPFieldType.Text
        End Sub

        Public Sub New(ByVal col As Integer, ByVal colType As SPFieldType)
            colIndex = col
            Me.colType = colType
            If previousColumnIndex = colIndex Then
                ascendingOrder = Not ascendingOrder
            Else
                ascendingOrder = True
            End If
            previousColumnIndex = colIndex
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

            Dim result As Integer = 0
            Dim item1, item2 As SPListViewItem
            item1 = CType(x, SPListViewItem)
            item2 = CType(y, SPListViewItem)

            Dim item1ColumnText, item2ColumnText As String

            Dim subItem1, subItem2 As ListViewItem.ListViewSubItem
            ' A row with too few subitems leaves its text Nothing instead of throwing.
            If colIndex < item1.SubItems.Count Then
                subItem1 = item1.SubItems(colIndex)
            End If

            If colIndex < item2.SubItems.Count Then
                subItem2 = item2.SubItems(colIndex)
            End If

            If Not subItem1 Is Nothing Then
                item1ColumnText = subItem1.Text
            End If

            If Not subItem2 Is Nothing Then
                item2ColumnText = subItem2.Text
            End If

            ' If either text is Nothing or cannot be parsed as a date, the pair counts as equal.
            Select Case colType
                Case SPFieldType.DateTime
                    Try
                        Dim item1Date, item2Date As Date
                        item1Date = Date.Parse(item1ColumnText)
                        item2Date = Date.Parse(item2ColumnText)
                        result = Date.Compare(item1Date, item2Date)
                    Catch ane As ArgumentNullException
                        result = 0
                    Catch fe As FormatException
                        result = 0
                    End Try
                Case Else
                    Dim item1ColumnNumber, item2ColumnNumber As Double
                    ' When both texts parse as numbers, they compare by value, so "9" sorts before
                    ' "10". Otherwise string order applies, which puts "10" first and Nothing
                    ' before any string.
                    If Double.TryParse(item1ColumnText, NumberStyles.Any, CultureInfo.CurrentCulture, item1ColumnNumber) And Double.TryParse(item2ColumnText, NumberStyles.Any, CultureInfo.CurrentCulture, item2ColumnNumber) Then
                        result = item1ColumnNumber.CompareTo(item2ColumnNumber)
                    Else
                        result = String.Compare(item1ColumnText, item2ColumnText)
                    End If
            End Select

            ' The result is negated when the shared flag says descending.
            Return IIf(ascendingOrder, result, -1 * result)

        End Function

    End Class

    Public Delegate Sub BeforeFilesLoadEventHandler(ByVal sender As Object, ByVal e As BeforeFilesLoadEventArgs)
    Public Delegate Sub InitializeEventHandler(ByVal sender As Object, ByVal e As EventArgs)
    Public Delegate Sub BeforeFileAddEventHandler(ByVal sender As Object, ByVal e As BeforeFileAddEventArgs)

End Class
