' Shows the saved results of a SharePoint library export as four tabbed grid pages: Summary,
' Errors, Details and Task Settings. The constructor builds one ActivityGridPageView per tab title
' and hooks the same resize and mouse handlers to every page grid. The base class passes a page
' name to Initialize and then Load, and both select the matching per-tab routine. The Summary,
' Details and Errors loaders read a base activity file plus CSV logs through ADO and walk them one
' source/destination pair at a time, adding outline rows and reporting progress. The cancel flag
' is reset by Load, set by CancelLoad and checked by every loading loop.
Imports Pelvera.XPlica.UI
Imports Pelvera.StorageExport
Imports System.Windows.Forms
Imports VSFlex7U
Imports VSFlex7U.CellPropertySettings
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Pelvera.XPlica.DLExportWizard

Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging

Imports Pelvera.XPlica.SharePoint.Exporting

Imports Pelvera.SharePoint.Browsing
Imports Pelvera.SharePoint.Administration
Imports Pelvera.XPlica.SharePoint.Exporting.ExportSettings.ErrorLogSchema
Public Class TaskActivityViewer : Inherits TaskActivityViewerBase

#Region " Constants "

    ''' <summary>
    ''' These titles are the page names given to each ActivityGridPageView, and they are also the
    ''' keys that Initialize, Load and GetContentGrid switch on, so renaming one changes all three
    ''' lookups.
    ''' </summary>
    Private Const TabTitleSummary As String = "Summary"
    Private Const TabTitleDetails As String = "Details"
    Private Const TabTitleErrors As String = "Errors"
    Private Const TabTitleSettings As String = "Task Settings"

    ''' <summary>
    ''' Each description is shown on the page whose title has the same position in TabTitles.
    ''' </summary>
    Private Const TabDescSummary As String = "Displays the summary of the export process"
    Private Const TabDescDetails As String = "Displays a detailed report of the exprot process"
    Private Const TabDescErrors As String = "Displays the errors occurred in the export"
    Private Const TabDescSettings As String = "Displays the export settings of this task at the time of export"

#End Region

#Region " Initialization "

#Region " Variables "

    ''' <summary>
    ''' The array order sets the order in which pages are built and added, so Errors comes before
    ''' Details. TabDescriptions must list its entries in the same positions.
    ''' </summary>
    Private TabTitles() As String = New String() {TabTitleSummary, TabTitleErrors, TabTitleDetails, TabTitleSettings}
    Private TabDescriptions() As String = New String() {TabDescSummary, TabDescErrors, TabDescDetails, TabDescSettings}

    ''' <summary>
    ''' Filled by the constructor, one page per title, and searched by GetContentGrid to find a
    ''' tab's grid.
    ''' </summary>
    Private Pages() As ActivityGridPageView

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Builds each tab page, wires its grid events and registers it in _taskActivityPages in title
    ''' order.
    ''' </summary>
    Public Sub New()
        Dim Index As Integer

        ' The numbered labels inside this block are what Err.Erl passes to the error log, showing
        ' which step failed.
        Try
10:             _taskActivityPages = New System.Collections.ArrayList(TabTitles.Length)

20:             ReDim Pages(TabTitles.Length)

            ' Every page gets the same three handlers, so the link cursor, click-to-open and
            ' auto-size-on-resize behaviour works on all four grids.
            For Index = 0 To TabTitles.Length - 1

30:                 Pages(Index) = New ActivityGridPageView(TabTitles(Index))

40:                 Pages(Index).Description = TabDescriptions(Index)
                ' A 3-pixel padding on all sides keeps the docked grid off the page edges.
                Pages(Index).DockPadding.All = 3
                ' The resize handler re-fits row heights after the user drags a column border.
                AddHandler Pages(Index).ContentGrid.AfterUserResize, New AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEventHandler(AddressOf OnGridAfterUserResize)
                AddHandler Pages(Index).ContentGrid.MouseMoveEvent, New AxVSFlex7U._IVSFlexGridEvents_MouseMoveEventHandler(AddressOf OnGridMouseMoveEvent)
                AddHandler Pages(Index).ContentGrid.MouseDownEvent, New AxVSFlex7U._IVSFlexGridEvents_MouseDownEventHandler(AddressOf OnGridMouseDownEvent)

50:                 _taskActivityPages.Add(Pages(Index))

            Next

        Catch excp As Exception

            ' The error is logged and not rethrown, so the viewer is still created with whichever
            ' pages were built before the failure.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)

        End Try
    End Sub

#End Region

#End Region

#Region " Implementation "

#Region " Public Methods "

    ''' <summary>
    ''' Sets up the empty grid (columns, headers, styling) for one tab. Names that match no tab
    ''' title only get the base initialization.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal pageViewName As String)
        Try
            ' The base class runs first, before this tab's grid is configured.
            MyBase.Initialize(pageViewName)

            Select Case pageViewName
                Case TabTitleSummary
                    InitializeSummaryGrid()

                Case TabTitleDetails
                    InitializeLogGrid()

                Case TabTitleErrors
                    InitializeErrorLogGrid()

                Case TabTitleSettings
                    InitializeTaskSettingsGrid()
            End Select

        Catch excp As Exception

            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, pageViewName)

        End Try
    End Sub

    ''' <summary>
    ''' Fills one tab's grid with data. Each loader also drives the progress display through
    ''' UpdateProgress.
    ''' </summary>
    Public Overrides Sub Load(ByVal pageViewName As String)
        Try
            MyBase.Load(pageViewName)

            ' Clears any cancel left from an earlier load, so a new load is not stopped at its
            ' first loop check.
            mblnIsCancelled = False

            Select Case pageViewName
                Case TabTitleSummary
                    LoadExportSummary()

                Case TabTitleDetails
                    LoadActivityLog()

                Case TabTitleErrors
                    LoadErrorLogData()

                Case TabTitleSettings
                    LoadTaskSettings()
            End Select

        Catch excp As Exception

            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description, pageViewName)

        End Try
    End Sub

    ''' <summary>
    ''' Requests a stop of the current load. The Summary, Details and Errors loops read
    ''' mblnIsCancelled on each pass, while the Settings load runs inside ExportManager and is
    ''' stopped through CancelLoading.
    ''' </summary>
    Public Overrides Function CancelLoad(ByVal PageViewName As String) As Boolean
        mblnIsCancelled = True

        ' Turns off the cancel option so the user cannot cancel twice while the loop winds down.
        processStatusUpdater.CanCancel = False

        ' Only the settings tab's filling happens in ExportManager.FillData, so only that tab
        ' needs ExportManager told directly.
        If PageViewName = TabTitleSettings Then
            ExportManager.CancelLoading()
        End If
    End Function

#End Region

#Region " Summary Tab "

#Region " Public Methods "

    ''' <summary>
    ''' Applies the common grid look and splits the width evenly between columns. Callers must set
    ''' Cols and header text first, because the width is divided by the current column count.
    ''' </summary>
    Private Sub InitializeGridSettings(ByVal AGrid As AxVSFlex7U.AxVSFlexGrid)
        Dim intCtr As Integer
        Dim Size As Double

        ' A single row leaves only the fixed header row, which drops any data from an earlier
        ' load.
        AGrid.Rows = 1

        ' Drawing is suspended while many properties change and is turned back on at the end.
        AGrid.Redraw = RedrawSettings.flexRDNone
        AGrid.AutoSizeMouse = False
        AGrid.AllowUserResizing = AllowUserResizeSettings.flexResizeColumns
        AGrid.ExtendLastCol = False

        AGrid.FixedRows = 1
        AGrid.FixedCols = 0

        ' Word wrap together with the row-height auto-size mode set below lets long URLs and
        ' remarks grow rows taller, not wider.
        AGrid.WordWrap = True
        AGrid.MergeCells = MergeSettings.flexMergeNever
        ' Shows outline symbols, which the loaders use through IsSubtotal and RowOutlineLevel to
        ' build collapsible pair and item nodes.
        AGrid.OutlineBar = OutlineBarSettings.flexOutlineBarSymbolsLeaf
        AGrid.GridLines = GridStyleSettings.flexGridFlat
        AGrid.GridColor = Color.WhiteSmoke
        AGrid.FocusRect = FocusRectSettings.flexFocusNone

        AGrid.SelectionMode = SelModeSettings.flexSelectionByRow
        AGrid.HighLight = ShowSelSettings.flexHighlightWithFocus
        AGrid.AllowBigSelection = False
        ' Selection is off because the grids are read-only reports. Clicks are handled only by the
        ' link handler.
        AGrid.AllowSelection = False

        ' The width minus a vertical scroll bar is converted to twips. For example, a 620-pixel
        ' grid with a 17-pixel bar gives 603 pixels, or 9045 twips at 15 twips per pixel, so each
        ' of 3 columns gets 3015 twips.
        Size = PixelsToTwipsX(AGrid.Width - SystemInformation.VerticalScrollBarWidth)

        For intCtr = 0 To (AGrid.Cols - 1)
            AGrid.ColAlignment(intCtr) = AlignmentSettings.flexAlignLeftTop
            AGrid.ColWidth(intCtr) = Size / AGrid.Cols
        Next

        ' From here on, AutoSize calls change row heights to fit the wrapped text.
        AGrid.AutoSizeMode = AutoSizeSettings.flexAutoSizeRowHeight
        AGrid.Redraw = RedrawSettings.flexRDDirect
    End Sub

#End Region

#Region " Summary Tab "

    ''' <summary>
    ''' Summary has three columns: source and destination URLs, and a Remarks column that holds the
    ''' export status on each pair's header row.
    ''' </summary>
    Private Sub InitializeSummaryGrid()
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid

        ContentGrid = GetContentGrid(TabTitleSummary)

        With ContentGrid

            .Cols = 3
            .TextMatrix(0, 0) = "Source"
            .TextMatrix(0, 1) = "Destination"
            .TextMatrix(0, 2) = "Remarks"

            InitializeGridSettings(ContentGrid)

        End With
    End Sub


    ''' <summary>
    ''' Builds one outline block per source/destination pair: a header row of linked URLs and
    ''' status, a remarks row and, for versioning pairs, metadata column and file/folder statistics
    ''' subsections. Every ADO object is closed in Finally, whether or not the load succeeded.
    ''' </summary>
    Private Sub LoadExportSummary()

        Dim adoConn As Pelvera.Application.Data.AdoConnection = Nothing
        Dim rsSource As Pelvera.Application.Data.AdoRecordset = Nothing
        Dim rsColumns As Pelvera.Application.Data.AdoRecordset = Nothing
        Dim dblCounter As Double
        Dim dblCount As Double
        Dim strSQL As String = ""
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid
        Dim strSrcRemarks As String
        Dim strDestRemarks As String
        Dim IntCol As Integer
        Try
            ContentGrid = GetContentGrid(TabTitleSummary)

            ' Without the base activity file the grid becomes a single Remarks column with one
            ' message. Exit Sub inside Try still runs Finally, so progress reaches 100 and redraw
            ' is restored.
            If Not IO.File.Exists(ActivityLogBaseFile) Then
                ContentGrid.Cols = 1
                ContentGrid.TextMatrix(0, 0) = "Remarks"
                ContentGrid.AddItem("Unable to load Summary information since the activity information file " & _
                                    ActivityLogBaseFile & " is missing.")
                ContentGrid.ColWidth(0) = PixelsToTwipsX(ContentGrid.Width - 10)
                ContentGrid.AutoSize(0)
                Exit Sub
            End If

            ' Redraw stays off for the whole load. The Finally block turns it back on even after
            ' an error.
            ContentGrid.Redraw = RedrawSettings.flexRDNone
            adoConn = New Pelvera.Application.Data.AdoConnection(ActivityLogBaseFile)
            adoConn.Open()
            rsSource = New Pelvera.Application.Data.AdoRecordset(adoConn)
            rsColumns = New Pelvera.Application.Data.AdoRecordset(adoConn)

            ' A three-way join of source lists, destination lists and the status log on source and
            ' destination indexes. A pair with no matching tblStatusLog row is not returned, and
            ' the rows come back grouped by source and then destination.
            strSQL = "Select A.[SNo] as [Source Index], A.[Library URL] As [Source URL], A.[Remarks] as [Source Remarks], B.[SNo] As [Dest Index], B.[Destination URL], " & _
                     "B.[Remarks] as [Destination Remarks], B.[Total Folders], B.[Total Files], B.[Total Versions], B.[Total Size], B.[Files Created], " & _
                     "B.[Versions Created], B.[Files Ignored], B.[Errors], B.[Uploaded Size], C.[Remarks] as [Export Status] from LibrarySourceLists_ToSharePoint A, " & _
                     "LibraryDestinationLists_ToSharePoint B, tblStatusLog C Where A.[SNo] = B.[Source SNo] And C.[Source Index]=B.[Source SNo] And C.[Dest Index]=B.[SNo] " & _
                     "Order By B.[Source SNo], B.[SNo]"

            rsSource.Open(strSQL)

            ' The pair count is the denominator for progress. Each finished pair adds one step.
            dblCount = rsSource.RecordCount
            dblCounter = 0

            ' The column log is read once and then narrowed per pair with Filter, not queried
            ' again for each pair.
            strSQL = "Select * from tblColumnLog"
            rsColumns.Open(strSQL)

            ' Stops at the end of the pairs or as soon as CancelLoad sets the flag, and keeps the
            ' rows already added.
            While Not rsSource.EOF And Not mblnIsCancelled

                'Add the fields in each record as a row item with 0 index
                ContentGrid.AddItem(rsSource.Fields("Source URL") & vbTab & rsSource.Fields("Destination URL"))
                ' Marking the row as a subtotal makes it an outline node, so the rows added after
                ' it fold under it.
                ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                ' With Cols = 3, Cols - 2 is 1, so only the source and destination cells turn blue
                ' and underlined. That exact blue is what the mouse handlers test to treat a cell
                ' as a link.
                ContentGrid.Cell(flexcpForeColor, ContentGrid.Rows - 1, 0, , ContentGrid.Cols - 2) = RGB(0, 0, 255)
                ContentGrid.Cell(flexcpFontUnderline, ContentGrid.Rows - 1, 0, , ContentGrid.Cols - 2) = True
                strSrcRemarks = IIf(IsDBNull(rsSource.Fields("Source Remarks")), "", rsSource.Fields("Source Remarks"))
                strDestRemarks = IIf(IsDBNull(rsSource.Fields("Destination Remarks")), "", rsSource.Fields("Destination Remarks"))

                With ContentGrid

                    ' A null status from the log is shown as "Terminated abnormally".
                    If IsDBNull(rsSource.Fields("Export Status")) Then
                        .TextMatrix(.Rows - 1, 2) = "Terminated abnormally"
                    Else
                        .TextMatrix(.Rows - 1, 2) = rsSource.Fields("Export Status")
                    End If

                End With

                ' The second row of each pair holds the source and destination remarks under their
                ' URLs.
                ContentGrid.AddItem(strSrcRemarks & vbTab & strDestRemarks)

                ' The column and statistics subsections are added only when both remarks start
                ' with "Versioning". Any other pair shows only its header and remarks rows.
                If strSrcRemarks.StartsWith("Versioning") AndAlso _
                   strDestRemarks.StartsWith("Versioning") Then
                    ContentGrid.AddItem("Metadata columns")
                    ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                    ContentGrid.RowOutlineLevel(ContentGrid.Rows - 1) = 2
                    ContentGrid.Cell(flexcpFontBold, ContentGrid.Rows - 1, 0) = True

                    ' The filter matches on both indexes, so only columns logged for this exact
                    ' source/destination pair are listed.
                    rsColumns.Filter = "[Source Index]=" & rsSource.Fields("Source Index") & " And [Dest Index]=" & rsSource.Fields("Dest Index")

                    ' After filtering, EOF means no column rows exist for this pair.
                    If rsColumns.EOF Then
                        ContentGrid.AddItem("No columns selected for export.")
                    Else
                        ContentGrid.AddItem("Column Name" & vbTab & "Datatype" & vbTab & "Remarks")
                        ContentGrid.Cell(flexcpFontBold, ContentGrid.Rows - 1, 0, , ContentGrid.Cols - 1) = True
                        While Not rsColumns.EOF
                            ContentGrid.AddItem(rsColumns.Fields("Column Name") & vbTab & rsColumns.Fields("Data Type") & vbTab & rsColumns.Fields("Remarks"))
                            rsColumns.MoveNext()
                        End While
                    End If

                    'Add Files and Folders here
                    ContentGrid.AddItem("Files and Folders")
                    ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                    ContentGrid.RowOutlineLevel(ContentGrid.Rows - 1) = 2
                    ContentGrid.Cell(flexcpFontBold, ContentGrid.Rows - 1, 0) = True
                    ' Level 3 nests the source and export statistics under the level-2 "Files and
                    ' Folders" node.
                    ContentGrid.AddItem("Source statistics")
                    ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                    ContentGrid.RowOutlineLevel(ContentGrid.Rows - 1) = 3
                    ContentGrid.Cell(flexcpFontBold, ContentGrid.Rows - 1, 0) = True
                    ContentGrid.AddItem("Number of folders processed" & vbTab & rsSource.Fields("Total Folders"))
                    ContentGrid.AddItem("Number of files processed" & vbTab & rsSource.Fields("Total Files"))
                    ContentGrid.AddItem("Number of versions processed" & vbTab & rsSource.Fields("Total Versions"))
                    ' The raw size field is converted to Double before Common.GetSizeinUnits
                    ' formats it.
                    ContentGrid.AddItem("Total size processed" & vbTab & Common.GetSizeinUnits(CType(rsSource.Fields("Total Size"), Double)))
                    ContentGrid.AddItem("Export statistics")
                    ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                    ContentGrid.RowOutlineLevel(ContentGrid.Rows - 1) = 3
                    ContentGrid.Cell(flexcpFontBold, ContentGrid.Rows - 1, 0) = True

                    ContentGrid.AddItem("Files exported successfully" & vbTab & rsSource.Fields("Files Created"))
                    ContentGrid.AddItem("Versions exported successfully" & vbTab & rsSource.Fields("Versions Created"))
                    ContentGrid.AddItem("Files ignored" & vbTab & rsSource.Fields("Files Ignored"))
                    ContentGrid.AddItem("Errors" & vbTab & rsSource.Fields("Errors"))
                    ContentGrid.AddItem("Total size uploaded" & vbTab & Common.GetSizeinUnits(CType(rsSource.Fields("Uploaded Size"), Double)))

                End If

                ' One step per pair. With 4 pairs, progress reports 25, 50, 75 and 100 percent.
                dblCounter = dblCounter + 1
                UpdateProgress("Loading summary...", (dblCounter * 100) / dblCount)

                rsSource.MoveNext()

            End While

            ' Widths are reset after loading because the missing-file branch and the data rows may
            ' differ from the layout set at initialization. The width minus 20 pixels is converted
            ' to twips and split evenly.
            For IntCol = 0 To ContentGrid.Cols - 1
                ContentGrid.ColAlignment(IntCol) = AlignmentSettings.flexAlignLeftTop
                ContentGrid.ColWidth(IntCol) = PixelsToTwipsX(ContentGrid.Width - 20) / ContentGrid.Cols
            Next

            ' Closing here frees the file before AutoSize runs. The open-state checks in Finally
            ' keep these objects from being closed a second time.
            rsSource.Close()
            rsColumns.Close()
            adoConn.Close()

            rsSource = Nothing
            rsColumns = Nothing
            adoConn = Nothing

            ContentGrid.Redraw = RedrawSettings.flexRDDirect
            ContentGrid.AutoSizeMode = AutoSizeSettings.flexAutoSizeRowHeight
            ' Row heights are refitted across all columns so wrapped remarks show in full.
            ContentGrid.AutoSize(0, ContentGrid.Cols - 1)
            ' Sets the visible outline level to 2 once the data is in.
            ContentGrid.Outline(2)

        Catch excp As Pelvera.Application.Data.AdoConnectionException
            ' Each ADO failure type gets its own label, and the file path or the failing SQL text
            ' is logged as context. The load ends with whatever rows were added.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Connection exception", Err.Number, Err.Description, ActivityLogBaseFile)
        Catch excp As Pelvera.Application.Data.AdoRecordsetException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Recordset exception", Err.Number, Err.Description, strSQL)
        Catch excp As Pelvera.Application.Data.AdoFieldException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Field exception", Err.Number, Err.Description, strSQL)
        Catch excp As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description)
        Finally
            ' Each object is closed only if it exists and is still open, because an exception may
            ' come before any of them is created or opened.
            If Not IsNothing(rsSource) Then
                If rsSource.IsRecordsetStateOpened Then
                    rsSource.Close()
                End If
            End If

            If Not IsNothing(rsColumns) Then
                If rsColumns.IsRecordsetStateOpened Then
                    rsColumns.Close()
                End If
            End If

            If Not IsNothing(adoConn) Then
                If adoConn.IsConnectionStateOpened Then
                    adoConn.Close()
                End If
            End If

            rsSource = Nothing
            rsColumns = Nothing
            adoConn = Nothing

            ' Always reports 100 percent at the end, including after errors, cancellation or the
            ' missing-file exit.
            UpdateProgress("Loading summary...", 100)
            ContentGrid.Redraw = RedrawSettings.flexRDDirect
        End Try

    End Sub

#End Region

#End Region

#Region " Details Tab "

    ''' <summary>
    ''' Details has four columns. Size holds per-version sizes and is right-aligned after the shared
    ''' settings are applied.
    ''' </summary>
    Private Sub InitializeLogGrid()
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid

        ContentGrid = GetContentGrid(TabTitleDetails)

        With ContentGrid

            .Cols = 4
            .TextMatrix(0, 0) = "Source"
            .TextMatrix(0, 1) = "Destination"
            .TextMatrix(0, 2) = "Size"
            .TextMatrix(0, 3) = "Remarks"

            InitializeGridSettings(ContentGrid)

            ' This must come after InitializeGridSettings, which sets every column to left
            ' alignment.
            .ColAlignment(2) = AlignmentSettings.flexAlignRightTop

        End With
    End Sub

    ''' <summary>
    ''' Lists every logged item and version per source/destination pair from
    ''' DetailedActivityLog.CSV, using the base file only for the pair list and URLs. Item rows are
    ''' level-1 outline nodes and version rows sit under them with a tinted background.
    ''' </summary>
    Private Sub LoadActivityLog()
        Dim adoConn As Pelvera.Application.Data.AdoConnection = Nothing
        Dim adoConnBase As Pelvera.Application.Data.AdoConnection = Nothing
        Dim recordSet As Pelvera.Application.Data.AdoRecordset = Nothing
        Dim recordSetBase As Pelvera.Application.Data.AdoRecordset = Nothing
        Dim dblCounter As Double
        Dim dblCounterIncr As Double
        Dim dblCount As Double
        Dim strSQL As String = ""
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid

        Try

            ContentGrid = GetContentGrid(TabTitleDetails)

            If Not IO.File.Exists(ActivityLogBaseFile) Then
                ContentGrid.Cols = 1
                ContentGrid.TextMatrix(0, 0) = "Remarks"
                ContentGrid.AddItem("Unable to load Details information since the activity information file " & _
                                    ActivityLogBaseFile & " is missing.")
                ContentGrid.ColWidth(0) = PixelsToTwipsX(ContentGrid.Width - 10)
                ContentGrid.AutoSize(0)
                Exit Sub
            End If

            ' The CSV sits in the ActivityLogPath folder, not inside the base file, so it is
            ' checked separately.
            If Not IO.File.Exists(ActivityLogPath & "\DetailedActivityLog.CSV") Then
                ContentGrid.Cols = 1
                ContentGrid.TextMatrix(0, 0) = "Remarks"
                ContentGrid.AddItem("Unable to load Details information since the activity information file " & _
                                    ActivityLogPath & "\DetailedActivityLog.CSV is missing.")
                ContentGrid.ColWidth(0) = PixelsToTwipsX(ContentGrid.Width - 10)
                ContentGrid.AutoSize(0)
                Exit Sub
            End If

            ' The Jet text driver treats the folder as the database and each CSV file as a table.
            ' With HDR=Yes the first CSV line supplies the column names used below.
            adoConn = New Pelvera.Application.Data.AdoConnection("Microsoft.Jet.OLEDB.4.0", "text;HDR=Yes;FMT=Delimited", ActivityLogPath)
            adoConn.Open()
            recordSet = New Pelvera.Application.Data.AdoRecordset(adoConn)

            strSQL = "Select * from [DetailedActivityLog.CSV]"

            recordSet.Open(strSQL)

            ' An empty CSV gives one spilled "No data available." row. The base file is never
            ' opened in this case.
            If recordSet.EOF Then
                ContentGrid.AddItem("No data available.")
                ContentGrid.MergeCells = MergeSettings.flexMergeSpill

                recordSet.Close()
                adoConn.Close()

                recordSet = Nothing
                adoConn = Nothing

                Exit Sub
            Else
                ' The CSV recordset is closed so it can be reopened below with a filtered query
                ' for each pair on the same connection.
                recordSet.Close()
                adoConnBase = New Pelvera.Application.Data.AdoConnection(ActivityLogBaseFile)
                adoConnBase.Open()
                recordSetBase = New Pelvera.Application.Data.AdoRecordset(adoConnBase)
            End If

            ' Same pair join as the summary but without the status log, so pairs with no status
            ' row are still listed here.
            strSQL = "Select A.[SNo] as [Source Index], A.[Library URL] As [Source URL], B.[SNo] As [Dest Index], B.[Destination URL] from LibrarySourceLists_ToSharePoint A, " & _
                "LibraryDestinationLists_ToSharePoint B Where A.[SNo] = B.[Source SNo] Order By B.[Source SNo], B.[SNo]"


            recordSetBase.Open(strSQL)

            dblCount = recordSetBase.RecordCount
            dblCounter = 0

            ' Cancel is offered only once the long per-pair loop is about to start.
            processStatusUpdater.CanCancel = True


            ContentGrid.Redraw = RedrawSettings.flexRDNone

            While Not recordSetBase.EOF And Not mblnIsCancelled

                ' Sorting by location, item, export SNo and version number puts each item's
                ' version-0 record first in its group, so the item row exists before its version
                ' rows are added.
                strSQL = "Select * from [DetailedActivityLog.CSV] Where [Source Index]=" & recordSetBase.Fields("Source Index") & " And [Dest Index]=" & recordSetBase.Fields("Dest Index") & _
                    " Order By [Dest Location Index], [Item Index], [SNo], [Version No]"
                recordSet.Open(strSQL)
                If (Not recordSet.EOF) Then
                    'Add the fields in each record as a row item with 0 index
                    ContentGrid.AddItem(recordSetBase.Fields("Source URL") & vbTab & recordSetBase.Fields("Destination URL"))
                    ' Only the two URL cells get the link colour and underline. Columns 2 and 3
                    ' stay plain.
                    ContentGrid.Cell(flexcpForeColor, ContentGrid.Rows - 1, 0, , 1) = RGB(0, 0, 255)
                    ContentGrid.Cell(flexcpFontUnderline, ContentGrid.Rows - 1, 0, , 1) = True
                    ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                    ' Each record adds a fraction so a pair adds one step in total. A pair with 5
                    ' records adds 0.2 per record, and with 4 pairs the bar reaches 25 percent
                    ' when the first pair ends.
                    dblCounterIncr = 1 / recordSet.RecordCount

                    While Not recordSet.EOF And Not mblnIsCancelled

                        'Source and Destination Path

                        If (IsDBNull(recordSet.Fields("Source Path")) OrElse recordSet.Fields("Source Path") = "") AndAlso _
                           (IsDBNull(recordSet.Fields("Destination Path")) OrElse recordSet.Fields("Destination Path") = "") Then
                            ' A record with no source or destination path is a pair-level note.
                            ' Its remarks go into column 3 of the last row added, which is the
                            ' pair header only while no item rows follow it, and that row stops
                            ' being an outline node.
                            ContentGrid.TextMatrix(ContentGrid.Rows - 1, 3) = recordSet.Fields("Remarks")
                            ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = False
                            dblCounter = dblCounter + dblCounterIncr
                            UpdateProgress("Loading activity log...", (dblCounter * 100) / dblCount)
                            ' Jumps past the normal add-and-progress step, since the fraction has
                            ' already been added.
                            GoTo MoveNextRecord
                        End If

                        'If version has no value then it a Item description, so add all the fields
                        If recordSet.Fields("Version No") = 0 Then
                            ' Version 0 is the item itself. The two consecutive tabs leave the
                            ' Size column empty because sizes are listed per version.
                            ContentGrid.AddItem(recordSet.Fields("Source Path") & vbTab & recordSet.Fields("Destination Path") & vbTab & vbTab & recordSet.Fields("Remarks"))
                            ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                            ContentGrid.RowOutlineLevel(ContentGrid.Rows - 1) = 1
                        Else
                            'Version information, so fill only the Version no, source and destination version, size and remarks
                            ContentGrid.AddItem("Version " & recordSet.Fields("Version No") & vbTab & _
                                                 "Version " & recordSet.Fields("Destination Version") & vbTab & _
                                                 recordSet.Fields("Size") & vbTab & _
                                                 recordSet.Fields("Remarks"))

                            ' The grid takes an OLE colour, so the .NET GhostWhite is rebuilt with
                            ' RGB from its components.
                            ContentGrid.Cell(flexcpBackColor, ContentGrid.Rows - 1, 0, , ContentGrid.Cols - 1) = RGB(System.Drawing.Color.GhostWhite.R, _
                                                                                                                System.Drawing.Color.GhostWhite.G, _
                                                                                                                System.Drawing.Color.GhostWhite.B)

                        End If

                        'Increment the progress counter
                        dblCounter = dblCounter + dblCounterIncr
                        UpdateProgress("Loading activity log...", (dblCounter * 100) / dblCount)

' Both path-less records and normal records arrive here to advance the CSV recordset.
MoveNextRecord:

                        'Move to next record
                        recordSet.MoveNext()

                    End While
                End If

                ' Closed for each pair so the next pass can open a new filtered query.
                recordSet.Close()

                'Move to next record
                recordSetBase.MoveNext()

                ' Repeats the current percentage after each pair. Pairs with no CSV records add
                ' nothing to the counter.
                UpdateProgress("Loading activity log...", (dblCounter * 100) / dblCount)
            End While
        Catch excp As Exception
            ' Logs the exception message rather than Err.Description. The rows added so far stay
            ' in the grid.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, excp.Message)
        Finally

            ' Both recordsets and both connections are closed here if still open, because an error
            ' or cancel can leave any of them open.
            If Not IsNothing(recordSetBase) Then
                If recordSetBase.IsRecordsetStateOpened Then
                    recordSetBase.Close()
                End If
            End If

            If Not IsNothing(recordSet) Then
                If recordSet.IsRecordsetStateOpened Then
                    recordSet.Close()
                End If
            End If

            If Not IsNothing(adoConnBase) Then
                If adoConnBase.IsConnectionStateOpened Then
                    adoConnBase.Close()
                End If
            End If

            If Not IsNothing(adoConn) Then
                If adoConn.IsConnectionStateOpened Then
                    adoConn.Close()
                End If
            End If

            recordSetBase = Nothing
            recordSet = Nothing
            adoConnBase = Nothing
            adoConn = Nothing

            ' The Finally block restores drawing and fits columns on every exit path, including
            ' the "No data available." exit.
            UpdateProgress("Loading activity log...", 100)
            ContentGrid.Redraw = RedrawSettings.flexRDDirect
            ContentGrid.AutoSize(0, ContentGrid.Cols - 1)
        End Try
    End Sub

#End Region

#Region " Errors Tab "

    ''' <summary>
    ''' Errors uses the same three columns as Summary, with the error description in Remarks.
    ''' </summary>
    Private Sub InitializeErrorLogGrid()
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid

        ContentGrid = GetContentGrid(TabTitleErrors)

        With ContentGrid

            .Cols = 3
            .TextMatrix(0, 0) = "Source"
            .TextMatrix(0, 1) = "Destination"
            .TextMatrix(0, 2) = "Remarks"

            InitializeGridSettings(ContentGrid)

        End With
    End Sub

    ''' <summary>
    ''' Lists logged errors per source/destination pair from ActivityErrors.CSV. Errors are grouped
    ''' under item rows by location index, item index and export SNo, and version-level errors are
    ''' added beneath them.
    ''' </summary>
    Private Sub LoadErrorLogData()
        Dim adoConn, adoConnBase As Pelvera.Application.Data.AdoConnection
        Dim rsErrorLog, rsBase As Pelvera.Application.Data.AdoRecordset
        Dim dblCounter As Double
        Dim dblCounterIncr As Double
        Dim dblCount As Double
        Dim strSQL As String = ""
        Dim intLastLocationIdx As Integer
        Dim intLastItemIdx As Integer
        Dim lngLastExportIdx As Long
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid

        Try
            ContentGrid = GetContentGrid(TabTitleErrors)

            If Not IO.File.Exists(ActivityLogBaseFile) Then
                ContentGrid.Cols = 1
                ContentGrid.TextMatrix(0, 0) = "Remarks"
                ContentGrid.AddItem("Unable to load Errors information since the activity information file " & _
                                    ActivityLogBaseFile & " is missing.")
                ContentGrid.ColWidth(0) = PixelsToTwipsX(ContentGrid.Width - 10)
                ContentGrid.AutoSize(0)
                Exit Sub
            End If

            ' The errors CSV is looked up in the activity log folder, separately from the base
            ' file.
            If Not IO.File.Exists(ActivityLogPath & "\ActivityErrors.CSV") Then
                ContentGrid.Cols = 1
                ContentGrid.TextMatrix(0, 0) = "Remarks"
                ContentGrid.AddItem("Unable to load Errors information since the activity information file " & _
                                    ActivityLogPath & "\ActivityErrors.CSV is missing.")
                ContentGrid.ColWidth(0) = PixelsToTwipsX(ContentGrid.Width - 10)
                ContentGrid.AutoSize(0)
                Exit Sub
            End If

            ContentGrid.Redraw = RedrawSettings.flexRDNone
            ' Uses the Jet text driver over the log folder, with CSV headers as field names.
            adoConn = New Pelvera.Application.Data.AdoConnection("Microsoft.Jet.OLEDB.4.0", "text;HDR=YES;FMT=Delimited", ActivityLogPath)
            adoConn.Open()
            rsErrorLog = New Pelvera.Application.Data.AdoRecordset(adoConn)

            strSQL = "Select * from [ActivityErrors.CSV]"

            rsErrorLog.Open(strSQL)

            ' No error rows at all gives one spilled "No errors reported." row, and the base file
            ' is not opened.
            If rsErrorLog.EOF Then
                ContentGrid.AddItem("No errors reported.")
                ContentGrid.MergeCells = MergeSettings.flexMergeSpill
                rsErrorLog.Close()
                adoConn.Close()
                rsErrorLog = Nothing
                adoConn = Nothing
                Exit Sub
            Else
                ' The errors recordset is closed and then reused for each pair's filtered query on
                ' the same text connection.
                rsErrorLog.Close()
                adoConnBase = New Pelvera.Application.Data.AdoConnection(ActivityLogBaseFile)
                adoConnBase.Open()
                rsBase = New Pelvera.Application.Data.AdoRecordset(adoConnBase)
            End If

            ' Lists every source/destination pair with its URLs in index order. This drives the
            ' outer loop.
            strSQL = "Select A.[SNo] as [Source Index], A.[Library URL] As [Source URL], B.[SNo] As [Dest Index], B.[Destination URL] from LibrarySourceLists_ToSharePoint A, LibraryDestinationLists_ToSharePoint B Where A.[SNo] = B.[Source SNo] Order By B.[Source SNo], B.[SNo]"
            rsBase.Open(strSQL)

            dblCount = rsBase.RecordCount
            dblCounter = 0

            processStatusUpdater.CanCancel = True

            ' Each pass handles one pair and stops early when CancelLoad sets the flag.
            While Not rsBase.EOF And Not mblnIsCancelled

                ' The sort puts an item's version-0 error before its version errors, which the
                ' grouping logic below relies on.
                strSQL = "Select * from [ActivityErrors.CSV] Where [Source Index]=" & rsBase.Fields("Source Index") & " And ([Dest Index]=" & rsBase.Fields("Dest Index") & ")" & _
                            " Order By [Dest Location Index], [Item Index], [SNo], [Version No]"
                rsErrorLog.Open(strSQL)
                ' A pair with no errors adds no rows and no progress. The label still closes the
                ' recordset before moving on.
                If rsErrorLog.EOF Then
                    UpdateProgress("Loading error log...", (dblCounter * 100) / dblCount)
                    GoTo MoveNextRecord
                End If

                'Source and Destination Path

                If (IsDBNull(rsErrorLog.Fields("Source Path")) OrElse rsErrorLog.Fields("Source Path") = "") AndAlso _
                   (IsDBNull(rsErrorLog.Fields("Destination Path")) OrElse rsErrorLog.Fields("Destination Path") = "") Then
                    ' When the first error record has no paths, the pair gets one row with its
                    ' URLs and that error description, and the URL cells are marked as links.
                    ContentGrid.AddItem(rsBase.Fields("Source URL") & vbTab & rsBase.Fields("Destination URL") & vbTab & rsErrorLog.Fields("Error Description"))
                    ContentGrid.Cell(flexcpForeColor, ContentGrid.Rows - 1, 0, , ContentGrid.Cols - 2) = RGB(0, 0, 255)
                    ContentGrid.Cell(flexcpFontUnderline, ContentGrid.Rows - 1, 0, , ContentGrid.Cols - 2) = True
                    dblCounter = dblCounter + 1
                    UpdateProgress("Loading error log...", (dblCounter * 100) / dblCount)
                    ' This skips the inner loop, so any other error records for this pair are not
                    ' shown, and the pair counts as one whole progress step.
                    GoTo MoveNextRecord
                Else
                    ' Otherwise a pair header node is added with linked URLs and no description.
                    ContentGrid.AddItem(rsBase.Fields("Source URL") & vbTab & rsBase.Fields("Destination URL"))
                    ContentGrid.Cell(flexcpForeColor, ContentGrid.Rows - 1, 0, , 1) = RGB(0, 0, 255)
                    ContentGrid.Cell(flexcpFontUnderline, ContentGrid.Rows - 1, 0, , 1) = True
                    ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                End If

                ' Starting the keys at -1 makes the first record always open a new item row.
                intLastLocationIdx = -1
                intLastItemIdx = -1
                lngLastExportIdx = -1
                ' As in the details tab, each record adds 1/RecordCount so the pair adds one step
                ' in total.
                dblCounterIncr = 1 / rsErrorLog.RecordCount

                While Not rsErrorLog.EOF And Not mblnIsCancelled

                    ' A new item row is added whenever location, item or SNo changes. For records
                    ' (1,1,5,v0), (1,1,5,v1), (1,2,6,v0) the result is item row, version row, then
                    ' a second item row.
                    If intLastLocationIdx <> rsErrorLog.Fields("Dest Location Index") OrElse intLastItemIdx <> rsErrorLog.Fields("Item Index") OrElse lngLastExportIdx <> rsErrorLog.Fields("SNo") Then
                        ContentGrid.AddItem(rsErrorLog.Fields("Source Path") & vbTab & rsErrorLog.Fields("Destination Path"))
                        ContentGrid.IsSubtotal(ContentGrid.Rows - 1) = True
                        ContentGrid.RowOutlineLevel(ContentGrid.Rows - 1) = 1
                        intLastLocationIdx = rsErrorLog.Fields("Dest Location Index")
                        intLastItemIdx = rsErrorLog.Fields("Item Index")
                        lngLastExportIdx = rsErrorLog.Fields("SNo")
                    End If

                    'If version has no value then it a Item description, so add all the fields

                    If rsErrorLog.Fields("Version No") = 0 Then
                        ' A version-0 error belongs to the item, so it fills column 2 of the item
                        ' row just added instead of adding a row.
                        ContentGrid.TextMatrix(ContentGrid.Rows - 1, 2) = rsErrorLog.Fields("Error Description")
                    Else
                        'Version information, so fill only the Version no, source and destination version, size and remarks

                        ContentGrid.AddItem("Version " & rsErrorLog.Fields("Version No") & vbTab & _
                                            "Version " & rsErrorLog.Fields("Destination Version") & vbTab & _
                                            rsErrorLog.Fields("Error Description"))
                    End If

                    'Increment the progress counter
                    dblCounter = dblCounter + dblCounterIncr
                    UpdateProgress("Loading error log...", (dblCounter * 100) / dblCount)

                    'Move to next record
                    rsErrorLog.MoveNext()

                End While

' The label is reached after the inner loop and from both skip branches, so the recordset is
' always closed before the next pair opens it.
MoveNextRecord:
                rsErrorLog.Close()

                rsBase.MoveNext()

            End While
        Catch excp As Exception
            ' Logs and stops. The rows added so far stay, and Finally closes what is open.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        Finally
            ' Each object is closed only if it exists and is still open.
            If Not IsNothing(rsBase) Then
                If rsBase.IsRecordsetStateOpened Then
                    rsBase.Close()
                End If
            End If

            If Not IsNothing(rsErrorLog) Then
                If rsErrorLog.IsRecordsetStateOpened = True Then
                    rsErrorLog.Close()
                End If
            End If

            If Not IsNothing(adoConnBase) Then
                If adoConnBase.IsConnectionStateOpened = True Then
                    adoConnBase.Close()
                End If
            End If

            If Not IsNothing(adoConn) Then
                If adoConn.IsConnectionStateOpened = True Then
                    adoConn.Close()
                End If
            End If

            rsBase = Nothing
            rsErrorLog = Nothing
            adoConnBase = Nothing
            adoConn = Nothing
            UpdateProgress("Loading error log...", 100)
            ContentGrid.Redraw = RedrawSettings.flexRDDirect
            ' Column fitting runs on every exit, including the "No errors reported." exit.
            ContentGrid.AutoSize(0, ContentGrid.Cols - 1)
        End Try
    End Sub

#End Region

#Region " Settings Tab "

    ''' <summary>
    ''' Column layout and headers for this tab come from ExportManager.InitializeGrid, not from
    ''' InitializeGridSettings.
    ''' </summary>
    Private Sub InitializeTaskSettingsGrid()
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid

        ContentGrid = GetContentGrid(TabTitleSettings)

        ' The local reference is cleared afterwards. The page still owns the grid.
        ExportManager.InitializeGrid(ContentGrid, True, True)

        ContentGrid = Nothing
    End Sub

    ''' <summary>
    ''' Rebuilds the task's saved export settings from the base file and lets ExportManager fill the
    ''' grid, then adds the file-setting row.
    ''' </summary>
    Private Sub LoadTaskSettings()
        Dim ContentGrid As AxVSFlex7U.AxVSFlexGrid
        Dim ExportSetting As ExportSettings

        Try
            ContentGrid = GetContentGrid(TabTitleSettings)

            If Not IO.File.Exists(ActivityLogBaseFile) Then
                ContentGrid.Cols = 1
                ContentGrid.TextMatrix(0, 0) = "Remarks"
                ContentGrid.AddItem("Unable to load Task Settings information since the activity information file " & _
                                    ActivityLogBaseFile & " is missing.")
                ContentGrid.ColWidth(0) = PixelsToTwipsX(ContentGrid.Width - 10)
                ContentGrid.AutoSize(0)
                Exit Sub
            End If

            ' Cancel is offered before FillData, whose loop is stopped through
            ' ExportManager.CancelLoading.
            processStatusUpdater.CanCancel = True

            ' Settings are read from the base activity file for this task name, so they show the
            ' values stored at export time.
            ExportSetting = New ExportSettings(ActivityLogBaseFile, TaskName)

            ' processStatusUpdater is passed so FillData reports its own progress over items 0 to
            ' Items.Count.
            ExportManager.FillData(ExportSetting, ContentGrid, True, processStatusUpdater, 0, ExportSetting.Items.Count)

            ' After a cancel, Rows = 1 drops everything but the header, so no partial list is
            ' shown.
            If mblnIsCancelled Then
                ContentGrid.Rows = 1
                ContentGrid.AddItem("The operation was cancelled by user.")
                ContentGrid.MergeCells = MergeSettings.flexMergeSpill
            Else
                ' The index argument inserts the row at position 1, directly under the header, and
                ' the setting name in column 0 is bolded.
                ContentGrid.AddItem("File setting: " & vbTab & ExportSetting.FileSetting.ToString, 1)

                ContentGrid.Cell(flexcpFontBold, 1, 0) = True
            End If

            ' The settings object is disposed only on the normal path. After an exception, the
            ' local reference is simply cleared.
            ExportSetting.Dispose()
            ExportSetting = Nothing

        Catch excp As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        Finally
            ContentGrid = Nothing
        End Try
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' Shared cancel flag: Load clears it, CancelLoad sets it and the loader loops read it on every
    ''' pass.
    ''' </summary>
    Private mblnIsCancelled As Boolean

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' sender is used late-bound. Re-running AutoSize over all columns refits the wrapped row
    ''' heights to the new column widths.
    ''' </summary>
    Private Sub OnGridAfterUserResize(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_AfterUserResizeEvent)
        sender.AutoSize(0, sender.Cols - 1)
    End Sub

    ''' <summary>
    ''' Shows a hand cursor over link cells and the default cursor everywhere else, resetting on
    ''' every move.
    ''' </summary>
    Private Sub OnGridMouseMoveEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseMoveEvent)
        Dim Grid As AxVSFlex7U.AxVSFlexGrid

        Grid = CType(sender, AxVSFlex7U.AxVSFlexGrid)

        Grid.MousePointer = MousePointerSettings.flexDefault

        ' A cell counts as a link only when its text starts with "http" and its foreground is the
        ' exact blue the loaders set. Blue text without a URL, or a URL without that colour, is
        ' ignored.
        If Grid.MouseRow >= 0 AndAlso Grid.MouseCol >= 0 AndAlso (Grid.TextMatrix(Grid.MouseRow, Grid.MouseCol).StartsWith("http") And Grid.Cell(flexcpForeColor, Grid.MouseRow, Grid.MouseCol) = RGB(0, 0, 255)) Then
            Grid.MousePointer = MousePointerSettings.flexHand
        End If
    End Sub

    ''' <summary>
    ''' Opens a link cell on mouse down, using the same text-and-colour test as the cursor handler.
    ''' </summary>
    Private Sub OnGridMouseDownEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseDownEvent)
        If sender.MouseRow >= 0 AndAlso sender.MouseCol >= 0 AndAlso (sender.TextMatrix(sender.MouseRow, sender.MouseCol).StartsWith("http") And _
                CType(sender, AxVSFlex7U.AxVSFlexGrid).Cell(flexcpForeColor, sender.MouseRow, sender.MouseCol) = RGB(0, 0, 255)) Then
            ' Process.Start passes the URL to the shell, which opens it with the default handler
            ' for that address.
            Process.Start(sender.TextMatrix(sender.MouseRow, sender.MouseCol))
        End If
    End Sub

    ''' <summary>
    ''' Finds a tab's grid by page name. Errors are logged and the function returns Nothing.
    ''' </summary>
    Private Function GetContentGrid(ByVal StrTitle As String) As AxVSFlex7U.AxVSFlexGrid
        Dim IntCtr As Integer

        Try
            ' Titles pass through unchanged, and a value equal to the settings description is
            ' mapped to the settings title.
            Select Case StrTitle
                Case TabTitleSummary
                    StrTitle = TabTitleSummary
                Case TabTitleDetails
                    StrTitle = TabTitleDetails
                Case TabTitleErrors
                    StrTitle = TabTitleErrors
                Case TabDescSettings
                    StrTitle = TabTitleSettings
            End Select

            ' Returns the first page whose PageViewName equals the mapped title.
            For IntCtr = 0 To Pages.Length - 1
                If Pages(IntCtr).PageViewName = StrTitle Then
                    Return Pages(IntCtr).ContentGrid
                End If
            Next
        Catch excp As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' CInt rounds to the nearest integer, with halves going to the even number, so 12.5 becomes 12
    ''' and 37.5 becomes 38.
    ''' </summary>
    Private Sub UpdateProgress(ByVal Status As String, ByVal Percentage As Double)
        processStatusUpdater.OnProcessStatusUpdate(Status, CInt(Percentage))
    End Sub

#End Region

#End Region

End Class
