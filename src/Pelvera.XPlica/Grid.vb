Imports AxVSFlex7U
Imports VSFlex7U

Namespace Global.Pelvera.Application.Utility

    ''' <summary>
    ''' What every content grid of the program does alike: event handlers that the screens attach
    ''' to their grids (outline keys, highlight with the focus, sizing after a column resize,
    ''' bringing an opened node into view), column alignment and widths, row heights, subtotal
    ''' (node) rows, and switching painting off and on around a load.
    ''' </summary>
    Public Module Grid

        ''' <summary>Twips in a pixel, the unit of the grid's column widths.</summary>
        Private Const TwipsPerPixel As Integer = 15

#Region " Event handlers "

        ''' <summary>
        ''' KeyDownEvent handler. On a node row Right or + opens the node and Left or - closes
        ''' it; Left on any other row moves to the row's node. Keys with Shift, Ctrl or Alt are
        ''' left alone, and so is every other key.
        ''' </summary>
        Public Sub OnGridKeyDown(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_KeyDownEvent)
            Dim flexGrid As AxVSFlexGrid = TryCast(sender, AxVSFlexGrid)
            Dim row As Integer
            Dim parentRow As Integer

            If flexGrid Is Nothing OrElse e Is Nothing OrElse e.shift <> 0 Then Return
            row = flexGrid.Row
            If row < flexGrid.FixedRows OrElse row >= flexGrid.Rows Then Return

            Select Case CType(e.keyCode, Keys)
                Case Keys.Right, Keys.Add
                    If flexGrid.IsSubtotal(row) AndAlso _
                            flexGrid.IsCollapsed(row) <> CollapsedSettings.flexOutlineExpanded Then
                        flexGrid.IsCollapsed(row) = CollapsedSettings.flexOutlineExpanded
                        ShowNode(flexGrid, row)
                        e.keyCode = 0
                    End If
                Case Keys.Left, Keys.Subtract
                    If flexGrid.IsSubtotal(row) AndAlso _
                            flexGrid.IsCollapsed(row) = CollapsedSettings.flexOutlineExpanded Then
                        flexGrid.IsCollapsed(row) = CollapsedSettings.flexOutlineCollapsed
                        e.keyCode = 0
                    ElseIf e.keyCode = Keys.Left Then
                        parentRow = flexGrid.GetNodeRow(row, NodeTypeSettings.flexNTParent)
                        If parentRow >= flexGrid.FixedRows Then
                            flexGrid.Row = parentRow
                            If Not flexGrid.RowIsVisible(parentRow) Then
                                flexGrid.TopRow = parentRow
                            End If
                            e.keyCode = 0
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Enter handler: the current row shows highlighted while the grid has the focus.
        ''' </summary>
        Public Sub OnGridGotFocus(ByVal sender As Object, ByVal e As EventArgs)
            Dim flexGrid As AxVSFlexGrid = TryCast(sender, AxVSFlexGrid)
            If flexGrid Is Nothing Then Return
            flexGrid.HighLight = ShowSelSettings.flexHighlightAlways
        End Sub

        ''' <summary>
        ''' Leave handler: without the focus the grid shows no highlighted row, so the grid that
        ''' has the focus is the one that stands out.
        ''' </summary>
        Public Sub OnGridLostFocus(ByVal sender As Object, ByVal e As EventArgs)
            Dim flexGrid As AxVSFlexGrid = TryCast(sender, AxVSFlexGrid)
            If flexGrid Is Nothing Then Return
            flexGrid.HighLight = ShowSelSettings.flexHighlightWithFocus
        End Sub

        ''' <summary>
        ''' DblClick handler, run after the grid has opened or closed the node under the mouse:
        ''' an opened node is scrolled up so that as many of its rows as fit come into view.
        ''' Also called directly with the grid as sender.
        ''' </summary>
        Public Sub OnGridRowExpanded(ByVal sender As Object, ByVal e As EventArgs)
            Dim flexGrid As AxVSFlexGrid = TryCast(sender, AxVSFlexGrid)
            Dim row As Integer

            If flexGrid Is Nothing Then Return
            row = flexGrid.MouseRow
            If row < flexGrid.FixedRows OrElse row >= flexGrid.Rows Then
                row = flexGrid.Row
            End If
            If row < flexGrid.FixedRows OrElse row >= flexGrid.Rows Then Return

            If flexGrid.IsSubtotal(row) AndAlso _
                    flexGrid.IsCollapsed(row) = CollapsedSettings.flexOutlineExpanded Then
                ShowNode(flexGrid, row)
            End If
        End Sub

        ''' <summary>
        ''' AfterUserResize handler: a column of a new width wraps its text anew, so the row
        ''' heights are fitted again.
        ''' </summary>
        Public Sub OnGridAfterUserResize(ByVal sender As Object, ByVal e As _IVSFlexGridEvents_AfterUserResizeEvent)
            Dim flexGrid As AxVSFlexGrid = TryCast(sender, AxVSFlexGrid)
            If flexGrid Is Nothing Then Return
            AutoSizeContentGrid(flexGrid)
        End Sub

#End Region

#Region " Layout "

        ''' <summary>
        ''' Aligns every column's text to the top left, which keeps wrapped rows readable.
        ''' Callers change single columns afterwards (numbers to the right).
        ''' </summary>
        Public Sub SetColAlignmentContentGrid(ByVal flexGrid As AxVSFlexGrid)
            If flexGrid Is Nothing Then Return
            For col As Integer = 0 To flexGrid.Cols - 1
                flexGrid.ColAlignment(col) = AlignmentSettings.flexAlignLeftTop
            Next
        End Sub

        ''' <summary>
        ''' Shares the grid's width (less a vertical scroll bar) equally among the shown columns,
        ''' and keeps automatic sizing from making a column wider than that width. Hidden columns
        ''' keep their widths. A grid with no width yet is left as it is.
        ''' </summary>
        Public Sub ResizeContentGrid(ByVal flexGrid As AxVSFlexGrid)
            Dim availableWidth As Integer
            Dim shownCols As Integer = 0

            If flexGrid Is Nothing OrElse flexGrid.Cols = 0 Then Return
            availableWidth = flexGrid.ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 5
            If availableWidth <= 0 Then Return

            For col As Integer = 0 To flexGrid.Cols - 1
                If Not flexGrid.ColHidden(col) Then
                    shownCols += 1
                End If
            Next
            If shownCols = 0 Then Return

            For col As Integer = 0 To flexGrid.Cols - 1
                If Not flexGrid.ColHidden(col) Then
                    flexGrid.ColWidth(col) = (availableWidth \ shownCols) * TwipsPerPixel
                End If
            Next
            flexGrid.ColWidthMax = availableWidth * TwipsPerPixel
        End Sub

        ''' <summary>
        ''' Fits every row's height to its text, wrapped in the column widths as they are.
        ''' </summary>
        Public Sub AutoSizeContentGrid(ByVal flexGrid As AxVSFlexGrid)
            If flexGrid Is Nothing OrElse flexGrid.Cols = 0 OrElse flexGrid.Rows = 0 Then Return
            flexGrid.AutoSizeMode = AutoSizeSettings.flexAutoSizeRowHeight
            flexGrid.AutoSize(0, flexGrid.Cols - 1)
        End Sub

#End Region

#Region " Loading "

        ''' <summary>
        ''' Adds a node row at the end of the grid: the text's tab-separated fields fill the
        ''' columns, the row is a subtotal row of outline level 1 (callers set deeper levels),
        ''' bold over all its columns when asked, and closed when asked.
        ''' </summary>
        Public Sub AddSubtotaledItem(ByVal flexGrid As AxVSFlexGrid, ByVal text As String, ByVal bold As Boolean, ByVal collapsed As Boolean)
            Dim row As Integer

            If flexGrid Is Nothing Then Return
            flexGrid.AddItem(text)
            row = flexGrid.Rows - 1
            flexGrid.IsSubtotal(row) = True
            flexGrid.RowOutlineLevel(row) = 1
            If bold AndAlso flexGrid.Cols > 0 Then
                flexGrid.Cell(CellPropertySettings.flexcpFontBold, row, 0, row, flexGrid.Cols - 1) = True
            End If
            If collapsed Then
                flexGrid.IsCollapsed(row) = CollapsedSettings.flexOutlineCollapsed
            Else
                flexGrid.IsCollapsed(row) = CollapsedSettings.flexOutlineExpanded
            End If
        End Sub

        ''' <summary>
        ''' Before a load adds its rows: the grid stops painting until OnEndGridLoad.
        ''' </summary>
        Public Sub OnBeginGridLoad(ByVal flexGrid As AxVSFlexGrid)
            If flexGrid Is Nothing Then Return
            flexGrid.Redraw = RedrawSettings.flexRDNone
        End Sub

        ''' <summary>
        ''' After a load: with autoSize the row heights are fitted to the text; the first row
        ''' under the header becomes the current row and shows at the top; the grid paints again.
        ''' </summary>
        Public Sub OnEndGridLoad(ByVal flexGrid As AxVSFlexGrid, ByVal autoSize As Boolean)
            If flexGrid Is Nothing Then Return
            Try
                If autoSize Then
                    AutoSizeContentGrid(flexGrid)
                End If
                If flexGrid.Rows > flexGrid.FixedRows Then
                    flexGrid.Row = flexGrid.FixedRows
                    flexGrid.TopRow = flexGrid.FixedRows
                End If
            Finally
                flexGrid.Redraw = RedrawSettings.flexRDDirect
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' Scrolls an open node up to the top of the grid when its last row is out of view.
        ''' </summary>
        Private Sub ShowNode(ByVal flexGrid As AxVSFlexGrid, ByVal row As Integer)
            Dim level As Integer = flexGrid.RowOutlineLevel(row)
            Dim lastRow As Integer = row

            Do While lastRow + 1 < flexGrid.Rows
                If flexGrid.IsSubtotal(lastRow + 1) AndAlso flexGrid.RowOutlineLevel(lastRow + 1) <= level Then
                    Exit Do
                End If
                lastRow += 1
            Loop
            If lastRow > row AndAlso Not flexGrid.RowIsVisible(lastRow) Then
                flexGrid.TopRow = row
            End If
        End Sub

    End Module

End Namespace
