' Shows the recorded activity of one export task in four grid pages: a per-library summary, a
' detailed per-file log, an error list and the task settings. The host calls Initialize with a
' page name to clear that page's grid and set up its header and display options, and then Load
' with the same name to fill it. CancelLoad stops a running load through the shared _cancelLoad
' flag, which each loader loop checks. The loaders join the library and source-item tables in the
' activity log database (ActivityLogBaseFile) with CSV logs in ActivityLogPath, which they read
' through a second Jet text connection. Cells colored blue and underlined act as links, and the
' two mouse handlers open them.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.XPlica.FileSystem.Fusion
Imports Pelvera.Application
Imports Pelvera.Application.Logging
Imports System.IO


Partial Public Class TaskActivityViewer
    Inherits TaskActivityViewerBase

    ''' <summary>
    ''' Model and Controller are only assigned when Initialize runs for the "Task Settings" page.
    ''' CancelLoad for that page uses Controller, so Initialize("Task Settings") must run before
    ''' CancelLoad("Task Settings").
    ''' </summary>
    Private Model As WizardModel
    Private Controller As SummaryViewController

    ''' <summary>
    ''' Each page view is built once in the constructor and reused. Initialize resets its grid
    ''' before every reload, so the rows never pile up across loads.
    ''' </summary>
    Private summaryActivityView As ActivityGridPageView
    Private detailedActivityView As ActivityGridPageView
    Private errorActivityView As ActivityGridPageView
    Private settingsActivityView As ActivityGridPageView

    ''' <summary>
    ''' Shared stop flag that every loader loop tests on each pass. CancelLoad sets it, and the
    ''' detailed and error loaders also set it themselves once every CSV row has been shown.
    ''' Initialize and Load both reset it, so a stop left over from an earlier load does not end a
    ''' fresh load at once.
    ''' </summary>
    Private _cancelLoad As Boolean

    ''' <summary>
    ''' Builds the four page views and wires their grids. The captions passed to
    ''' ActivityGridPageView are the same literals that the Select Case blocks in Initialize, Load
    ''' and CancelLoad match on.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        _taskActivityPages = New ArrayList(3)

        summaryActivityView = New ActivityGridPageView("Summary")
        summaryActivityView.Description = "summary of the export process"
        summaryActivityView.DockPadding.All = 3
        ' Column resizes on every grid go to the shared handler in Grid. The move and down
        ' handlers here make cells that are blue and underlined behave as links.
        AddHandler summaryActivityView.ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize
        AddHandler summaryActivityView.ContentGrid.MouseMoveEvent, AddressOf OnGridMouseMoveEvent
        AddHandler summaryActivityView.ContentGrid.MouseDownEvent, AddressOf OnGridMouseDownEvent

        detailedActivityView = New ActivityGridPageView("Details")
        detailedActivityView.Description = "The complete flow of the export process"
        detailedActivityView.DockPadding.All = 3
        AddHandler detailedActivityView.ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize
        AddHandler detailedActivityView.ContentGrid.MouseMoveEvent, AddressOf OnGridMouseMoveEvent
        AddHandler detailedActivityView.ContentGrid.MouseDownEvent, AddressOf OnGridMouseDownEvent

        errorActivityView = New ActivityGridPageView("Errors")
        errorActivityView.Description = "Errors in export process"
        errorActivityView.DockPadding.All = 3
        AddHandler errorActivityView.ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize
        AddHandler errorActivityView.ContentGrid.MouseMoveEvent, AddressOf OnGridMouseMoveEvent
        AddHandler errorActivityView.ContentGrid.MouseDownEvent, AddressOf OnGridMouseDownEvent

        settingsActivityView = New ActivityGridPageView("Task Settings")
        settingsActivityView.Description = "The task settings when the export process is done"
        settingsActivityView.DockPadding.All = 3
        ' The settings grid gets only the resize handler, so its cells never show the hand pointer
        ' and never open anything on click.
        AddHandler settingsActivityView.ContentGrid.AfterUserResize, AddressOf Grid.OnGridAfterUserResize

        ' The pages are added in the order Summary, Errors, Details, Task Settings, which is not
        ' the order the views were built above. The ArrayList grows past its starting capacity of
        ' three when the fourth page is added.
        _taskActivityPages.Add(summaryActivityView)
        _taskActivityPages.Add(errorActivityView)
        _taskActivityPages.Add(detailedActivityView)
        _taskActivityPages.Add(settingsActivityView)
    End Sub


    ''' <summary>
    ''' Resets one page's grid before a load. On the three log pages, setting Rows and Cols to 0
    ''' drops all earlier content. Cols is then set to the header's field count, the tab-separated
    ''' header is appended with AddItem, and FixedRows = 1 pins that header as the only fixed row.
    ''' Redraw stays off while this setup runs and is turned back on at the end.
    ''' </summary>
    Overrides Sub Initialize(ByVal pageViewName As String)
        _cancelLoad = False
        Select Case (pageViewName)
            Case "Summary"
                summaryActivityView.ContentGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
                summaryActivityView.ContentGrid.Rows = 0
                summaryActivityView.ContentGrid.Cols = 0
                ' This count must equal the number of tab-separated fields in the header and in
                ' every row the summary loader adds: URL, destination and remarks.
                summaryActivityView.ContentGrid.Cols = 3
                summaryActivityView.ContentGrid.AddItem("Source URL" & vbTab & "Destination Path" & vbTab & "Remarks")
                summaryActivityView.ContentGrid.FixedRows = 1
                Grid.SetColAlignmentContentGrid(summaryActivityView.ContentGrid)
                With summaryActivityView.ContentGrid
                    .GridLines = VSFlex7U.GridStyleSettings.flexGridNone
                    .ExplorerBar = VSFlex7U.ExplorerBarSettings.flexExSortShow
                    .AllowUserResizing = VSFlex7U.AllowUserResizeSettings.flexResizeColumns
                    .AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
                    .WordWrap = True
                    .AllowBigSelection = False
                    .AllowSelection = False
                    .SelectionMode = VSFlex7U.SelModeSettings.flexSelectionByRow
                    ' The outline bar draws the tree for the rows that the loaders place at
                    ' outline levels 2 and 3 under each library row.
                    .OutlineBar = VSFlex7U.OutlineBarSettings.flexOutlineBarSymbolsLeaf
                    .MergeCells = VSFlex7U.MergeSettings.flexMergeNever
                    .BackColor = System.Drawing.SystemColors.Window
                    .BackColorAlternate = System.Drawing.Color.WhiteSmoke
                End With
                summaryActivityView.ContentGrid.Redraw = True

            Case "Details"
                detailedActivityView.ContentGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
                detailedActivityView.ContentGrid.Rows = 0
                detailedActivityView.ContentGrid.Cols = 0
                ' Five columns: 0 Source URL, 1 Destination Path, 2 File Size (KB), 3 Metadata, 4
                ' Remarks. LoadDetailedActivityLog hides column 3 or 4 by index, so changing this
                ' order changes which column gets hidden.
                detailedActivityView.ContentGrid.Cols = 5
                detailedActivityView.ContentGrid.AddItem("Source URL" & vbTab & "Destination Path" & vbTab & "File Size (KB)" & vbTab & "Metadata" & vbTab & "Remarks")
                detailedActivityView.ContentGrid.FixedRows = 1
                Grid.SetColAlignmentContentGrid(detailedActivityView.ContentGrid)
                ' Column 2 (file size) is set to right-align after the shared alignment call, so
                ' the shared call does not overwrite this setting.
                detailedActivityView.ContentGrid.ColAlignment(2) = VSFlex7U.AlignmentSettings.flexAlignRightTop
                With detailedActivityView.ContentGrid
                    .ExplorerBar = VSFlex7U.ExplorerBarSettings.flexExSortShow
                    .AllowUserResizing = VSFlex7U.AllowUserResizeSettings.flexResizeColumns
                    .AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
                    .WordWrap = True
                    .AllowBigSelection = False
                    .AllowSelection = False
                    .SelectionMode = VSFlex7U.SelModeSettings.flexSelectionByRow
                    .GridLines = VSFlex7U.GridStyleSettings.flexGridFlatVert
                    .MergeCells = VSFlex7U.MergeSettings.flexMergeNever
                    .OutlineBar = VSFlex7U.OutlineBarSettings.flexOutlineBarSymbolsLeaf
                    .BackColor = System.Drawing.SystemColors.Window
                    .BackColorAlternate = System.Drawing.Color.WhiteSmoke
                End With
                detailedActivityView.ContentGrid.Redraw = True

            Case "Errors"
                errorActivityView.ContentGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
                errorActivityView.ContentGrid.Rows = 0
                errorActivityView.ContentGrid.Cols = 0
                ' Four columns: Source URL, Destination Path, Version ID, Remarks. These match the
                ' four tab-separated fields of each error row added in LoadErrorsActivityLog.
                errorActivityView.ContentGrid.Cols = 4
                errorActivityView.ContentGrid.AddItem("Source URL" & vbTab & "Destination Path" & vbTab & "Version ID" & vbTab & "Remarks")
                errorActivityView.ContentGrid.FixedRows = 1
                Grid.SetColAlignmentContentGrid(errorActivityView.ContentGrid)
                ' Column 2 holds the Version ID here and is right-aligned in the same way, after
                ' the shared alignment call.
                errorActivityView.ContentGrid.ColAlignment(2) = VSFlex7U.AlignmentSettings.flexAlignRightTop
                With errorActivityView.ContentGrid
                    .ExplorerBar = VSFlex7U.ExplorerBarSettings.flexExSortShow
                    .AllowUserResizing = VSFlex7U.AllowUserResizeSettings.flexResizeColumns
                    .AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
                    .WordWrap = True
                    .AllowBigSelection = False
                    .AllowSelection = False
                    .SelectionMode = VSFlex7U.SelModeSettings.flexSelectionByRow
                    .GridLines = VSFlex7U.GridStyleSettings.flexGridFlatVert
                    .MergeCells = VSFlex7U.MergeSettings.flexMergeNever
                    .OutlineBar = VSFlex7U.OutlineBarSettings.flexOutlineBarSymbolsLeaf
                    .BackColor = System.Drawing.SystemColors.Window
                    .BackColorAlternate = System.Drawing.Color.WhiteSmoke
                End With
                errorActivityView.ContentGrid.Redraw = True

            Case "Task Settings"
                ' Unlike the log pages, this grid is not cleared here. A new model and controller
                ' are built each time Initialize runs for this page, and they replace the previous
                ' pair. Later cancellation therefore reaches the current controller.
                Model = New WizardModel(ActivityLogBaseFile)
                Model.ExportTaskName = TaskName
                Controller = New SummaryViewController
                Controller.Model = Model
                'Do not merge cells dynamically for "Task Settings" page view. Merged cells text disappears after load
                With settingsActivityView.ContentGrid
                    .AllowUserResizing = VSFlex7U.AllowUserResizeSettings.flexResizeColumns
                    .AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
                    .WordWrap = True
                    .AllowBigSelection = False
                    .AllowSelection = False
                    .SelectionMode = VSFlex7U.SelModeSettings.flexSelectionByRow
                    .OutlineBar = VSFlex7U.OutlineBarSettings.flexOutlineBarSymbolsLeaf
                    .MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
                End With
                ' The controller receives the grid only after the display options above are set.
                ' The shared column alignment is applied last.
                Controller.Initialize(settingsActivityView.ContentGrid)
                Grid.SetColAlignmentContentGrid(settingsActivityView.ContentGrid)
        End Select
    End Sub

    ''' <summary>
    ''' Dispatches to the loader for the named page. A name that matches no case loads nothing. The
    ''' flag is reset first because every loader loop exits as soon as the flag is True.
    ''' </summary>
    Overrides Sub Load(ByVal pageViewName As String)
        _cancelLoad = False
        Select Case (pageViewName)
            Case "Summary"
                LoadSummaryActivityLog()
            Case "Details"
                LoadDetailedActivityLog()
            Case "Errors"
                LoadErrorsActivityLog()
            Case "Task Settings"
                LoadTaskSettings()
        End Select
    End Sub

    ''' <summary>
    ''' Asks a running load to stop. For Task Settings the controller's own CancelLoad flag is set
    ''' too. The log loaders stop at their next loop check, and the grid keeps the rows added up to
    ''' that point.
    ''' </summary>
    Overrides Function CancelLoad(ByVal pageViewName As String) As Boolean
        Select Case (pageViewName)
            Case "Task Settings"
                Me.Controller.CancelLoad = True
        End Select
        _cancelLoad = True
    End Function

    ''' <summary>
    ''' Fills the summary page with one link row per exported library. A library with rows in
    ''' ListItemProcessCountLog also gets an outline of metadata steps and summed statistics below
    ''' it. Progress is measured over the library count: with 4 libraries, finishing the second
    ''' reports 2 / 4 * 100 = 50.
    ''' </summary>
    Private Sub LoadSummaryActivityLog()
        Dim adoCnActivityLog As Application.Data.AdoConnection = Nothing
        Dim adoCnCSV As Application.Data.AdoConnection = Nothing
        Dim adoRsSources As Application.Data.AdoRecordset = Nothing
        ' Read from the first ExportSources_ToFileSystem row. It decides whether the metadata
        ' section is added under each library.
        Dim createMetadata As Boolean
        Dim adoRsLibraries As Application.Data.AdoRecordset = Nothing
        Dim adoRsActivityLogSubtotals As Application.Data.AdoRecordset = Nothing
        Dim adoRsActionNamesParent As Application.Data.AdoRecordset = Nothing
        Dim recordCountParent As Integer
        Dim recordCount As Integer
        Dim result As String
        Dim libraryIndexSummaryLog As Integer
        Dim sourceURLSummary As String
        Dim hasLogs As Boolean
        Dim strQuery As String
        Dim exportStatus As ExportResult
        Dim exportRemarks As String
        Dim logFilesFound As Boolean

        'Check for Paths
        If Not ActivityLogBaseFile Is Nothing AndAlso ActivityLogBaseFile.Length > 0 Then
            logFilesFound = True
            If Not System.IO.File.Exists(ActivityLogBaseFile) Then
                summaryActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogBaseFile))
                logFilesFound = False
            End If
            If Not System.IO.File.Exists(ActivityLogPath & "\MetadataActivityLog.csv") Then
                summaryActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogPath & "\MetadataActivityLog.csv"))
                logFilesFound = False
            End If

            If Not logFilesFound Then
                summaryActivityView.ContentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
                Exit Sub
            End If
        Else
            ' A null or empty base file path gets a single message and no database access. This
            ' exit, like the ones above, returns before the Try block, so the Finally cleanup does
            ' not run.
            summaryActivityView.ContentGrid.AddItem("Unable to load " & Text.Quotes(ActivityLogBaseFile))
            summaryActivityView.ContentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
            Exit Sub
        End If

        ' From here on, the Finally block restores the cursor, ends the grid load and closes
        ' whatever recordsets and connections were opened, even when a read throws partway
        ' through.
        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            adoCnActivityLog = New Application.Data.AdoConnection(ActivityLogBaseFile)
            adoCnCSV = New Application.Data.AdoConnection("Microsoft.Jet.OLEDB.4.0", "text;HDR=YES;FMT=Delimited", ActivityLogPath) 'Do not change the Oledb provider - see document for more info.
            ' Both connections must open before anything is read. AndAlso skips opening the CSV
            ' connection when the database fails to open, and the Finally block closes only what
            ' is actually open.
            If adoCnActivityLog.Open() AndAlso adoCnCSV.Open() Then
                adoRsLibraries = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsSources = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsActivityLogSubtotals = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsActionNamesParent = New Application.Data.AdoRecordset(adoCnCSV)
                'Load parent data
                adoRsSources.Open("SELECT * FROM ExportSources_ToFileSystem")

                ' Only the first source row is read. When there are no rows, the summary leaves
                ' out the metadata section.
                If Not adoRsSources.EOF Then
                    createMetadata = CBool(adoRsSources.Fields("Create Metadata File"))
                Else
                    createMetadata = False
                End If
                adoRsSources.Close()
                adoRsSources = Nothing
                ' And does not short-circuit, so both recordsets are opened even if the first Open
                ' returns False. Loading continues only when both succeed.
                If adoRsLibraries.Open("SELECT * FROM LibrarySourceLists_ToFileSystem") And adoRsActionNamesParent.Open("SELECT * FROM MetadataActivityLog.csv") Then
                    recordCount = 0
                    ' The progress denominator is the library count. The detailed and error
                    ' loaders use the CSV row count instead.
                    recordCountParent = adoRsLibraries.RecordCount
                    processStatusUpdater.OnProcessStatusUpdate("Loading summary...")
                    Grid.OnBeginGridLoad(summaryActivityView.ContentGrid)
                    Do While Not (_cancelLoad) AndAlso Not adoRsLibraries.EOF
                        ' Library Index links this row to ListItemProcessCountLog and to the CSV
                        ' rows filtered below.
                        libraryIndexSummaryLog = CInt(adoRsLibraries.Fields("Library Index"))
                        sourceURLSummary = CStr(adoRsLibraries.Fields("Library URL"))
                        'Add Errors, advanced logs
                        strQuery = "SELECT [Export Result], Remarks FROM ListItemProcessCountLog WHERE [Library Index] = " & CStr(libraryIndexSummaryLog)
                        ' hasLogs and exportRemarks are reset for each library. A library with no
                        ' rows in ListItemProcessCountLog therefore gets empty remarks and nothing
                        ' below its row.
                        hasLogs = False
                        exportRemarks = ""
                        If adoRsActivityLogSubtotals.Open(strQuery) Then
                            If Not adoRsActivityLogSubtotals.EOF Then
                                hasLogs = True
                                ' The last matching row decides the status. If that row is
                                ' Incomplete and the library's summed Total Errors is above 0, the
                                ' fixed error remark is shown. Otherwise the Remarks of that last
                                ' row is shown.
                                adoRsActivityLogSubtotals.MoveLast()
                                exportStatus = CType(adoRsActivityLogSubtotals.Fields("Export Result"), ExportResult)
                                If exportStatus = ExportResult.Incomplete AndAlso GetErrorCount(adoCnActivityLog, libraryIndexSummaryLog, -1) > 0 Then
                                    exportRemarks = "Some errors occurred while export"
                                Else
                                    exportRemarks = CStr(adoRsActivityLogSubtotals.Fields("Remarks"))
                                End If
                            End If
                            ' The recordset is closed here because the statistics query below
                            ' reopens the same object.
                            adoRsActivityLogSubtotals.Close()
                        End If

                        ' The library row fills the three columns with URL, destination and
                        ' remarks. Columns 0 and 1 of this new last row are then colored pure blue
                        ' and underlined. That exact pair of properties is what the mouse handlers
                        ' test to treat a cell as a link.
                        Grid.AddSubtotaledItem(summaryActivityView.ContentGrid, sourceURLSummary & vbTab & adoRsLibraries.Fields("Destination Path") & vbTab & exportRemarks, False, False)
                        Me.summaryActivityView.ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpForeColor, Me.summaryActivityView.ContentGrid.Rows - 1, 0, , 1) = RGB(0, 0, 255)
                        Me.summaryActivityView.ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontUnderline, Me.summaryActivityView.ContentGrid.Rows - 1, 0, , 1) = True
                        ' This update is sent before recordCount is increased, so the first
                        ' library shows 0 percent.
                        processStatusUpdater.OnProcessStatusUpdate("Loading summary " & Text.Quotes(sourceURLSummary) & "...", (recordCount / recordCountParent) * 100)

                        'Add Metadata Information
                        If hasLogs Then 'Advanced logging
                            ' Metadata rows appear only when the task was set to create a metadata
                            ' file and the library has count-log rows.
                            If createMetadata Then
                                Grid.AddSubtotaledItem(summaryActivityView.ContentGrid, "Metadata Columns", True, False)
                                summaryActivityView.ContentGrid.RowOutlineLevel(summaryActivityView.ContentGrid.Rows - 1) = 2
                                result = ""
                                ' Each assignment to Filter replaces the previous one on the CSV
                                ' recordset, so every library and action name is matched
                                ' independently.
                                adoRsActionNamesParent.Filter = "[Action Name] = 'Metadata Column List Generation' AND [Library Index] = " & CStr(libraryIndexSummaryLog)
                                If Not adoRsActionNamesParent.EOF Then
                                    ' For column list generation, the last matching CSV row
                                    ' supplies the remark. For file creation below, the first
                                    ' matching row does. When nothing matches, the remark stays
                                    ' empty, but the step's row is still added.
                                    adoRsActionNamesParent.MoveLast()
                                    result = CStr(adoRsActionNamesParent.Fields("Remarks"))
                                End If
                                summaryActivityView.ContentGrid.AddItem("Metadata Column List Generation" & vbTab & result)
                                result = ""
                                adoRsActionNamesParent.Filter = "[Action Name] = 'Metadata File Creation' AND [Library Index] = " & CStr(libraryIndexSummaryLog)
                                If Not adoRsActionNamesParent.EOF Then
                                    result = CStr(adoRsActionNamesParent.Fields("Remarks"))
                                End If
                                summaryActivityView.ContentGrid.AddItem("Metadata File Creation" & vbTab & result)
                            End If
                            ' The eleven SUM columns are read back by position, 0 to 10, in the
                            ' rows below. Their order in this SELECT must stay aligned with the
                            ' labels that follow.
                            strQuery = "SELECT SUM([Total Folders]), SUM([Total Files]), SUM([Total File Versions]), SUM([Total Size]), SUM([Folders Created]), SUM([Files Exported]), SUM([File Versions Exported]), SUM([Files Ignored]), SUM([Files Overwritten]), SUM([Exported Size]), SUM([Total Errors]) FROM ListItemProcessCountLog WHERE [Library Index] = " & CStr(libraryIndexSummaryLog)
                            If adoRsActivityLogSubtotals.Open(strQuery) Then
                                If Not adoRsActivityLogSubtotals.EOF Then
                                    ' Files and Folders sits at level 2 beside the metadata
                                    ' heading. Its Source and Export statistics subheadings sit at
                                    ' level 3 beneath it.
                                    Grid.AddSubtotaledItem(summaryActivityView.ContentGrid, "Files and Folders", True, False)
                                    summaryActivityView.ContentGrid.RowOutlineLevel(summaryActivityView.ContentGrid.Rows - 1) = 2
                                    Grid.AddSubtotaledItem(summaryActivityView.ContentGrid, "Source statistics", True, False)
                                    summaryActivityView.ContentGrid.RowOutlineLevel(summaryActivityView.ContentGrid.Rows - 1) = 3
                                    summaryActivityView.ContentGrid.AddItem("Number of folders processed" & vbTab & adoRsActivityLogSubtotals.Fields(0))
                                    summaryActivityView.ContentGrid.AddItem("Number of files processed" & vbTab & adoRsActivityLogSubtotals.Fields(1))
                                    summaryActivityView.ContentGrid.AddItem("Number of versions processed" & vbTab & adoRsActivityLogSubtotals.Fields(2))
                                    ' The summed byte count goes through GetSizeinUnits, while the
                                    ' other totals are shown as the raw field values.
                                    summaryActivityView.ContentGrid.AddItem("Total size processed" & vbTab & Common.GetSizeinUnits(CDbl(adoRsActivityLogSubtotals.Fields(3))))
                                    Grid.AddSubtotaledItem(summaryActivityView.ContentGrid, "Export statistics", True, False)
                                    summaryActivityView.ContentGrid.RowOutlineLevel(summaryActivityView.ContentGrid.Rows - 1) = 3
                                    summaryActivityView.ContentGrid.AddItem("Folders created" & vbTab & adoRsActivityLogSubtotals.Fields(4))
                                    summaryActivityView.ContentGrid.AddItem("Files exported" & vbTab & adoRsActivityLogSubtotals.Fields(5))
                                    summaryActivityView.ContentGrid.AddItem("Versions exported" & vbTab & adoRsActivityLogSubtotals.Fields(6))
                                    summaryActivityView.ContentGrid.AddItem("Files Ignored" & vbTab & adoRsActivityLogSubtotals.Fields(7))
                                    summaryActivityView.ContentGrid.AddItem("Files Overwritten" & vbTab & adoRsActivityLogSubtotals.Fields(8))
                                    summaryActivityView.ContentGrid.AddItem("Total size exported" & vbTab & Common.GetSizeinUnits(CDbl(adoRsActivityLogSubtotals.Fields(9))))
                                    summaryActivityView.ContentGrid.AddItem("Errors" & vbTab & adoRsActivityLogSubtotals.Fields(10))
                                End If
                                adoRsActivityLogSubtotals.Close()
                            End If
                        End If
                        ' The count and MoveNext run for every library, whether or not it has
                        ' logs, so the percentage reaches 100 at the last library.
                        recordCount = recordCount + 1
                        processStatusUpdater.OnProcessStatusUpdate("Loading summary...", (recordCount / recordCountParent) * 100)
                        adoRsLibraries.MoveNext()
                    Loop
                End If
            End If
        Catch exc As Exception
            ' Only the exception message is logged. The grid keeps whatever rows were added before
            ' the failure.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskActivityViewer", "LoadSummaryActivityLog", exc.Message)
        Finally
            ' The grid load is ended and the outline applied even after an exception, so a partly
            ' filled summary is still displayed.
            Grid.OnEndGridLoad(summaryActivityView.ContentGrid, False)
            summaryActivityView.ContentGrid.Outline(-1)
            If Not adoRsActivityLogSubtotals Is Nothing Then
                If adoRsActivityLogSubtotals.IsRecordsetStateOpened Then
                    adoRsActivityLogSubtotals.Close()
                End If
                adoRsActivityLogSubtotals = Nothing
            End If
            If Not adoRsLibraries Is Nothing Then
                If adoRsLibraries.IsRecordsetStateOpened Then
                    adoRsLibraries.Close()
                End If
                adoRsLibraries = Nothing
            End If
            If Not adoRsActionNamesParent Is Nothing Then
                If adoRsActionNamesParent.IsRecordsetStateOpened Then
                    adoRsActionNamesParent.Close()
                End If
                adoRsActionNamesParent = Nothing
            End If
            If Not adoCnActivityLog Is Nothing Then
                If adoCnActivityLog.IsConnectionStateOpened Then
                    adoCnActivityLog.Close()
                End If
                adoCnActivityLog = Nothing
            End If
            If Not adoCnCSV Is Nothing Then
                If adoCnCSV.IsConnectionStateOpened Then
                    adoCnCSV.Close()
                End If
                adoCnCSV = Nothing
            End If
            ' Progress is always reported as 100 at the end, whether the load finished, was
            ' cancelled or failed.
            processStatusUpdater.OnProcessStatusUpdate("Loading...", 100)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Builds a three-level tree. Each library gets a link row. Under it, DetailedActivityLog.csv
    ''' rows appear grouped by Source, with a Version row for each non-zero version followed by that
    ''' version's metadata column rows from MetadataActivityLog.csv. Three nested loops walk the
    ''' libraries, each library's source items, and the log rows filtered to that library and source
    ''' index.
    ''' </summary>
    Private Sub LoadDetailedActivityLog()
        Dim adoCnActivityLog As Application.Data.AdoConnection = Nothing
        Dim adoCnCSV As Application.Data.AdoConnection = Nothing
        Dim adoRsSources As Application.Data.AdoRecordset = Nothing
        Dim createMetadata As Boolean
        Dim exportPhysicalFile As Boolean
        Dim adoRsItems As Application.Data.AdoRecordset = Nothing
        Dim adoRsLibraries As Application.Data.AdoRecordset = Nothing
        Dim adoRsActivityLog As Application.Data.AdoRecordset = Nothing
        Dim adoRsMetadata As Application.Data.AdoRecordset = Nothing
        Dim libraryIndex As Integer
        Dim recordCount As Integer
        Dim recordCountParent As Integer
        Dim libraryURL As String
        Dim destinationPath As String
        Dim sourcePath As String
        Dim sourceIndex As Integer
        Dim currentSource As String
        Dim source As String
        Dim metadataSource As String
        Dim metadataRemarks As String
        Dim remarks As String
        Dim versionId As Integer
        Dim result As Boolean

        'Check for Paths
        If Not ActivityLogBaseFile Is Nothing AndAlso ActivityLogBaseFile.Length > 0 Then
            result = True
            If Not System.IO.File.Exists(ActivityLogBaseFile) Then
                detailedActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogBaseFile))
                result = False
            End If
            If Not System.IO.File.Exists(ActivityLogPath & "\DetailedActivityLog.csv") Then
                detailedActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogPath & "\DetailedActivityLog.csv"))
                result = False
            End If
            If Not System.IO.File.Exists(ActivityLogPath & "\MetadataActivityLog.csv") Then
                detailedActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogPath & "\MetadataActivityLog.csv"))
                result = False
            End If
            If Not result Then
                detailedActivityView.ContentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
                Exit Sub
            End If
        Else
            detailedActivityView.ContentGrid.AddItem("Unable to load " & Text.Quotes(ActivityLogBaseFile))
            detailedActivityView.ContentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
            Exit Sub
        End If

        Try
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            adoCnActivityLog = New Application.Data.AdoConnection(ActivityLogBaseFile)
            ' A second connection opens the folder ActivityLogPath as a text database, so each CSV
            ' file inside it is queried as a table named after the file.
            adoCnCSV = New Application.Data.AdoConnection("Microsoft.Jet.OLEDB.4.0", "text;HDR=YES;FMT=Delimited", ActivityLogPath)
            If adoCnActivityLog.Open() AndAlso adoCnCSV.Open() Then
                adoRsLibraries = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsItems = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsSources = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsActivityLog = New Application.Data.AdoRecordset(adoCnCSV)
                adoRsMetadata = New Application.Data.AdoRecordset(adoCnCSV)

                processStatusUpdater.OnProcessStatusUpdate("Preparing...")
                adoRsSources.Open("SELECT * FROM ExportSources_ToFileSystem")
                ' When there is no source row, both options default to True, unlike the summary
                ' loader, so no column is hidden below.
                If Not adoRsSources.EOF Then
                    createMetadata = CBool(adoRsSources.Fields("Create Metadata File"))
                    exportPhysicalFile = CBool(adoRsSources.Fields("Export Physical File"))
                Else
                    createMetadata = True
                    exportPhysicalFile = True
                End If
                adoRsSources.Close()
                adoRsSources = Nothing

                ' Column 3 is Metadata and column 4 is Remarks. With metadata only and no physical
                ' files, Remarks is hidden. With physical files and no metadata, Metadata is
                ' hidden. With both on or both off, nothing is hidden.
                If Not exportPhysicalFile Then
                    If createMetadata Then
                        detailedActivityView.ContentGrid.ColHidden(4) = True
                    End If
                Else
                    If Not createMetadata Then
                        detailedActivityView.ContentGrid.ColHidden(3) = True
                    End If

                End If

                ' And evaluates all four Open calls even if one fails. Loading continues only when
                ' every one of them succeeds.
                If adoRsLibraries.Open("SELECT * FROM LibrarySourceLists_ToFileSystem") And adoRsItems.Open("SELECT * FROM LibrarySourceItems_ToFileSystem") And adoRsActivityLog.Open("SELECT * FROM DetailedActivityLog.csv") And adoRsMetadata.Open("SELECT * FROM MetadataActivityLog.csv") Then
                    recordCount = 0
                    ' Progress counts DetailedActivityLog.csv rows across all libraries. With 200
                    ' rows, the 50th row shown reports 25 percent.
                    recordCountParent = adoRsActivityLog.RecordCount
                    ' Cancellation is offered for this loader and for the errors loader. The
                    ' summary loader does not set CanCancel.
                    processStatusUpdater.CanCancel = True
                    processStatusUpdater.OnProcessStatusUpdate("Loading...")
                    Grid.OnBeginGridLoad(detailedActivityView.ContentGrid)
                    Do While Not (_cancelLoad) AndAlso Not adoRsLibraries.EOF
                        libraryIndex = CInt(adoRsLibraries.Fields("Library Index"))
                        libraryURL = CStr(adoRsLibraries.Fields("Library URL"))
                        destinationPath = CStr(adoRsLibraries.Fields("Destination Path"))
                        processStatusUpdater.OnProcessStatusUpdate("Loading " & Text.Quotes(libraryURL) & "...", (recordCount / recordCountParent) * 100)
                        Grid.AddSubtotaledItem(detailedActivityView.ContentGrid, libraryURL & vbTab & destinationPath, False, False)
                        ' Columns 0 and 1 of the library row get the blue underline that the mouse
                        ' handlers treat as a link.
                        Me.detailedActivityView.ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpForeColor, detailedActivityView.ContentGrid.Rows - 1, 0, , 1) = RGB(0, 0, 255)
                        Me.detailedActivityView.ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontUnderline, detailedActivityView.ContentGrid.Rows - 1, 0, , 1) = True

                        ' Narrows the items recordset to this library's source items. Each new ADO
                        ' Filter starts the recordset at the first matching row.
                        adoRsItems.Filter = "[Library Index] = " & CStr(libraryIndex)
                        Do While Not (_cancelLoad) AndAlso Not adoRsItems.EOF
                            sourceIndex = CInt(adoRsItems.Fields("Source Index"))
                            sourcePath = adoRsItems.Fields("Source URL").ToString
                            ' Both CSV recordsets are narrowed to the same library and source
                            ' pair. The metadata cursor only moves forward from here, so metadata
                            ' rows must follow the same Source and version order as the log rows.
                            adoRsActivityLog.Filter = "[Library Index] = " & CStr(libraryIndex) & " AND [Source Index] = " & CStr(sourceIndex)
                            adoRsMetadata.Filter = "[Library Index] = " & CStr(libraryIndex) & " AND [Source Index] = " & CStr(sourceIndex)
                            ' Cleared so that the first log row of each source item always starts
                            ' a new group.
                            currentSource = Nothing
                            source = Nothing

                            Do While Not (_cancelLoad) AndAlso Not adoRsActivityLog.EOF
                                ' A DBNull field is read as an empty string, so a row without a
                                ' Source still groups, under an empty name.
                                source = CStr(IIf(TypeOf (adoRsActivityLog.Fields("Source")) Is DBNull, "", adoRsActivityLog.Fields("Source")))
                                versionId = CInt(adoRsActivityLog.Fields("Version ID"))
                                ' Rows are grouped by consecutive equal Source values, and
                                ' currentSource holds the Source of the current group. Rows for
                                ' one file must be adjacent, or the file header row is added
                                ' again.
                                If currentSource Is Nothing OrElse currentSource <> source Then
                                    currentSource = CStr(IIf(TypeOf (adoRsActivityLog.Fields("Source")) Is DBNull, "", adoRsActivityLog.Fields("Source")))
                                    destinationPath = CStr(IIf(TypeOf (adoRsActivityLog.Fields("Destination")) Is DBNull, "", adoRsActivityLog.Fields("Destination")))
                                    remarks = CStr(IIf(TypeOf (adoRsActivityLog.Fields("Remarks")) Is DBNull, "", adoRsActivityLog.Fields("Remarks")))
                                    ' A row with Version ID 0 becomes one complete level-2 row. It
                                    ' holds Source and Destination, two empty cells for size and
                                    ' metadata, then Remarks in column 4.
                                    If versionId = 0 Then
                                        Grid.AddSubtotaledItem(detailedActivityView.ContentGrid, currentSource & vbTab & destinationPath & vbTab & vbTab & vbTab & remarks, False, False)
                                        detailedActivityView.ContentGrid.RowOutlineLevel(detailedActivityView.ContentGrid.Rows - 1) = 2
                                    Else
                                        'Add Folder information
                                        Grid.AddSubtotaledItem(detailedActivityView.ContentGrid, currentSource, False, False)
                                        detailedActivityView.ContentGrid.RowOutlineLevel(detailedActivityView.ContentGrid.Rows - 1) = 2
                                        ' Moves forward through the metadata recordset to its
                                        ' first row for this Source and version. If no such row
                                        ' exists, the cursor ends at EOF, and no metadata rows are
                                        ' added for the rest of this source item.
                                        Do While Not adoRsMetadata.EOF
                                            metadataSource = CStr(IIf(TypeOf (adoRsMetadata.Fields("Source")) Is DBNull, "", adoRsMetadata.Fields("Source")))
                                            If metadataSource = currentSource And versionId = adoRsMetadata.Fields("Version ID") Then
                                                Exit Do
                                            Else
                                                adoRsMetadata.MoveNext()
                                            End If
                                        Loop
                                    End If
                                End If
                                'Add File information
                                If versionId <> 0 Then
                                    ' Every non-zero version gets its own level-3 row, including
                                    ' the first row of a group, which sits under the Source-only
                                    ' header added above. For example, one Source with versions 1
                                    ' and 2 produces a header row, then a Version 1 row and a
                                    ' Version 2 row.
                                    destinationPath = CStr(IIf(TypeOf (adoRsActivityLog.Fields("Destination")) Is DBNull, "", adoRsActivityLog.Fields("Destination")))
                                    metadataRemarks = CStr(IIf(TypeOf (adoRsActivityLog.Fields("Metadata Remarks")) Is DBNull, "", adoRsActivityLog.Fields("Metadata Remarks")))

                                    remarks = CStr(IIf(TypeOf (adoRsActivityLog.Fields("Remarks")) Is DBNull, "", adoRsActivityLog.Fields("Remarks")))
                                    Grid.AddSubtotaledItem(detailedActivityView.ContentGrid, "Version " & CStr(versionId) & vbTab & destinationPath & vbTab & adoRsActivityLog.Fields("Size (KB)") & vbTab & metadataRemarks & vbTab & remarks, False, False)
                                    detailedActivityView.ContentGrid.RowOutlineLevel(detailedActivityView.ContentGrid.Rows - 1) = 3

                                    'Add metadata details for the file
                                    Do While Not adoRsMetadata.EOF
                                        metadataSource = CStr(IIf(TypeOf (adoRsMetadata.Fields("Source")) Is DBNull, "", adoRsMetadata.Fields("Source")))
                                        ' Metadata rows are taken while they belong to this Source
                                        ' and version and their Action Result is neither -501 nor
                                        ' 501. The first row that fails any of these tests ends
                                        ' the loop and stays as the cursor position for the next
                                        ' version.
                                        If metadataSource = currentSource And versionId = adoRsMetadata.Fields("Version ID") And Not adoRsMetadata.Fields("Action Result") = -501 And Not adoRsMetadata.Fields("Action Result") = 501 Then
                                            ' The column name goes into column 3 (Metadata) and
                                            ' its remark into column 4, leaving columns 0 to 2
                                            ' empty.
                                            detailedActivityView.ContentGrid.AddItem("" & vbTab & vbTab & vbTab & adoRsMetadata.Fields("Column Name") & vbTab & adoRsMetadata.Fields("Remarks"))
                                            adoRsMetadata.MoveNext()
                                        Else
                                            Exit Do
                                        End If
                                    Loop
                                End If
                                recordCount = recordCount + 1
                                processStatusUpdater.OnProcessStatusUpdate("Loading " & Text.Quotes(currentSource) & "...", (recordCount / recordCountParent) * 100)
                                ' Once every CSV row counted in recordCountParent has been shown,
                                ' setting the stop flag ends all three loops at once. The
                                ' remaining items and libraries are not walked. The flag stays
                                ' True until the next Load or Initialize resets it.
                                If recordCount = recordCountParent Then ' Display Remaining 
                                    _cancelLoad = True
                                End If
                                adoRsActivityLog.MoveNext()
                            Loop
                            adoRsItems.MoveNext()
                        Loop
                        adoRsLibraries.MoveNext()
                    Loop
                    ' Reaching this point means the loops ended normally or through the stop flag.
                    ' The items and libraries recordsets are closed here, and the CSV recordsets
                    ' are closed in Finally.
                    processStatusUpdater.OnProcessStatusUpdate("Displaying log...", 100)
                    adoRsItems.Close()
                    adoRsLibraries.Close()
                End If
            End If
        Catch exc As Exception
            ' The whole exception is logged here, where the summary loader logs only its message.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskActivityViewer", "LoadDetailedActivityLog", exc)
        Finally
            processStatusUpdater.OnProcessStatusUpdate("Displaying log...", 100)
            If Not adoRsActivityLog Is Nothing Then
                If adoRsActivityLog.IsRecordsetStateOpened Then
                    adoRsActivityLog.Close()
                End If
                adoRsActivityLog = Nothing
            End If
            If Not adoRsMetadata Is Nothing Then
                If adoRsMetadata.IsRecordsetStateOpened Then
                    adoRsMetadata.Close()
                End If
                adoRsMetadata = Nothing
            End If
            If Not adoCnCSV Is Nothing Then
                If adoCnCSV.IsConnectionStateOpened Then
                    adoCnCSV.Close()
                End If
                adoCnCSV = Nothing
            End If
            If Not adoCnActivityLog Is Nothing Then
                If adoCnActivityLog.IsConnectionStateOpened Then
                    adoCnActivityLog.Close()
                End If
                adoCnActivityLog = Nothing
            End If
            ' The load is ended and the outline applied in Finally, so a cancelled or failed load
            ' still shows the rows added so far.
            Grid.OnEndGridLoad(detailedActivityView.ContentGrid, True)
            detailedActivityView.ContentGrid.Outline(3)
            detailedActivityView.ContentGrid.Outline(2)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Lists ActivityErrors.csv rows grouped under the libraries and source items whose Total
    ''' Errors in ListItemProcessCountLog is above 0. A library whose count is 0, or -1 from
    ''' GetErrorCount, gets no row, and none of its CSV rows are shown.
    ''' </summary>
    Private Sub LoadErrorsActivityLog()
        Dim adoCnActivityLog As Application.Data.AdoConnection = Nothing
        Dim adoCnCSV As Application.Data.AdoConnection = Nothing
        Dim adoRsLibraries As Application.Data.AdoRecordset = Nothing
        Dim adoRsItems As Application.Data.AdoRecordset = Nothing
        Dim adoRsActivityLog As Application.Data.AdoRecordset = Nothing
        Dim recordCount As Integer
        Dim recordCountParent As Integer

        If Not ActivityLogBaseFile Is Nothing AndAlso ActivityLogBaseFile.Length > 0 Then
            Dim result As Boolean = True
            If Not System.IO.File.Exists(ActivityLogBaseFile) Then
                errorActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogBaseFile))
                result = False
            End If
            ' Only the database and ActivityErrors.csv are required for this page. The detailed
            ' and metadata CSVs are not checked.
            If Not System.IO.File.Exists(ActivityLogPath & "\ActivityErrors.csv") Then
                errorActivityView.ContentGrid.AddItem("Could not find " & Text.Quotes(ActivityLogPath & "\ActivityErrors.csv"))
                result = False
            End If
            If Not result Then
                errorActivityView.ContentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
                Exit Sub
            End If
        Else
            errorActivityView.ContentGrid.AddItem("Unable to load " & Text.Quotes(ActivityLogBaseFile))
            errorActivityView.ContentGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
            Exit Sub
        End If
        Dim libraryIndex As Integer
        Dim sourceIndex As Integer

        Try
            adoCnActivityLog = New Application.Data.AdoConnection(ActivityLogBaseFile)
            adoCnCSV = New Application.Data.AdoConnection("Microsoft.Jet.OLEDB.4.0", "text;HDR=YES;FMT=Delimited", ActivityLogPath)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' And opens both connections even if the first fails. Loading continues only when both
            ' report success.
            If adoCnActivityLog.Open() And adoCnCSV.Open() Then
                adoRsLibraries = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsItems = New Application.Data.AdoRecordset(adoCnActivityLog)
                adoRsActivityLog = New Application.Data.AdoRecordset(adoCnCSV)
                If adoRsLibraries.Open("SELECT * FROM LibrarySourceLists_ToFileSystem") And adoRsItems.Open("SELECT * FROM LibrarySourceItems_ToFileSystem") And adoRsActivityLog.Open("SELECT * FROM ActivityErrors.csv") Then
                    recordCount = 0
                    ' Progress counts ActivityErrors.csv rows across all libraries. With 40 error
                    ' rows, the 10th row reports 25 percent.
                    recordCountParent = adoRsActivityLog.RecordCount
                    Grid.OnBeginGridLoad(errorActivityView.ContentGrid)
                    processStatusUpdater.CanCancel = True
                    processStatusUpdater.OnProcessStatusUpdate("Loading...")
                    Do While Not (_cancelLoad) AndAlso Not adoRsLibraries.EOF
                        libraryIndex = CInt(adoRsLibraries.Fields("Library Index"))
                        ' A count of -1 stands for a read failure. It fails this test the same way
                        ' a count of 0 does, so that library is skipped.
                        If GetErrorCount(adoCnActivityLog, libraryIndex, -1) > 0 Then
                            ' The library row fills the Source URL and Destination Path columns.
                            ' Those two cells then get the blue underline that marks them as
                            ' links.
                            Grid.AddSubtotaledItem(Me.errorActivityView.ContentGrid, adoRsLibraries.Fields("Library URL") & vbTab & adoRsLibraries.Fields("Destination Path"), False, False)
                            errorActivityView.ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpForeColor, errorActivityView.ContentGrid.Rows - 1, 0, , 1) = RGB(0, 0, 255)
                            errorActivityView.ContentGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontUnderline, errorActivityView.ContentGrid.Rows - 1, 0, , 1) = True
                            adoRsItems.Filter = "[Library Index] = " & CStr(libraryIndex)
                            Do While Not (_cancelLoad) AndAlso Not adoRsItems.EOF
                                sourceIndex = CInt(adoRsItems.Fields("Source Index"))
                                ' Checked per source item, so items without errors are skipped
                                ' even inside a library that has some.
                                If GetErrorCount(adoCnActivityLog, libraryIndex, sourceIndex) > 0 Then
                                    adoRsActivityLog.Filter = "[Library Index] = " & CStr(libraryIndex) & " AND [Source Index] = " & CStr(sourceIndex)
                                    Do While Not (_cancelLoad) AndAlso Not adoRsActivityLog.EOF
                                        ' The four fields land in the four columns set up by
                                        ' Initialize: Source, Destination, Version ID, Remarks.
                                        errorActivityView.ContentGrid.AddItem(adoRsActivityLog.Fields("Source") & vbTab & adoRsActivityLog.Fields("Destination") & vbTab & adoRsActivityLog.Fields("Version ID") & vbTab & adoRsActivityLog.Fields("Remarks"))
                                        recordCount = recordCount + 1
                                        processStatusUpdater.OnProcessStatusUpdate("Loading " & Text.Quotes(adoRsActivityLog.Fields("Source")) & "...", (recordCount / recordCountParent) * 100)
                                        ' After the last counted error row, the flag stops every
                                        ' loop. The flag stays True until the next Load or
                                        ' Initialize.
                                        If recordCount = recordCountParent Then ' Display Remaining 
                                            _cancelLoad = True
                                        End If
                                        adoRsActivityLog.MoveNext()
                                    Loop
                                End If
                                adoRsItems.MoveNext()
                            Loop
                        End If
                        adoRsLibraries.MoveNext()
                    Loop
                    ' When no library had errors, only the header row remains. A single message
                    ' row is then added so the grid is not empty.
                    If Me.errorActivityView.ContentGrid.Rows = Me.errorActivityView.ContentGrid.FixedRows Then
                        Me.errorActivityView.ContentGrid.AddItem("No errors reported")
                    End If
                    Grid.OnEndGridLoad(Me.errorActivityView.ContentGrid, True)
                End If
            End If
        Catch exc As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskActivityViewer", "LoadErrorsActivityLog", exc)
            ' OnEndGridLoad is called here and at the end of the Try block rather than in Finally.
            ' The normal path and the failed path therefore each end the load once.
            Grid.OnEndGridLoad(Me.errorActivityView.ContentGrid, True)
        Finally
            If Not adoRsLibraries Is Nothing Then
                If adoRsLibraries.IsRecordsetStateOpened Then
                    adoRsLibraries.Close()
                End If
                adoRsLibraries = Nothing
            End If
            If Not adoRsItems Is Nothing Then
                If adoRsItems.IsRecordsetStateOpened Then
                    adoRsItems.Close()
                End If
                adoRsItems = Nothing
            End If
            If Not adoRsActivityLog Is Nothing Then
                If adoRsActivityLog.IsRecordsetStateOpened Then
                    adoRsActivityLog.Close()
                End If
                adoRsActivityLog = Nothing
            End If
            If Not adoCnCSV Is Nothing Then
                If adoCnCSV.IsConnectionStateOpened Then
                    adoCnCSV.Close()
                End If
                adoCnCSV = Nothing
            End If
            If Not adoCnActivityLog Is Nothing Then
                If adoCnActivityLog.IsConnectionStateOpened Then
                    adoCnActivityLog.Close()
                End If
                adoCnActivityLog = Nothing
            End If
            ' Progress is reported as 100 on every path through the Try block.
            processStatusUpdater.OnProcessStatusUpdate("Loading...", 100)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Total Errors for one library and source item, or the sum across the library when
    ''' sourceIndex is negative. For example, (3, -1) sums every count-log row of library 3. The
    ''' result is -1 when the connection is missing or closed, when libraryIndex is negative, when
    ''' the query returns no row, or when the read throws. Callers only test &gt; 0, so -1 and 0
    ''' both mean that no errors are shown.
    ''' </summary>
    Private Function GetErrorCount(ByVal adoCnActivityLog As Application.Data.AdoConnection, ByVal libraryIndex As Integer, ByVal sourceIndex As Integer) As Integer
        Dim adoRs As Application.Data.AdoRecordset = Nothing
        Dim query As String
        GetErrorCount = -1
        Try
            If Not adoCnActivityLog Is Nothing AndAlso adoCnActivityLog.IsConnectionStateOpened AndAlso libraryIndex >= 0 Then
                adoRs = New Application.Data.AdoRecordset(adoCnActivityLog)

                If sourceIndex >= 0 Then
                    query = "SELECT [Total Errors] FROM ListItemProcessCountLog WHERE [Library Index] = " & CStr(libraryIndex) & " AND [Source Index] = " & CStr(sourceIndex)
                Else
                    query = "SELECT SUM([Total Errors]) FROM ListItemProcessCountLog WHERE [Library Index] = " & CStr(libraryIndex)
                End If
                If (adoRs.Open(query) AndAlso Not adoRs.EOF) Then
                    ' SUM over zero matching rows gives DBNull, which becomes 0 here. A query that
                    ' returns no row at all leaves the result at -1.
                    GetErrorCount = CInt(IIf(TypeOf (adoRs.Fields(0)) Is DBNull, 0, adoRs.Fields(0)))
                End If
            End If
        Catch exc As Exception
            ' The exception is only logged. The caller still gets -1 and carries on.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog("TaskActivityViewer", "GetErrorCount", exc.Message)
        Finally
            If Not adoRs Is Nothing Then
                If adoRs.IsRecordsetStateOpened Then
                    adoRs.Close()
                End If
                adoRs = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Resets the pointer on every move, then shows the hand only when the cell under the mouse is
    ''' both underlined and pure blue. Only the library rows' first two cells are styled this way,
    ''' so every other cell keeps the default pointer.
    ''' </summary>
    Private Sub OnGridMouseMoveEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseMoveEvent)
        Dim flexGrid As AxVSFlex7U.AxVSFlexGrid = CType(sender, AxVSFlex7U.AxVSFlexGrid)
        flexGrid.MousePointer = VSFlex7U.MousePointerSettings.flexDefault
        If flexGrid.MouseRow >= 0 AndAlso flexGrid.MouseCol >= 0 AndAlso (flexGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontUnderline, flexGrid.MouseRow, flexGrid.MouseCol) = True And flexGrid.Cell(VSFlex7U.CellPropertySettings.flexcpForeColor, flexGrid.MouseRow, flexGrid.MouseCol) = RGB(0, 0, 255)) Then
            flexGrid.MousePointer = VSFlex7U.MousePointerSettings.flexHand
        End If
    End Sub

    ''' <summary>
    ''' Opens a link cell on mouse down, using the same underline and blue test as the move handler.
    ''' </summary>
    Private Sub OnGridMouseDownEvent(ByVal sender As Object, ByVal e As AxVSFlex7U._IVSFlexGridEvents_MouseDownEvent)
        Dim flexGrid As AxVSFlex7U.AxVSFlexGrid = CType(sender, AxVSFlex7U.AxVSFlexGrid)
        If flexGrid.MouseRow >= 0 AndAlso flexGrid.MouseCol >= 0 AndAlso (flexGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontUnderline, flexGrid.MouseRow, flexGrid.MouseCol) = True And flexGrid.Cell(VSFlex7U.CellPropertySettings.flexcpForeColor, flexGrid.MouseRow, flexGrid.MouseCol) = RGB(0, 0, 255)) Then
            ' The cell text is the target: the library URL in column 0 or the destination path in
            ' column 1 of a library row.
            Dim libraryUrl As String = flexGrid.TextMatrix(flexGrid.MouseRow, flexGrid.MouseCol)
            ' The prefix test is case-sensitive and also matches https. Any other text, such as a
            ' local or network folder path, is passed to explorer.exe as its argument.
            If libraryUrl.StartsWith("http") Then
                System.Diagnostics.Process.Start(libraryUrl)
            Else
                System.Diagnostics.Process.Start("explorer.exe", libraryUrl)
            End If
        End If
    End Sub
End Class
