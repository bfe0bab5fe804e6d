' Stand-in for a third-party ActiveX grid (the AxVSFlex7U wrapper class AxVSFlexGrid): a WinForms
' control that paints the grid itself. It has only the members the program calls, written from
' what the callers need: rows and columns of text, fixed header rows, an outline of subtotal
' (node) rows that collapse and expand, hidden rows and columns, per-cell bold, underline and
' colours, spill of long text into empty cells, auto-sizing, column resizing and sorting by
' header click, and the grid events. Sizes given in twips use 15 twips to the pixel.
' As the real control's apartment does, a member called from another thread than the grid's own
' (the process dialogs' worker) runs on the grid's thread through Invoke, one call at a time.
Imports System.ComponentModel
Imports VSFlex7U

Namespace AxVSFlex7U

    ''' <summary>One grid row. Cell settings live in Props under the key col * 32 + setting.</summary>
    Friend Class GridRow
        Public Text As String()
        Public ReadOnly Props As New Dictionary(Of Integer, Object)
        Public Data As Object
        Public Subtotal As Boolean
        Public Level As Short
        Public Collapsed As Boolean
        Public Hidden As Boolean
        Public Height As Integer   ' pixels set by AutoSize; 0 means the default height
    End Class

    Public Class AxVSFlexGrid
        Inherits Control
        Implements ISupportInitialize

        Private Const TwipsPerPixel As Integer = 15
        Private Const Indent As Integer = 12       ' outline bar width per level

        Private Class GridCol
            Public Width As Integer = 100         ' pixels
            Public Hidden As Boolean
            Public Align As Integer = 1           ' left, vertically centred
            Public Merge As Boolean
        End Class

        Private ReadOnly _rows As New List(Of GridRow)
        Private ReadOnly _cols As New List(Of GridCol)
        Private _fixedRows As Integer = 1
        Private _fixedCols As Integer
        Private _row As Integer = -1
        Private _col As Integer
        Private _redraw As RedrawSettings = RedrawSettings.flexRDDirect
        Private _merge As MergeSettings
        Private _outlineBar As OutlineBarSettings
        Private _gridLines As GridStyleSettings = GridStyleSettings.flexGridFlat
        Private _gridColor As Color = Color.LightGray
        Private _backAlt As Color = Color.Empty
        Private _backBkg As Color = SystemColors.Window
        Private _highLight As ShowSelSettings = ShowSelSettings.flexHighlightAlways
        Private _mousePointer As MousePointerSettings
        Private _fonts(3) As Font

        ' Layout, rebuilt when _dirty: body rows shown and their tops (pixels below the header).
        Private _dirty As Boolean = True
        Private ReadOnly _shown As New List(Of Integer)
        Private ReadOnly _tops As New List(Of Integer)
        Private _top As Integer() = {}            ' per row: top in the body, -1 when not shown
        Private _colX As Integer() = {}           ' per column: left edge, -1 when hidden
        Private _strip, _treeCol, _totalWidth, _bodyHeight, _headerHeight As Integer
        Private _showV, _showH As Boolean         ' scroll bars in use (Visible is False until the form shows)
        Private ReadOnly _vbar As New VBar
        Private ReadOnly _hbar As New HBar

        ' Scroll bars that never take the focus from the grid.
        Private Class VBar
            Inherits VScrollBar
            Public Sub New()
                SetStyle(ControlStyles.Selectable, False)
            End Sub
        End Class

        Private Class HBar
            Inherits HScrollBar
            Public Sub New()
                SetStyle(ControlStyles.Selectable, False)
            End Sub
        End Class

        Private _mouse As New Point(-1, -1)
        Private _resizeCol As Integer = -1
        Private _resizeX, _resizeW As Integer
        Private _sortCol As Integer = -1
        Private _sortDesc As Boolean

        Public Event AfterUserResize As _IVSFlexGridEvents_AfterUserResizeEventHandler
        Public Event BeforeCollapse As _IVSFlexGridEvents_BeforeCollapseEventHandler
        Public Event BeforeRowColChange As _IVSFlexGridEvents_BeforeRowColChangeEventHandler
        Public Event DblClick As EventHandler
        Public Event KeyDownEvent As _IVSFlexGridEvents_KeyDownEventHandler
        Public Event MouseDownEvent As _IVSFlexGridEvents_MouseDownEventHandler
        Public Event MouseMoveEvent As _IVSFlexGridEvents_MouseMoveEventHandler
        Public Event MouseUpEvent As _IVSFlexGridEvents_MouseUpEventHandler
        Public Event RowColChange As EventHandler
        Public Event SelChange As EventHandler

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            TabStop = True
            BackColor = SystemColors.Window
            _cols.Add(New GridCol)
            _rows.Add(NewRow())
            For Each bar As ScrollBar In New ScrollBar() {_vbar, _hbar}
                bar.Visible = False
                bar.TabStop = False
                AddHandler bar.ValueChanged, Sub() Invalidate()
                Controls.Add(bar)
            Next
        End Sub

#Region " Designer "

        ''' <summary>
        ''' OcxState, ContainingControl and DataSource are only stored and nothing in the grid reads
        ''' them, whereas an AxHost wrapper applies OcxState to the ActiveX control and VSFlexGrid
        ''' binds its rows to a DataSource.
        ''' </summary>
        Public Property OcxState As AxHost.State
        Public Property ContainingControl As ContainerControl
        Public Property DataSource As Object

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Changed()
        End Sub

#End Region

#Region " Shape: rows and columns "

        Public Property Rows As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.Rows), Integer)
                Return _rows.Count
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.Rows = value) : Return
                If value < 0 Then Throw New ArgumentOutOfRangeException("Rows")
                If value < _rows.Count Then _rows.RemoveRange(value, _rows.Count - value)
                While _rows.Count < value
                    _rows.Add(NewRow())
                End While
                _fixedRows = Math.Min(_fixedRows, value)
                Normalize()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.Cols), Integer)
                Return _cols.Count
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.Cols = value) : Return
                If value < 0 Then Throw New ArgumentOutOfRangeException("Cols")
                If value < _cols.Count Then _cols.RemoveRange(value, _cols.Count - value)
                While _cols.Count < value
                    _cols.Add(New GridCol)
                End While
                For Each gr As GridRow In _rows
                    ReDim Preserve gr.Text(value - 1)
                    For Each key As Integer In gr.Props.Keys.Where(Function(k) k \ 32 >= value).ToList()
                        gr.Props.Remove(key)
                    Next
                Next
                _fixedCols = Math.Min(_fixedCols, value)
                Normalize()
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.FixedRows), Integer)
                Return _fixedRows
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.FixedRows = value) : Return
                If value < 0 Then Throw New ArgumentOutOfRangeException("FixedRows")
                If value > _rows.Count Then Rows = value
                _fixedRows = value
                Normalize()
            End Set
        End Property

        ''' <summary>Fixed columns are painted like the header; they do not stay when scrolling.</summary>
        Public Property FixedCols As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.FixedCols), Integer)
                Return _fixedCols
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.FixedCols = value) : Return
                If value < 0 Then Throw New ArgumentOutOfRangeException("FixedCols")
                If value > _cols.Count Then Cols = value
                _fixedCols = value
                Changed()
            End Set
        End Property

        ''' <summary>Adds a row whose tab-separated fields fill columns 0, 1, ... (extra fields are
        ''' dropped), at the end or at the given row index.</summary>
        Public Sub AddItem(ByVal item As String, Optional ByVal row As Object = Nothing)
            If InvokeRequired Then Invoke(Sub() AddItem(item, row)) : Return
            Dim gr As GridRow = NewRow()
            Dim fields As String() = If(item, "").Split(ControlChars.Tab)
            For i As Integer = 0 To Math.Min(fields.Length, _cols.Count) - 1
                gr.Text(i) = fields(i)
            Next
            If row Is Nothing Then
                _rows.Add(gr)
            Else
                _rows.Insert(CheckRow(CInt(row), _rows.Count), gr)
            End If
            Normalize()
        End Sub

        Public Sub RemoveItem(ByVal row As Integer)
            If InvokeRequired Then Invoke(Sub() RemoveItem(row)) : Return
            _rows.RemoveAt(CheckRow(row))
            Normalize()
        End Sub

        ''' <summary>Empties the text and cell formatting of every cell; rows and columns stay.</summary>
        Public Sub Clear()
            If InvokeRequired Then Invoke(Sub() Clear()) : Return
            For Each gr As GridRow In _rows
                Array.Clear(gr.Text, 0, gr.Text.Length)
                gr.Props.Clear()
            Next
            Changed()
        End Sub

#End Region

#Region " Cells "

        Public Property TextMatrix(ByVal row As Integer, ByVal col As Integer) As String
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.TextMatrix(row, col)), String)
                ' A row or column outside the grid reads as "" in this stub; VSFlexGrid raises an
                ' error for an invalid index.
                If Not IsCell(row, col) Then Return ""
                Return If(_rows(row).Text(col), "")
            End Get
            Set(ByVal value As String)
                If InvokeRequired Then Invoke(Sub() Me.TextMatrix(row, col) = value) : Return
                _rows(CheckRow(row)).Text(CheckCol(col)) = value
                Changed()
            End Set
        End Property

        ''' <summary>The text of the current cell (Row, Col).</summary>
        Public Overrides Property Text As String
            Get
                If _rows Is Nothing Then Return MyBase.Text
                Return TextMatrix(_row, _col)
            End Get
            Set(ByVal value As String)
                If _rows Is Nothing Then MyBase.Text = value Else TextMatrix(_row, _col) = value
            End Set
        End Property

        ''' <summary>A cell setting over the range row1..row2, col1..col2 (an omitted end is the
        ''' start). Reading gives the value of the top-left cell. Colours are OLE colours (RGB()).</summary>
        Public Property Cell(ByVal setting As CellPropertySettings, ByVal row1 As Integer, ByVal col1 As Integer,
                             Optional ByVal row2 As Integer = -1, Optional ByVal col2 As Integer = -1) As Object
            Get
                If InvokeRequired Then Return Invoke(Function() Me.Cell(setting, row1, col1, row2, col2))
                If setting = CellPropertySettings.flexcpText Then Return TextMatrix(row1, col1)
                Dim value As Object = Nothing
                If IsCell(row1, col1) AndAlso _rows(row1).Props.TryGetValue(col1 * 32 + setting, value) Then Return value
                Select Case setting
                    Case CellPropertySettings.flexcpFontBold, CellPropertySettings.flexcpFontUnderline : Return False
                    Case CellPropertySettings.flexcpForeColor : Return ColorTranslator.ToOle(ForeColor)
                    Case CellPropertySettings.flexcpBackColor : Return ColorTranslator.ToOle(BackColor)
                    Case CellPropertySettings.flexcpAlignment : Return If(IsCell(row1, col1), _cols(col1).Align, 0)
                End Select
                Return Nothing
            End Get
            Set(ByVal value As Object)
                If InvokeRequired Then Invoke(Sub() Me.Cell(setting, row1, col1, row2, col2) = value) : Return
                If row2 < 0 Then row2 = row1
                If col2 < 0 Then col2 = col1
                For r As Integer = Math.Min(row1, row2) To Math.Max(row1, row2)
                    For c As Integer = Math.Min(col1, col2) To Math.Max(col1, col2)
                        CheckRow(r) : CheckCol(c)
                        Select Case setting
                            Case CellPropertySettings.flexcpText
                                _rows(r).Text(c) = CStr(value)
                            Case CellPropertySettings.flexcpFontBold, CellPropertySettings.flexcpFontUnderline
                                _rows(r).Props(c * 32 + setting) = CBool(value)
                            Case CellPropertySettings.flexcpForeColor, CellPropertySettings.flexcpBackColor
                                _rows(r).Props(c * 32 + setting) = If(TypeOf value Is Color, ColorTranslator.ToOle(CType(value, Color)), CInt(value))
                            Case Else
                                _rows(r).Props(c * 32 + setting) = CInt(value)
                        End Select
                    Next
                Next
                Changed()
            End Set
        End Property

        Public Property RowData(ByVal row As Integer) As Object
            Get
                If InvokeRequired Then Return Invoke(Function() Me.RowData(row))
                Return _rows(CheckRow(row)).Data
            End Get
            Set(ByVal value As Object)
                If InvokeRequired Then Invoke(Sub() Me.RowData(row) = value) : Return
                _rows(CheckRow(row)).Data = value
            End Set
        End Property

#End Region

#Region " Columns "

        ''' <summary>Column width in twips.</summary>
        Public Property ColWidth(ByVal col As Integer) As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.ColWidth(col)), Integer)
                Return _cols(CheckCol(col)).Width * TwipsPerPixel
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.ColWidth(col) = value) : Return
                ' A negative width gives a fixed 100 pixels (1500 twips) here, whereas in
                ' VSFlexGrid a width of -1 restores the column's default width.
                _cols(CheckCol(col)).Width = If(value < 0, 100, value \ TwipsPerPixel)
                Changed()
            End Set
        End Property

        ''' <summary>Upper limit in twips for AutoSize and for resizing by mouse; 0 is none.</summary>
        Public Property ColWidthMax As Integer

        Public Property ColHidden(ByVal col As Integer) As Boolean
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.ColHidden(col)), Boolean)
                Return _cols(CheckCol(col)).Hidden
            End Get
            Set(ByVal value As Boolean)
                If InvokeRequired Then Invoke(Sub() Me.ColHidden(col) = value) : Return
                _cols(CheckCol(col)).Hidden = value
                Changed()
            End Set
        End Property

        ''' <summary>Horizontal position value \ 3 (left, centre, right), vertical position
        ''' value Mod 3 (top, centre, bottom).</summary>
        Public Property ColAlignment(ByVal col As Integer) As AlignmentSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.ColAlignment(col)), AlignmentSettings)
                Return CType(_cols(CheckCol(col)).Align, AlignmentSettings)
            End Get
            Set(ByVal value As AlignmentSettings)
                If InvokeRequired Then Invoke(Sub() Me.ColAlignment(col) = value) : Return
                _cols(CheckCol(col)).Align = value
                Changed()
            End Set
        End Property

        ''' <summary>Kept for the caller; equal-value merging is not painted (the callers that set
        ''' it use spill merging, which this grid paints).</summary>
        Public Property MergeCol(ByVal col As Integer) As Boolean
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.MergeCol(col)), Boolean)
                Return _cols(CheckCol(col)).Merge
            End Get
            Set(ByVal value As Boolean)
                If InvokeRequired Then Invoke(Sub() Me.MergeCol(col) = value) : Return
                _cols(CheckCol(col)).Merge = value
            End Set
        End Property

        ''' <summary>The last column whose left edge is inside the window.</summary>
        Public ReadOnly Property RightCol As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.RightCol), Integer)
                EnsureLayout()
                Dim right As Integer = -1
                For c As Integer = 0 To _cols.Count - 1
                    If _colX(c) >= 0 AndAlso _colX(c) < ScrollX + ViewWidth Then right = c
                Next
                Return right
            End Get
        End Property

#End Region

#Region " Rows and outline "

        Public Property RowHidden(ByVal row As Integer) As Boolean
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.RowHidden(row)), Boolean)
                Return _rows(CheckRow(row)).Hidden
            End Get
            Set(ByVal value As Boolean)
                If InvokeRequired Then Invoke(Sub() Me.RowHidden(row) = value) : Return
                _rows(CheckRow(row)).Hidden = value
                Changed()
            End Set
        End Property

        ''' <summary>Height in twips; 0 for a row that is hidden or inside a collapsed node.</summary>
        Public ReadOnly Property RowHeight(ByVal row As Integer) As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.RowHeight(row)), Integer)
                EnsureLayout()
                If row < 0 OrElse row >= _rows.Count Then Return 0
                If row < _fixedRows Then Return If(_rows(row).Hidden, 0, RowPixels(row) * TwipsPerPixel)
                Return If(_top(row) < 0, 0, RowPixels(row) * TwipsPerPixel)
            End Get
        End Property

        ''' <summary>True when the row is shown and lies wholly inside the window.</summary>
        Public ReadOnly Property RowIsVisible(ByVal row As Integer) As Boolean
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.RowIsVisible(row)), Boolean)
                If RowHeight(row) = 0 Then Return False
                If row < _fixedRows Then Return True
                Return _top(row) >= ScrollY AndAlso _top(row) + RowPixels(row) <= ScrollY + BodyHeight
            End Get
        End Property

        Public Property IsSubtotal(ByVal row As Integer) As Boolean
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.IsSubtotal(row)), Boolean)
                Return _rows(CheckRow(row)).Subtotal
            End Get
            Set(ByVal value As Boolean)
                If InvokeRequired Then Invoke(Sub() Me.IsSubtotal(row) = value) : Return
                _rows(CheckRow(row)).Subtotal = value
                Changed()
            End Set
        End Property

        Public Property RowOutlineLevel(ByVal row As Integer) As Short
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.RowOutlineLevel(row)), Short)
                Return _rows(CheckRow(row)).Level
            End Get
            Set(ByVal value As Short)
                If InvokeRequired Then Invoke(Sub() Me.RowOutlineLevel(row) = value) : Return
                _rows(CheckRow(row)).Level = value
                Changed()
            End Set
        End Property

        Public Property IsCollapsed(ByVal row As Integer) As CollapsedSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.IsCollapsed(row)), CollapsedSettings)
                Return If(_rows(CheckRow(row)).Collapsed, CollapsedSettings.flexOutlineCollapsed, CollapsedSettings.flexOutlineExpanded)
            End Get
            Set(ByVal value As CollapsedSettings)
                If InvokeRequired Then Invoke(Sub() Me.IsCollapsed(row) = value) : Return
                _rows(CheckRow(row)).Collapsed = (value = CollapsedSettings.flexOutlineCollapsed)
                Changed()
            End Set
        End Property

        ''' <summary>Collapses every node of the given level or deeper and expands the others;
        ''' a negative level expands all.</summary>
        Public Sub Outline(ByVal level As Short)
            If InvokeRequired Then Invoke(Sub() Outline(level)) : Return
            For Each gr As GridRow In _rows
                If gr.Subtotal Then gr.Collapsed = level >= 0 AndAlso gr.Level >= level
            Next
            Changed()
        End Sub

        ''' <summary>The node of a row: the row itself when it is a subtotal row, else the nearest
        ''' subtotal row above it. Nothing when there is none.</summary>
        Public Function GetNode(Optional ByVal row As Object = Nothing) As VSFlexNode
            If InvokeRequired Then Return CType(Invoke(Function() GetNode(row)), VSFlexNode)
            Dim r As Integer = If(row Is Nothing, _row, CInt(row))
            If r < 0 OrElse r >= _rows.Count Then Return Nothing
            While r >= 0 AndAlso Not _rows(r).Subtotal
                r -= 1
            End While
            Return If(r < 0, Nothing, New VSFlexNode(Me, _rows(r)))
        End Function

        ''' <summary>The row of a related node, -1 when there is none.</summary>
        Public Function GetNodeRow(ByVal row As Integer, ByVal which As NodeTypeSettings) As Integer
            If InvokeRequired Then Return CType(Invoke(Function() GetNodeRow(row, which)), Integer)
            CheckRow(row)
            Dim gr As GridRow = _rows(row)
            Select Case which
                Case NodeTypeSettings.flexNTParent
                    For r As Integer = row - 1 To 0 Step -1
                        If _rows(r).Subtotal AndAlso (Not gr.Subtotal OrElse _rows(r).Level < gr.Level) Then Return r
                    Next
                Case NodeTypeSettings.flexNTNextSibling
                    If gr.Subtotal Then
                        Dim r As Integer = EndOfNode(row)
                        If r < _rows.Count AndAlso _rows(r).Level = gr.Level Then Return r
                    End If
                Case NodeTypeSettings.flexNTLastChild, NodeTypeSettings.flexNTLastSibling
                    ' Any other relation (first child, previous sibling and so on) falls through
                    ' to -1 here, and these two throw, whereas VSFlexGrid's GetNodeRow returns the
                    ' related row for all of them.
                    Throw New NotSupportedException("GetNodeRow " & which.ToString())
            End Select
            Return -1
        End Function

        ''' <summary>The first row after a node's rows: the next subtotal row of the same or a lower level.</summary>
        Private Function EndOfNode(ByVal row As Integer) As Integer
            Dim r As Integer = row + 1
            While r < _rows.Count AndAlso Not (_rows(r).Subtotal AndAlso _rows(r).Level <= _rows(row).Level)
                r += 1
            End While
            Return r
        End Function

        Friend Function IndexOfRow(ByVal gr As GridRow) As Integer
            If InvokeRequired Then Return CType(Invoke(Function() IndexOfRow(gr)), Integer)
            Return _rows.IndexOf(gr)
        End Function

        Friend Function AddNodeAt(ByVal row As Integer, ByVal where As NodeTypeSettings, ByVal text As String) As VSFlexNode
            If InvokeRequired Then Return CType(Invoke(Function() AddNodeAt(row, where, text)), VSFlexNode)
            Dim level As Short = _rows(CheckRow(row)).Level
            Dim at As Integer
            Select Case where
                Case NodeTypeSettings.flexNTLastChild
                    at = EndOfNode(row)
                    level += 1S
                Case NodeTypeSettings.flexNTLastSibling
                    at = row + 1
                    While at < _rows.Count AndAlso Not (_rows(at).Subtotal AndAlso _rows(at).Level < level)
                        at += 1
                    End While
                Case Else
                    ' Only last child and last sibling can be added here; VSFlexGrid's AddNode
                    ' also places a node as first child, first sibling, next or previous sibling.
                    Throw New NotSupportedException("AddNode " & where.ToString())
            End Select
            Dim gr As GridRow = NewRow()
            gr.Subtotal = True
            gr.Level = level
            If _cols.Count > 0 Then gr.Text(0) = text
            _rows.Insert(at, gr)
            Normalize()
            Return New VSFlexNode(Me, gr)
        End Function

        Friend Sub RemoveNodeAt(ByVal row As Integer)
            If InvokeRequired Then Invoke(Sub() RemoveNodeAt(row)) : Return
            _rows.RemoveRange(CheckRow(row), EndOfNode(row) - row)
            Normalize()
        End Sub

#End Region

#Region " Cursor, scrolling and mouse position "

        Public Property Row As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.Row), Integer)
                Return _row
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.Row = value) : Return
                MoveTo(CheckRow(value), _col, False)
            End Set
        End Property

        Public Property Col As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.Col), Integer)
                Return _col
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.Col = value) : Return
                MoveTo(_row, CheckCol(value), False)
            End Set
        End Property

        ''' <summary>The first body row in the window; setting it scrolls that row to the top.</summary>
        Public Property TopRow As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.TopRow), Integer)
                Dim i As Integer = ShownIndexAt(ScrollY)
                Return If(i < 0, _fixedRows, _shown(i))
            End Get
            Set(ByVal value As Integer)
                If InvokeRequired Then Invoke(Sub() Me.TopRow = value) : Return
                EnsureLayout()
                If value >= _fixedRows AndAlso value < _rows.Count AndAlso _top(value) >= 0 Then
                    _vbar.Value = Math.Max(0, Math.Min(_top(value), _bodyHeight - BodyHeight))
                End If
            End Set
        End Property

        ''' <summary>The row under the mouse, -1 when it is over no row.</summary>
        Public ReadOnly Property MouseRow As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.MouseRow), Integer)
                Return HitRow(_mouse)
            End Get
        End Property

        ''' <summary>The column under the mouse, -1 when it is over no column.</summary>
        Public ReadOnly Property MouseCol As Integer
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.MouseCol), Integer)
                Return HitCol(_mouse)
            End Get
        End Property

#End Region

#Region " Appearance and behaviour settings "

        ''' <summary>0 stops painting; any other value (1, True = -1) paints again.</summary>
        Public Property Redraw As RedrawSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.Redraw), RedrawSettings)
                Return _redraw
            End Get
            Set(ByVal value As RedrawSettings)
                If InvokeRequired Then Invoke(Sub() Me.Redraw = value) : Return
                _redraw = value
                If value <> 0 Then Invalidate()
            End Set
        End Property

        ''' <summary>Spill lets a cell's text run on over the empty cells to its right.</summary>
        Public Property MergeCells As MergeSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.MergeCells), MergeSettings)
                Return _merge
            End Get
            Set(ByVal value As MergeSettings)
                If InvokeRequired Then Invoke(Sub() Me.MergeCells = value) : Return
                _merge = value
                Changed()
            End Set
        End Property

        ''' <summary>Any value other than 0 shows the outline at the left of the first shown
        ''' column: a +/- box on each subtotal row, indented by level; a click on the box
        ''' collapses or expands the node.</summary>
        Public Property OutlineBar As OutlineBarSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.OutlineBar), OutlineBarSettings)
                Return _outlineBar
            End Get
            Set(ByVal value As OutlineBarSettings)
                If InvokeRequired Then Invoke(Sub() Me.OutlineBar = value) : Return
                _outlineBar = value
                Changed()
            End Set
        End Property

        ''' <summary>None, Flat (both directions) or FlatVert (vertical lines only).</summary>
        Public Property GridLines As GridStyleSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.GridLines), GridStyleSettings)
                Return _gridLines
            End Get
            Set(ByVal value As GridStyleSettings)
                If InvokeRequired Then Invoke(Sub() Me.GridLines = value) : Return
                _gridLines = value
                Changed()
            End Set
        End Property

        Public Property GridColor As Color
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.GridColor), Color)
                Return _gridColor
            End Get
            Set(ByVal value As Color)
                If InvokeRequired Then Invoke(Sub() Me.GridColor = value) : Return
                _gridColor = value
                Changed()
            End Set
        End Property

        ''' <summary>Back colour of every second shown body row; Color.Empty for none.</summary>
        Public Property BackColorAlternate As Color
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.BackColorAlternate), Color)
                Return _backAlt
            End Get
            Set(ByVal value As Color)
                If InvokeRequired Then Invoke(Sub() Me.BackColorAlternate = value) : Return
                _backAlt = value
                Changed()
            End Set
        End Property

        ''' <summary>Colour of the area outside the cells.</summary>
        Public Property BackColorBkg As Color
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.BackColorBkg), Color)
                Return _backBkg
            End Get
            Set(ByVal value As Color)
                If InvokeRequired Then Invoke(Sub() Me.BackColorBkg = value) : Return
                _backBkg = value
                Changed()
            End Set
        End Property

        ''' <summary>Highlight of the current row: always, or only while the grid has the focus.</summary>
        Public Property HighLight As ShowSelSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.HighLight), ShowSelSettings)
                Return _highLight
            End Get
            Set(ByVal value As ShowSelSettings)
                If InvokeRequired Then Invoke(Sub() Me.HighLight = value) : Return
                _highLight = value
                Changed()
            End Set
        End Property

        Public Property MousePointer As MousePointerSettings
            Get
                If InvokeRequired Then Return CType(Invoke(Function() Me.MousePointer), MousePointerSettings)
                Return _mousePointer
            End Get
            Set(ByVal value As MousePointerSettings)
                If InvokeRequired Then Invoke(Sub() Me.MousePointer = value) : Return
                _mousePointer = value
                Cursor = If(value = MousePointerSettings.flexHand, Cursors.Hand, Cursors.Default)
            End Set
        End Property

        ''' <summary>Non-zero lets the user drag column borders in the header rows.</summary>
        Public Property AllowUserResizing As AllowUserResizeSettings = AllowUserResizeSettings.flexResizeColumns
        ''' <summary>Non-zero sorts the rows under each node by a header click.</summary>
        Public Property ExplorerBar As ExplorerBarSettings
        ''' <summary>What AutoSize fits: column widths or row heights.</summary>
        Public Property AutoSizeMode As AutoSizeSettings
        ''' <summary>Long text wraps inside its cell (and AutoSize measures it wrapped).</summary>
        Public Property WordWrap As Boolean
        ' Kept for the callers; this grid always selects whole rows, one at a time, draws no
        ' focus rectangle, never extends the last column and resizes only through AutoSize.
        Public Property SelectionMode As SelModeSettings = SelModeSettings.flexSelectionByRow
        Public Property AllowSelection As Boolean = True
        Public Property AllowBigSelection As Boolean = True
        Public Property FocusRect As FocusRectSettings
        Public Property ExtendLastCol As Boolean
        Public Property AutoSizeMouse As Boolean = True
        Public Property AutoResize As Boolean

#End Region

#Region " AutoSize "

        ''' <summary>Fits the widths of columns col1..col2 to their text, or the heights of all
        ''' rows to the text of those columns, as AutoSizeMode says.</summary>
        Public Shadows Sub AutoSize(ByVal col1 As Integer, Optional ByVal col2 As Integer = -1)
            If InvokeRequired Then Invoke(Sub() AutoSize(col1, col2)) : Return
            If col2 < 0 Then col2 = col1
            Dim maxWidth As Integer = If(ColWidthMax > 0, ColWidthMax \ TwipsPerPixel, Integer.MaxValue)
            EnsureLayout()
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                If AutoSizeMode = AutoSizeSettings.flexAutoSizeColWidth Then
                    For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                        Dim w As Integer = 0
                        For r As Integer = 0 To _rows.Count - 1
                            If TextMatrix(r, c) <> "" Then w = Math.Max(w, CInt(Math.Ceiling(g.MeasureString(TextMatrix(r, c), CellFont(r, c)).Width)) + 8 + TreeIndent(c))
                        Next
                        If w > 0 Then _cols(c).Width = Math.Min(w, maxWidth)
                    Next
                Else
                    For r As Integer = 0 To _rows.Count - 1
                        Dim h As Integer = DefaultRowHeight
                        For c As Integer = Math.Max(0, col1) To Math.Min(col2, _cols.Count - 1)
                            If _colX(c) >= 0 AndAlso TextMatrix(r, c) <> "" Then
                                Dim w As Integer = If(WordWrap, Math.Max(1, SpanWidth(r, c, SpanEnd(r, c)) - 6 - TreeIndent(c)), Integer.MaxValue)
                                h = Math.Max(h, CInt(Math.Ceiling(g.MeasureString(TextMatrix(r, c), CellFont(r, c), w).Height)) + 4)
                            End If
                        Next
                        _rows(r).Height = If(h = DefaultRowHeight, 0, h)
                    Next
                End If
            End Using
            Changed()
        End Sub

#End Region

#Region " Layout "

        Private Function NewRow() As GridRow
            Return New GridRow With {.Text = New String(_cols.Count - 1) {}}
        End Function

        Private Function IsCell(ByVal row As Integer, ByVal col As Integer) As Boolean
            Return row >= 0 AndAlso row < _rows.Count AndAlso col >= 0 AndAlso col < _cols.Count
        End Function

        Private Function CheckRow(ByVal row As Integer, Optional ByVal max As Integer = -1) As Integer
            If row < 0 OrElse row > If(max < 0, _rows.Count - 1, max) Then Throw New ArgumentOutOfRangeException("row", row, "Invalid row index")
            Return row
        End Function

        Private Function CheckCol(ByVal col As Integer) As Integer
            If col < 0 OrElse col >= _cols.Count Then Throw New ArgumentOutOfRangeException("col", col, "Invalid column index")
            Return col
        End Function

        ''' <summary>Keeps the current cell inside the grid, on the first body row when there is one.</summary>
        Private Sub Normalize()
            _row = Math.Min(_row, _rows.Count - 1)
            If _row < _fixedRows AndAlso _rows.Count > _fixedRows Then _row = _fixedRows
            _col = Math.Max(0, Math.Min(_col, _cols.Count - 1))
            Changed()
        End Sub

        Private Sub Changed()
            _dirty = True
            If _redraw <> 0 Then Invalidate()
        End Sub

        Private ReadOnly Property DefaultRowHeight As Integer
            Get
                Return Font.Height + 5
            End Get
        End Property

        Private Function RowPixels(ByVal row As Integer) As Integer
            Return If(_rows(row).Height > 0, _rows(row).Height, DefaultRowHeight)
        End Function

        Private ReadOnly Property ScrollX As Integer
            Get
                Return If(_showH, _hbar.Value, 0)
            End Get
        End Property

        Private ReadOnly Property ScrollY As Integer
            Get
                Return If(_showV, _vbar.Value, 0)
            End Get
        End Property

        Private ReadOnly Property ViewWidth As Integer
            Get
                Return ClientSize.Width - If(_showV, _vbar.Width, 0)
            End Get
        End Property

        ''' <summary>Height of the window below the header rows.</summary>
        Private ReadOnly Property BodyHeight As Integer
            Get
                Return Math.Max(0, ClientSize.Height - If(_showH, _hbar.Height, 0) - _headerHeight)
            End Get
        End Property

        Private Sub EnsureLayout()
            If Not _dirty Then Return
            _dirty = False
            Dim maxLevel As Integer = -1
            For Each gr As GridRow In _rows
                If gr.Subtotal Then maxLevel = Math.Max(maxLevel, gr.Level)
            Next
            _strip = If(_outlineBar <> 0 AndAlso maxLevel >= 0, (maxLevel + 1) * Indent + 4, 0)
            _treeCol = _cols.FindIndex(Function(gc) Not gc.Hidden)
            ReDim _colX(_cols.Count - 1)
            Dim x As Integer = 0
            For c As Integer = 0 To _cols.Count - 1
                _colX(c) = If(_cols(c).Hidden, -1, x)
                If Not _cols(c).Hidden Then x += _cols(c).Width
            Next
            _totalWidth = x

            ' A row is shown unless it is hidden or sits under a collapsed node.
            ReDim _top(_rows.Count - 1)
            _shown.Clear()
            _tops.Clear()
            _headerHeight = 0
            _bodyHeight = 0
            Dim open As New List(Of GridRow)
            For r As Integer = 0 To _rows.Count - 1
                Dim gr As GridRow = _rows(r)
                _top(r) = -1
                If r < _fixedRows Then
                    If Not gr.Hidden Then _headerHeight += RowPixels(r)
                    Continue For
                End If
                If gr.Subtotal Then open.RemoveAll(Function(n) n.Level >= gr.Level)
                If Not gr.Hidden AndAlso Not open.Any(Function(n) n.Collapsed) Then
                    _top(r) = _bodyHeight
                    _shown.Add(r)
                    _tops.Add(_bodyHeight)
                    _bodyHeight += RowPixels(r)
                End If
                If gr.Subtotal Then open.Add(gr)
            Next

            ' Scroll bars: each one's need depends on the other's space.
            Dim needV As Boolean = False, needH As Boolean = False
            For pass As Integer = 1 To 2
                needH = _totalWidth > ClientSize.Width - If(needV, _vbar.Width, 0)
                needV = _bodyHeight > ClientSize.Height - _headerHeight - If(needH, _hbar.Height, 0)
            Next
            Dim w As Integer = ClientSize.Width - If(needV, _vbar.Width, 0)
            Dim h As Integer = ClientSize.Height - If(needH, _hbar.Height, 0)
            _showV = needV
            _showH = needH
            SetBar(_vbar, needV, _bodyHeight, h - _headerHeight, DefaultRowHeight)
            SetBar(_hbar, needH, _totalWidth, w, 20)
            If needV Then _vbar.SetBounds(w, 0, _vbar.Width, h)
            If needH Then _hbar.SetBounds(0, h, w, _hbar.Height)
        End Sub

        Private Shared Sub SetBar(ByVal bar As ScrollBar, ByVal need As Boolean, ByVal content As Integer, ByVal view As Integer, ByVal small As Integer)
            bar.Visible = need
            If Not need Then
                bar.Value = 0
                Return
            End If
            view = Math.Max(1, view)
            bar.Maximum = Math.Max(0, content - 1)
            bar.LargeChange = view
            bar.SmallChange = small
            bar.Value = Math.Max(0, Math.Min(bar.Value, content - view))
        End Sub

        ''' <summary>Index in _shown of the body row at body offset y, -1 when none.</summary>
        Private Function ShownIndexAt(ByVal y As Integer) As Integer
            EnsureLayout()
            Dim i As Integer = _tops.BinarySearch(y)
            If i < 0 Then i = (Not i) - 1
            If i < 0 OrElse i >= _shown.Count OrElse y >= _tops(i) + RowPixels(_shown(i)) Then Return -1
            Return i
        End Function

        Private Function HitRow(ByVal p As Point) As Integer
            EnsureLayout()
            If p.X < 0 OrElse p.Y < 0 OrElse p.X >= ViewWidth OrElse p.Y >= _headerHeight + BodyHeight Then Return -1
            If p.Y < _headerHeight Then
                Dim y As Integer = 0
                For r As Integer = 0 To _fixedRows - 1
                    If Not _rows(r).Hidden Then y += RowPixels(r)
                    If p.Y < y Then Return r
                Next
                Return -1
            End If
            Dim i As Integer = ShownIndexAt(p.Y - _headerHeight + ScrollY)
            Return If(i < 0, -1, _shown(i))
        End Function

        Private Function HitCol(ByVal p As Point) As Integer
            EnsureLayout()
            If p.X < 0 OrElse p.Y < 0 OrElse p.X >= ViewWidth OrElse p.Y >= _headerHeight + BodyHeight Then Return -1
            Dim x As Integer = p.X + ScrollX
            For c As Integer = 0 To _cols.Count - 1
                If _colX(c) >= 0 AndAlso x >= _colX(c) AndAlso x < _colX(c) + _cols(c).Width Then Return c
            Next
            Return -1
        End Function

        ''' <summary>With spill on, a non-empty cell's text runs over the empty shown cells to its
        ''' right; returns the last column of that span.</summary>
        Private Function SpanEnd(ByVal row As Integer, ByVal col As Integer) As Integer
            Dim last As Integer = col
            If _merge = MergeSettings.flexMergeSpill AndAlso TextMatrix(row, col) <> "" Then
                For c As Integer = col + 1 To _cols.Count - 1
                    If _colX(c) < 0 Then Continue For
                    If TextMatrix(row, c) <> "" Then Exit For
                    last = c
                Next
            End If
            Return last
        End Function

        Private Function TreeIndent(ByVal col As Integer) As Integer
            Return If(col = _treeCol, _strip, 0)
        End Function

        Private Function SpanWidth(ByVal row As Integer, ByVal col As Integer, ByVal last As Integer) As Integer
            Return _colX(last) + _cols(last).Width - _colX(col)
        End Function

        Private Function CellFont(ByVal row As Integer, ByVal col As Integer) As Font
            Dim i As Integer = If(CBool(Cell(CellPropertySettings.flexcpFontBold, row, col)), 1, 0) +
                               If(CBool(Cell(CellPropertySettings.flexcpFontUnderline, row, col)), 2, 0)
            If _fonts(i) Is Nothing Then _fonts(i) = New Font(Font, CType(i, FontStyle))
            Return _fonts(i)
        End Function

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            _fonts = New Font(3) {}
            Changed()
            MyBase.OnFontChanged(e)
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            Changed()
            MyBase.OnResize(e)
        End Sub

#End Region

#Region " Painting "

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            PaintGrid(e)
        End Sub

        ''' <summary>Control.Refresh, on the grid's own thread as every member above.</summary>
        Public Overrides Sub Refresh()
            If InvokeRequired Then Invoke(Sub() Refresh()) : Return
            MyBase.Refresh()
        End Sub

        Private Sub PaintGrid(ByVal e As PaintEventArgs)
            EnsureLayout()
            Dim g As Graphics = e.Graphics
            Dim viewH As Integer = _headerHeight + BodyHeight
            Using bkg As New SolidBrush(_backBkg)
                g.FillRectangle(bkg, 0, 0, ViewWidth, viewH)
            End Using
            If _showV AndAlso _showH Then g.FillRectangle(SystemBrushes.Control, ViewWidth, viewH, _vbar.Width, _hbar.Height)

            g.SetClip(New Rectangle(0, _headerHeight, ViewWidth, BodyHeight))
            Dim i As Integer = Math.Max(0, ShownIndexAt(ScrollY))
            While i < _shown.Count AndAlso _tops(i) - ScrollY < BodyHeight
                PaintRow(g, _shown(i), _headerHeight + _tops(i) - ScrollY, i Mod 2 = 1)
                i += 1
            End While
            g.SetClip(New Rectangle(0, 0, ViewWidth, _headerHeight))
            Dim y As Integer = 0
            For r As Integer = 0 To Math.Min(_fixedRows, _rows.Count) - 1
                If _rows(r).Hidden Then Continue For
                PaintRow(g, r, y, False)
                y += RowPixels(r)
            Next
            g.ResetClip()
        End Sub

        Private Sub PaintRow(ByVal g As Graphics, ByVal r As Integer, ByVal y As Integer, ByVal alternate As Boolean)
            Dim gr As GridRow = _rows(r)
            Dim h As Integer = RowPixels(r)
            Dim fixedRow As Boolean = r < _fixedRows
            Dim selected As Boolean = Not fixedRow AndAlso r = _row AndAlso
                (_highLight = ShowSelSettings.flexHighlightAlways OrElse (_highLight = ShowSelSettings.flexHighlightWithFocus AndAlso Focused))
            Dim rowBack As Color = If(alternate AndAlso Not _backAlt.IsEmpty, _backAlt, BackColor)
            Dim sx As Integer = ScrollX

            Dim c As Integer = 0
            While c < _cols.Count
                If _colX(c) < 0 Then
                    c += 1
                    Continue While
                End If
                Dim last As Integer = SpanEnd(r, c)
                Dim x As Integer = _colX(c) - sx
                Dim span As New Rectangle(x, y, SpanWidth(r, c, last), h)
                Dim header As Boolean = fixedRow OrElse c < _fixedCols
                For k As Integer = c To last
                    If _colX(k) < 0 Then Continue For
                    Dim back As Color = If(header, SystemColors.Control, If(selected, SystemColors.Highlight, rowBack))
                    If Not header AndAlso Not selected AndAlso gr.Props.ContainsKey(k * 32 + CellPropertySettings.flexcpBackColor) Then
                        back = ColorTranslator.FromOle(CInt(gr.Props(k * 32 + CellPropertySettings.flexcpBackColor)))
                    End If
                    Using b As New SolidBrush(back)
                        g.FillRectangle(b, _colX(k) - sx, y, _cols(k).Width, h)
                    End Using
                Next

                If c = _treeCol AndAlso _strip > 0 AndAlso gr.Subtotal AndAlso Not fixedRow Then
                    Dim box As Rectangle = NodeBox(r, y)
                    box.Offset(-sx, 0)
                    g.FillRectangle(SystemBrushes.Window, box)
                    g.DrawRectangle(SystemPens.ControlDarkDark, box)
                    g.DrawLine(SystemPens.ControlText, box.Left + 2, box.Top + 4, box.Right - 2, box.Top + 4)
                    If gr.Collapsed Then g.DrawLine(SystemPens.ControlText, box.Left + 4, box.Top + 2, box.Left + 4, box.Bottom - 2)
                End If

                Dim text As String = TextMatrix(r, c)
                If text <> "" Then
                    Dim fore As Color = If(selected, SystemColors.HighlightText, ForeColor)
                    If Not selected AndAlso gr.Props.ContainsKey(c * 32 + CellPropertySettings.flexcpForeColor) Then
                        fore = ColorTranslator.FromOle(CInt(gr.Props(c * 32 + CellPropertySettings.flexcpForeColor)))
                    End If
                    Dim align As Integer = CInt(Cell(CellPropertySettings.flexcpAlignment, r, c))
                    Using sf As New StringFormat(), b As New SolidBrush(fore)
                        sf.Alignment = CType(Math.Min(2, Math.Max(0, align \ 3)), StringAlignment)
                        sf.LineAlignment = CType(align Mod 3, StringAlignment)
                        sf.Trimming = StringTrimming.EllipsisCharacter
                        If Not WordWrap Then sf.FormatFlags = StringFormatFlags.NoWrap
                        g.DrawString(text, CellFont(r, c), b, New RectangleF(span.X + 3 + TreeIndent(c), span.Y + 1, span.Width - 6 - TreeIndent(c), span.Height - 2), sf)
                    End Using
                End If
                If fixedRow AndAlso c = _sortCol Then
                    Dim tx As Integer = span.Right - 12, ty As Integer = y + h \ 2
                    g.FillPolygon(SystemBrushes.ControlDark, If(_sortDesc,
                        New Point() {New Point(tx, ty - 2), New Point(tx + 8, ty - 2), New Point(tx + 4, ty + 3)},
                        New Point() {New Point(tx, ty + 3), New Point(tx + 8, ty + 3), New Point(tx + 4, ty - 2)}))
                End If

                If header Then
                    g.DrawLine(SystemPens.ControlDark, span.Right - 1, y, span.Right - 1, y + h - 1)
                    g.DrawLine(SystemPens.ControlDark, span.Left, y + h - 1, span.Right - 1, y + h - 1)
                ElseIf _gridLines <> GridStyleSettings.flexGridNone Then
                    Using p As New Pen(_gridColor)
                        g.DrawLine(p, span.Right - 1, y, span.Right - 1, y + h - 1)
                        If _gridLines = GridStyleSettings.flexGridFlat Then g.DrawLine(p, span.Left, y + h - 1, span.Right - 1, y + h - 1)
                    End Using
                End If
                c = last + 1
            End While
        End Sub

        ''' <summary>The +/- box of a subtotal row, in unscrolled coordinates.</summary>
        Private Function NodeBox(ByVal r As Integer, ByVal y As Integer) As Rectangle
            Dim size As Integer = 8
            If _treeCol < 0 Then Return Rectangle.Empty
            Return New Rectangle(_colX(_treeCol) + Math.Max(0, CInt(_rows(r).Level)) * Indent + 3, y + (Math.Min(RowPixels(r), DefaultRowHeight) - size) \ 2, size, size)
        End Function

#End Region

#Region " User input "

        Private Sub MoveTo(ByVal newRow As Integer, ByVal newCol As Integer, ByVal scroll As Boolean)
            If newRow = _row AndAlso newCol = _col Then Return
            Dim args As New _IVSFlexGridEvents_BeforeRowColChangeEvent(_row, _col, newRow, newCol, False)
            RaiseEvent BeforeRowColChange(Me, args)
            If args.cancel Then Return
            _row = newRow
            _col = newCol
            If scroll Then ScrollIntoView(newRow)
            Invalidate()
            RaiseEvent RowColChange(Me, EventArgs.Empty)
            RaiseEvent SelChange(Me, EventArgs.Empty)
        End Sub

        Private Sub ScrollIntoView(ByVal row As Integer)
            EnsureLayout()
            If row < _fixedRows OrElse _top(row) < 0 OrElse Not _showV Then Return
            If _top(row) < ScrollY Then
                _vbar.Value = _top(row)
            ElseIf _top(row) + RowPixels(row) > ScrollY + BodyHeight Then
                _vbar.Value = Math.Min(_bodyHeight - BodyHeight, _top(row) + RowPixels(row) - BodyHeight)
            End If
        End Sub

        ''' <summary>Collapses or expands a subtotal row after a cancelable BeforeCollapse.</summary>
        Private Sub ToggleNode(ByVal row As Integer)
            Dim gr As GridRow = _rows(row)
            Dim args As New _IVSFlexGridEvents_BeforeCollapseEvent(row, CShort(If(gr.Collapsed, CollapsedSettings.flexOutlineExpanded, CollapsedSettings.flexOutlineCollapsed)), False)
            RaiseEvent BeforeCollapse(Me, args)
            If args.cancel Then Return
            gr.Collapsed = Not gr.Collapsed
            Changed()
            If gr.Collapsed AndAlso _row > row AndAlso _row < EndOfNode(row) Then MoveTo(row, _col, True)
        End Sub

        Private Shared Function ShiftBits(ByVal keys As Keys) As Short
            Return CShort(If((keys And Keys.Shift) <> 0, 1, 0) Or If((keys And Keys.Control) <> 0, 2, 0) Or If((keys And Keys.Alt) <> 0, 4, 0))
        End Function

        Private Shared Function ButtonBits(ByVal buttons As MouseButtons) As Short
            Return CShort(If((buttons And MouseButtons.Left) <> 0, 1, 0) Or If((buttons And MouseButtons.Right) <> 0, 2, 0) Or If((buttons And MouseButtons.Middle) <> 0, 4, 0))
        End Function

        ''' <summary>The column whose right border is within 3 pixels of p in a header row, else -1.</summary>
        Private Function ResizeColAt(ByVal p As Point) As Integer
            If AllowUserResizing = 0 OrElse p.Y < 0 OrElse p.Y >= _headerHeight Then Return -1
            EnsureLayout()
            For c As Integer = _cols.Count - 1 To 0 Step -1
                If _colX(c) >= 0 AndAlso Math.Abs(p.X + ScrollX - (_colX(c) + _cols(c).Width)) <= 3 Then Return c
            Next
            Return -1
        End Function

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            _mouse = e.Location
            Dim r As Integer = HitRow(e.Location), c As Integer = HitCol(e.Location)
            If e.Button = MouseButtons.Left AndAlso ResizeColAt(e.Location) >= 0 Then
                _resizeCol = ResizeColAt(e.Location)
                _resizeX = e.X
                _resizeW = _cols(_resizeCol).Width
            ElseIf r >= _fixedRows Then
                Dim box As Rectangle = NodeBox(r, 0)
                If _strip > 0 AndAlso _rows(r).Subtotal AndAlso e.X + ScrollX >= box.Left - 2 AndAlso e.X + ScrollX <= box.Right + 2 Then
                    ToggleNode(r)
                Else
                    MoveTo(r, If(c < 0, _col, c), True)
                End If
            ElseIf r >= 0 AndAlso c >= 0 AndAlso ExplorerBar <> 0 AndAlso e.Button = MouseButtons.Left Then
                Sort(c)
            End If
            RaiseEvent MouseDownEvent(Me, New _IVSFlexGridEvents_MouseDownEvent(ButtonBits(e.Button), ShiftBits(ModifierKeys), e.X, e.Y))
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            _mouse = e.Location
            If _resizeCol >= 0 Then
                Dim w As Integer = Math.Max(4, _resizeW + e.X - _resizeX)
                If ColWidthMax > 0 Then w = Math.Min(w, ColWidthMax \ TwipsPerPixel)
                _cols(_resizeCol).Width = w
                Changed()
            End If
            RaiseEvent MouseMoveEvent(Me, New _IVSFlexGridEvents_MouseMoveEvent(ButtonBits(e.Button), ShiftBits(ModifierKeys), e.X, e.Y))
            If _resizeCol >= 0 OrElse ResizeColAt(e.Location) >= 0 Then
                Cursor = Cursors.VSplit
            Else
                Cursor = If(_mousePointer = MousePointerSettings.flexHand, Cursors.Hand, Cursors.Default)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            _mouse = e.Location
            If _resizeCol >= 0 Then
                Dim c As Integer = _resizeCol
                _resizeCol = -1
                RaiseEvent AfterUserResize(Me, New _IVSFlexGridEvents_AfterUserResizeEvent(-1, c))
            End If
            RaiseEvent MouseUpEvent(Me, New _IVSFlexGridEvents_MouseUpEvent(ButtonBits(e.Button), ShiftBits(ModifierKeys), e.X, e.Y))
            MyBase.OnMouseUp(e)
        End Sub

        ''' <summary>A double click on a subtotal row (outside its +/- box, which takes single
        ''' clicks) collapses or expands it; then DblClick is raised.</summary>
        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            Dim r As Integer = MouseRow
            If r >= _fixedRows AndAlso _rows(r).Subtotal AndAlso _mouse.X + ScrollX > NodeBox(r, 0).Right + 2 Then ToggleNode(r)
            RaiseEvent DblClick(Me, e)
            MyBase.OnDoubleClick(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            If _showV Then
                _vbar.Value = Math.Max(0, Math.Min(_bodyHeight - BodyHeight, _vbar.Value - (e.Delta \ 120) * 3 * DefaultRowHeight))
            End If
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.PageUp, Keys.PageDown, Keys.Home, Keys.End
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>KeyDownEvent first (a handler may zero keyCode to stop the key), then the
        ''' arrow, page and Home/End keys move the current row over the shown rows.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            Dim args As New _IVSFlexGridEvents_KeyDownEvent(CShort(e.KeyCode), ShiftBits(e.Modifiers))
            RaiseEvent KeyDownEvent(Me, args)
            MyBase.OnKeyDown(e)
            EnsureLayout()
            If args.keyCode = 0 OrElse _shown.Count = 0 Then Return
            Dim i As Integer = _shown.IndexOf(_row)
            Dim page As Integer = Math.Max(1, BodyHeight \ DefaultRowHeight - 1)
            Select Case CType(args.keyCode, Keys)
                Case Keys.Up : i = If(i < 0, 0, i - 1)
                Case Keys.Down : i += 1
                Case Keys.PageUp : i -= page
                Case Keys.PageDown : i = If(i < 0, 0, i) + page
                Case Keys.Home : i = 0
                Case Keys.End : i = _shown.Count - 1
                Case Else : Return
            End Select
            MoveTo(_shown(Math.Max(0, Math.Min(i, _shown.Count - 1))), _col, True)
            e.Handled = True
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            Invalidate()
            MyBase.OnGotFocus(e)
        End Sub

        Protected Overrides Sub OnLostFocus(ByVal e As EventArgs)
            Invalidate()
            MyBase.OnLostFocus(e)
        End Sub

        ''' <summary>Sorts each run of plain rows between subtotal rows by a column, ascending,
        ''' or descending on a second click; the outline stays as it is.</summary>
        Private Sub Sort(ByVal col As Integer)
            _sortDesc = (col = _sortCol) AndAlso Not _sortDesc
            _sortCol = col
            Dim current As GridRow = If(_row >= 0, _rows(_row), Nothing)
            Dim r As Integer = _fixedRows
            While r < _rows.Count
                Dim last As Integer = r
                While last < _rows.Count AndAlso Not _rows(last).Subtotal
                    last += 1
                End While
                If last > r Then
                    Dim part As List(Of GridRow) = _rows.GetRange(r, last - r)
                    Dim sorted As IEnumerable(Of GridRow) = part.OrderBy(Function(x) If(x.Text(col), ""), Comparer(Of String).Create(AddressOf CompareText))
                    If _sortDesc Then sorted = part.OrderByDescending(Function(x) If(x.Text(col), ""), Comparer(Of String).Create(AddressOf CompareText))
                    Dim items As List(Of GridRow) = sorted.ToList()
                    _rows.RemoveRange(r, last - r)
                    _rows.InsertRange(r, items)
                End If
                r = last + 1
            End While
            If current IsNot Nothing Then _row = _rows.IndexOf(current)
            Changed()
        End Sub

        ''' <summary>Numbers and dates compare by value, other text alphabetically.</summary>
        Private Shared Function CompareText(ByVal a As String, ByVal b As String) As Integer
            Dim x, y As Double, d1, d2 As Date
            If Double.TryParse(a, x) AndAlso Double.TryParse(b, y) Then Return x.CompareTo(y)
            If Date.TryParse(a, d1) AndAlso Date.TryParse(b, d2) Then Return d1.CompareTo(d2)
            Return String.Compare(a, b, StringComparison.CurrentCultureIgnoreCase)
        End Function

#End Region

    End Class

End Namespace
