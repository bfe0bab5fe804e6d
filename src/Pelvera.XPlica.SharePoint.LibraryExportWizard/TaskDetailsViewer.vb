' Shows an export task's detail rows in a flex grid and keeps the selection off short rows.
' Initialize prepares the grid, opens the task's settings and sets Count from them. Load then
' fills the grid from those settings and disposes them, so Initialize must run before each Load. A
' BeforeRowColChange handler redirects any move onto a row 20 units tall or less to a neighbouring
' row.
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.SharePoint.Browsing
Imports Microsoft.SharePoint


Public Class TaskDetailsViewer
    Inherits TaskViewerBase
    Implements ITaskDetailsViewer

#Region "..Declarations.."

    Private _taskName As String
    ''' <summary>
    ''' Stays 0 until Initialize sets it from ExportManager.GetRowsRequired.
    ''' </summary>
    Private _count As Integer = 0
    Private LObjExportSettings As Exporting.ExportSettings

#End Region

#Region "..Constructor.."

    Public Sub New(ByVal processStatusUpdater As SPProcessStatusUpdater)
        MyBase.New(processStatusUpdater)
    End Sub

#End Region

#Region "..Properties.."

    Public Property TaskName() As String Implements ITaskDetailsViewer.TaskName
        Get
            Return _taskName
        End Get
        Set(ByVal Value As String)
            _taskName = Value
        End Set
    End Property

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return Me._count
        End Get
    End Property

    Public Overrides Property CancelLoad() As Boolean
        Get
            Return MyBase.CancelLoad
        End Get
        Set(ByVal Value As Boolean)
            MyBase.CancelLoad = Value
            ' CancelLoading is called whatever value is assigned, so setting False still tells the
            ' loader to cancel.
            ExportManager.CancelLoading()
        End Set
    End Property

#End Region

#Region "..ITaskViewerBase Implementation.."

    Public Overrides Sub Initialize(ByVal ContentGrid As AxVSFlex7U.AxVSFlexGrid)
        MyBase.Initialize(ContentGrid)
        ExportManager.InitializeGrid(ContentGrid, True, True)

        LObjExportSettings = New Exporting.ExportSettings("XPlicaGlobalSettings.mdb", Me._taskName)

        Me._count = CInt(ExportManager.GetRowsRequired(LObjExportSettings, 3))
        ' Removing before adding keeps a single subscription when Initialize runs again on the
        ' same grid; RemoveHandler does nothing if the handler was not attached.
        RemoveHandler ContentGrid.BeforeRowColChange, AddressOf OnGridBeforeRowColChange
        AddHandler ContentGrid.BeforeRowColChange, AddressOf OnGridBeforeRowColChange
    End Sub

    Public Overrides Sub Load()
        MyBase.Load()
        Try
            ExportManager.FillData(LObjExportSettings, ContentGrid, True, Me.processStatusUpdater, Me.StartProcessIndex, Me.TotalProcessCount)
        Finally
            ' The settings are released whether FillData succeeds or throws, so another Load needs
            ' a fresh Initialize first.
            LObjExportSettings.Dispose()
            LObjExportSettings = Nothing
        End Try
    End Sub

#End Region

#Region "..Event Handlers.."

    Private Sub OnGridBeforeRowColChange(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_BeforeRowColChangeEvent)
        ' Rows at most 20 tall are skipped: the move is cancelled, and the row after (moving down)
        ' or before (moving up) is selected instead. For example, moving from row 4 to a short row
        ' 5 selects row 6.
        If sender.get_RowHeight(e.newRow) <= 20 Then
            e.cancel = True
            If e.newRow > e.oldRow Then
                ' Moving down only redirects when the next row index is below the last index. With
                ' 10 rows (0 to 9) and newRow 8, 9 < 9 fails and the selection stays where it was.
                If e.newRow + 1 < sender.Rows - 1 Then
                    sender.Row = e.newRow + 1
                End If
            Else
                If e.newRow - 1 >= 0 Then
                    sender.Row = e.newRow - 1

                    ' When moving up, hidden rows are stepped over until a visible row or row 0 is
                    ' reached.
                    While sender.Row > 0 AndAlso sender.get_RowHidden(sender.Row)
                        sender.Row -= 1
                    End While
                End If
            End If
        End If
    End Sub

#End Region

End Class
