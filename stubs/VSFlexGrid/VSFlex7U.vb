' Stand-in for a third-party ActiveX grid: the type library's enums (only the members the
' program names or writes as numbers) and the outline node object.
Namespace VSFlex7U

    Public Enum AlignmentSettings
        flexAlignLeftTop = 0
        flexAlignRightTop = 6
    End Enum

    Public Enum AllowUserResizeSettings
        flexResizeColumns = 1
    End Enum

    Public Enum AutoSizeSettings
        flexAutoSizeColWidth = 0
        flexAutoSizeRowHeight = 1
    End Enum

    Public Enum CellPropertySettings
        flexcpText = 0
        flexcpAlignment = 2
        flexcpBackColor = 6
        flexcpForeColor = 7
        flexcpFontBold = 13
        flexcpFontUnderline = 15
    End Enum

    Public Enum CollapsedSettings
        flexOutlineExpanded = 0
        flexOutlineCollapsed = 2
    End Enum

    Public Enum ExplorerBarSettings
        flexExSortShow = 5
    End Enum

    Public Enum FocusRectSettings
        flexFocusNone = 0
    End Enum

    Public Enum GridStyleSettings
        flexGridNone = 0
        flexGridFlat = 1
        flexGridFlatVert = 8
    End Enum

    Public Enum MergeSettings
        flexMergeNever = 0
        flexMergeSpill = 6
    End Enum

    Public Enum MousePointerSettings
        flexDefault = 0
        flexHand = 54
    End Enum

    Public Enum NodeTypeSettings
        flexNTParent = 1
        flexNTLastChild = 3
        flexNTLastSibling = 5
        flexNTNextSibling = 6
    End Enum

    Public Enum OutlineBarSettings
        flexOutlineBarSymbolsLeaf = 6
    End Enum

    Public Enum RedrawSettings
        flexRDNone = 0
        flexRDDirect = 1
    End Enum

    Public Enum SelModeSettings
        flexSelectionByRow = 1
    End Enum

    Public Enum ShowSelSettings
        flexHighlightAlways = 1
        flexHighlightWithFocus = 2
    End Enum

    ''' <summary>An outline node: a subtotal row and the rows below it up to the next node of
    ''' the same or a lower level. It keeps its row object, so it follows the row when rows
    ''' above it are inserted or removed.</summary>
    Public Class VSFlexNode
        Private ReadOnly _grid As AxVSFlex7U.AxVSFlexGrid
        Friend ReadOnly RowObject As Object

        Friend Sub New(ByVal grid As AxVSFlex7U.AxVSFlexGrid, ByVal rowObject As Object)
            _grid = grid
            Me.RowObject = rowObject
        End Sub

        ''' <summary>The node's row index, -1 once the row is gone.</summary>
        Public ReadOnly Property Row() As Integer
            Get
                Return _grid.IndexOfRow(RowObject)
            End Get
        End Property

        ''' <summary>The node label: the text in column 0 of its row.</summary>
        Public Property Text() As String
            Get
                Return _grid.TextMatrix(Row, 0)
            End Get
            Set(ByVal value As String)
                _grid.TextMatrix(Row, 0) = value
            End Set
        End Property

        ''' <summary>Inserts a node row (column 0 = text) as the last child or last sibling.</summary>
        Public Function AddNode(ByVal where As NodeTypeSettings, ByVal text As String) As VSFlexNode
            Return _grid.AddNodeAt(Row, where, text)
        End Function

        ''' <summary>Removes the node row together with all rows under it.</summary>
        Public Sub RemoveNode()
            _grid.RemoveNodeAt(Row)
        End Sub
    End Class

End Namespace
