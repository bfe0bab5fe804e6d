' Keeps export tasks in a database file under the application path. It makes sure that file and
' its chain of task tables exist, opens the wizard dialog to create or edit a task, and copies a
' task under a new name. It also fills a flex grid with a task's sources, destinations and items.
' FillTaskSettings stores the task name and grid in fields and starts an SPProcessStatusUpdater,
' whose ProcessStart handler reads those fields and calls the shared FillData. Because the fill
' routines live on the shared side, one shared cancel flag serves all of them: CancelLoading sets
' it, and each fill routine clears it when it starts.
Imports Pelvera.Application.Data
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica.SharePoint.Exporting
Imports Pelvera.SharePoint.Browsing
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class ExportManager

#Region " Member Variables "

	''' <summary>
	''' Always ends in "/" once the constructor has run, so file names can be appended directly.
	''' </summary>
	Private mstrApplicationPath As String
	Private mstrDatabasePath As String
	''' <summary>
	''' ControlDark packed into one integer by RGB, computed once for the whole class rather than
	''' per instance.
	''' </summary>
	Private Shared intSettingsColor As Integer = RGB(System.Drawing.SystemColors.ControlDark.R, System.Drawing.SystemColors.ControlDark.G, System.Drawing.SystemColors.ControlDark.B)
	Private mstrTaskName As String
	''' <summary>
	''' Declared WithEvents so the ProcessStart handler at the end of the class runs when
	''' FillTaskSettings starts the updater.
	''' </summary>
	Private WithEvents mobjProcessStatusUpdater As SPProcessStatusUpdater
	Private mobjGrid As AxVSFlex7U.AxVSFlexGrid
	''' <summary>
	''' Shared, so a cancel request reaches whichever shared fill routine is running, whatever
	''' instance started it.
	''' </summary>
	Private Shared mblnCancelLoading As Boolean
	Private Const CintVersionOptionsRow As Integer = 1
	Private Const CintExistingFileOptionsRow As Integer = 2
	Private Const CintColumnOptionsRow As Integer = 3
	Private Const CintItemsRow As Integer = 0

#End Region

	Public Sub New(ByVal AStrApplicationPath As String, _
		ByVal AStrDatabaseFileName As String)
		' Appends a slash only when missing: "C:/App" becomes "C:/App/", while "C:/App/" stays as
		' it is. Only a forward slash is checked.
		mstrApplicationPath = AStrApplicationPath & IIf(AStrApplicationPath.EndsWith("/"), "", "/")
		mstrDatabasePath = mstrApplicationPath + AStrDatabaseFileName
	End Sub

#Region " Public Methods "

	''' <summary>
	''' Each call builds a new ExportSettings for the task; callers in this class Dispose it once
	''' they are done.
	''' </summary>
	Public Function InitializeTask(ByVal AStrTaskName As String) As ExportSettings
		Return New ExportSettings(mstrDatabasePath, AStrTaskName)
	End Function

	''' <summary>
	''' Creates the database file if it is absent, then adds any missing tables. It returns False
	''' only when the file still does not exist after the create attempt.
	''' </summary>
	Public Function VerifyDatabase() As Boolean

		Dim objDatabase As AdoConnection

		Try
			If Not File.Exists(mstrDatabasePath) Then
				PersistanceProvider.CreateDatabase(mstrDatabasePath)
			End If
		Catch ex As Exception
			Throw ex
		End Try

		If Not File.Exists(mstrDatabasePath) Then Return False

		Try
			objDatabase = New AdoConnection(mstrDatabasePath)
			objDatabase.Open()
		Catch ex As AdoConnectionException
			Throw ex
		End Try

		Try
			' Tables are created in dependency order. Sources and source lists reference Tasks,
			' destination lists reference source lists, metadata columns and locations reference
			' destination lists, and list items reference locations. With cascading deletes,
			' removing a task row removes its whole tree.
			If Not objDatabase.IsTableExists("Tasks") Then
				objDatabase.Execute("Create Table Tasks ([Task Name] TEXT(255) Constraint Tasks_TaskName_PK Primary Key, [Created On] DATETIME Constraint Tasks_CreatedOn_NN Not NULL, [Last Modified] DATETIME Constraint Tasks_LastModified_NN Not NULL,[Task Type] BYTE)")
			End If
			If Not objDatabase.IsTableExists("ExportSources_ToSharePoint") Then
				objDatabase.Execute("Create Table ExportSources_ToSharePoint ([Task Name] TEXT(255) Constraint LToSPEs_TaskName_RK References Tasks([Task Name]) On Delete Cascade, [File Setting] BYTE NOT NULL, [Same User Setting] BYTE NOT NULL, [Different User Setting] BYTE NOT NULL)")
			End If
			If Not objDatabase.IsTableExists("LibrarySourceLists_ToSharePoint") Then
				objDatabase.Execute("Create table LibrarySourceLists_ToSharePoint ([Task Name] TEXT(255) Constraint LToSP_TaskName_RK References Tasks([Task Name]) On Delete Cascade, [SNo] NUMBER NOT NULL, [Library URL] TEXT(255) NOT NULL, Constraint LToSP_PK Primary Key ([Task Name], [Sno]))")
			End If
			If Not objDatabase.IsTableExists("LibraryDestinationLists_ToSharePoint") Then
				objDatabase.Execute("Create table LibraryDestinationLists_ToSharePoint ([Task Name] TEXT(255), [SNo] NUMBER, [Source SNo] NUMBER, [Destination URL] TEXT(255), [Version Setting] BYTE NOT NULL, [Column Setting] BYTE NOT NULL, [Synchronize Created By] YESNO, [Synchronize Last Modified By] YESNO, [Synchronize Created Date] YESNO, [Synchronize Last Modified Date] YESNO, [Synchronize Comments] YESNO, [User Name Failure Case] NUMBER, Constraint LDToSP_RK Foreign Key ([Task Name], [Source SNo]) References LibrarySourceLists_ToSharePoint([Task Name], [Sno]) On Delete Cascade, Constraint LDToSP_PK Primary Key ([Task Name], [Source SNo], [SNo]))")
			End If
			If Not objDatabase.IsTableExists("MetadataColumns_ToSharePoint") Then
				objDatabase.Execute("Create table MetadataColumns_ToSharePoint ([Task Name] TEXT(255), [Source SNo] NUMBER, [Destination SNo] NUMBER, [Column Internal Name] TEXT(255), [Column Display Name] TEXT(255), Constraint LCToSP_FK Foreign Key ([Task Name], [Source SNo], [Destination SNO]) References LibraryDestinationLists_ToSharePoint([Task Name], [Source Sno], [SNo]) On Delete Cascade)")
			End If
			If Not objDatabase.IsTableExists("LibraryDestinationLocationLists_ToSharePoint") Then
				objDatabase.Execute("Create table LibraryDestinationLocationLists_ToSharePoint ([Task Name] TEXT(255), [SNo] NUMBER, [Source SNo] NUMBER, [Destination SNo] Number, [Destination Location] TEXT(255), Constraint LDLocToSP_RK Foreign Key ([Task Name], [Source SNo], [Destination SNo]) References LibraryDestinationLists_ToSharePoint([Task Name], [Source Sno], [SNo]) On Delete Cascade, Constraint LDLocToSP_PK Primary Key ([Task Name], [Source SNo], [Destination SNo], [SNo]))")
			End If

			If Not objDatabase.IsTableExists("LibraryListItems_ToSharePoint") Then
				objDatabase.Execute("Create table LibraryListItems_ToSharePoint ([Task Name] TEXT(255), [SNo] Number, [Source SNo] Number, [Destination SNo] NUMBER, [DestinationLocation SNo] Number, [Source Path] TEXT(255), Constraint LLToSP_RK Foreign Key ([Task Name], [Source SNo], [Destination SNo], [DestinationLocation SNo]) References LibraryDestinationLocationLists_ToSharePoint([Task Name], [Source SNo], [Destination SNo], [SNo]) On Delete Cascade)")
			End If

		Catch ex As Exception
			Throw ex
		Finally
			' Runs whether or not table creation failed, so the connection is closed on both
			' paths.
			objDatabase.Close()
			objDatabase = Nothing
		End Try
		Return True

	End Function

	''' <summary>
	''' Passes an empty name to the wizard and returns whatever DoEditTask yields for it.
	''' </summary>
	Public Function CreateTask() As String
		Return DoEditTask("")
	End Function

	''' <summary>
	''' True when DoEditTask returns a non-empty string, that is, when the wizard closed with OK for
	''' a non-empty name.
	''' </summary>
	Public Function EditTask(ByVal AStrTaskName As String) As Boolean
		Return DoEditTask(AStrTaskName) <> ""
	End Function

	''' <summary>
	''' Loads the old task and tags its schedule description. When scheduling is enabled, it also
	''' stores the given credentials and flags the password as changed. Any exception is logged and
	''' turns into False.
	''' </summary>
	Public Function CopyTask(ByVal AStrOldTaskName As String, ByVal AStrNewTaskName As String, ByVal userName As String, ByVal password As String) As Boolean

		Dim objExportSettings As ExportSettings

		Try
			objExportSettings = InitializeTask(AStrOldTaskName)
			objExportSettings.ScheduleSettings.ScheduleTaskDescription = "Copy Task"
			If objExportSettings.ScheduleSettings.EnableSchedule Then
				objExportSettings.ScheduleSettings.UserName = userName
				objExportSettings.ScheduleSettings.Password = password
				objExportSettings.ScheduleSettings.HasPasswordChanged = True
			End If
			CopyTask = objExportSettings.SaveAs(AStrNewTaskName)
			objExportSettings.Dispose()
			objExportSettings = Nothing
		Catch ex As Exception
			ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
			CopyTask = False
		End Try

	End Function

	''' <summary>
	''' The ProcessStart handler takes no task or grid arguments, so both go into fields first. The
	''' updater field is cleared once StartProcess returns.
	''' </summary>
	Public Sub FillTaskSettings(ByVal AStrTaskName As String, ByVal AObjGrid As AxVSFlex7U.AxVSFlexGrid)
		mstrTaskName = AStrTaskName
		mobjGrid = AObjGrid
		mobjProcessStatusUpdater = New SPProcessStatusUpdater(False)
		mobjProcessStatusUpdater.StartProcess(Me, "FillTaskSettings", Nothing)
		mobjProcessStatusUpdater = Nothing
	End Sub

#End Region

#Region " Private Methods "

	''' <summary>
	''' Returns the passed name when the wizard closes with OK. Any other dialog result, or any
	''' exception (which is logged), gives an empty string.
	''' </summary>
	Private Function DoEditTask(ByVal AStrTaskName As String) As String

		Dim objTaskWizard As frmLibraryExportWizard

		Try
			objTaskWizard = New frmLibraryExportWizard
			If objTaskWizard.ShowDialog(Me, AStrTaskName) = System.Windows.Forms.DialogResult.OK Then
				Return AStrTaskName
			Else
				Return ""
			End If
		Catch ex As Exception
			ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
			Return ""
		End Try

	End Function

#End Region

#Region " Shared Methods "

	''' <summary>
	''' Column count is 2 plus one per shown setting. With both flags set there are four columns,
	''' Source, Destination, Version settings and Column settings. With only column settings there
	''' are three, and "Column settings" lands in column 2.
	''' </summary>
	Friend Shared Sub InitializeGrid(ByVal AGrid As AxVSFlex7U.AxVSFlexGrid, _
		ByVal ShowVersionSettings As Boolean, ByVal ShowColumnSettings As Boolean)

		AGrid.Cols = 2 + IIf(ShowVersionSettings, 1, 0) + IIf(ShowColumnSettings, 1, 0)
		AGrid.Rows = 1
		' Drawing is suspended during setup and restored just before the final autosize.
		AGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
		AGrid.AutoSizeMouse = False
		AGrid.AllowUserResizing = VSFlex7U.AllowUserResizeSettings.flexResizeColumns
		AGrid.ExtendLastCol = False
		AGrid.FixedRows = 1
		AGrid.FixedCols = 0
		AGrid.WordWrap = True
		AGrid.MergeCells = VSFlex7U.MergeSettings.flexMergeSpill
		AGrid.OutlineBar = VSFlex7U.OutlineBarSettings.flexOutlineBarSymbolsLeaf
		AGrid.GridLines = VSFlex7U.GridStyleSettings.flexGridFlat
		AGrid.GridColor = System.Drawing.Color.WhiteSmoke
		AGrid.FocusRect = VSFlex7U.FocusRectSettings.flexFocusNone
		AGrid.SelectionMode = VSFlex7U.SelModeSettings.flexSelectionByRow
		AGrid.HighLight = VSFlex7U.ShowSelSettings.flexHighlightAlways
		AGrid.AllowBigSelection = False
		AGrid.AllowSelection = False

		AGrid.TextMatrix(0, 0) = "Source"
		AGrid.TextMatrix(0, 1) = "Destination"
		If ShowVersionSettings Then
			AGrid.TextMatrix(0, 2) = "Version settings"
		End If
		If ShowColumnSettings Then
			AGrid.TextMatrix(0, IIf(ShowVersionSettings, 3, 2)) = "Column settings"
		End If

		Dim lngWidth As Double

		' Splits the usable width evenly. For example, a 400-pixel grid with a 17-pixel scrollbar
		' leaves 378 pixels, which is 5670 twips at 15 twips per pixel; over four columns that is
		' 1417.5, which CInt rounds to 1418.
		lngWidth = PixelsToTwipsX(AGrid.Width - _
			System.Windows.Forms.SystemInformation.VerticalScrollBarWidth - 5) / AGrid.Cols
		Dim lngColumnCount As Integer
		For lngColumnCount = 0 To AGrid.Cols - 1

			AGrid.ColWidth(lngColumnCount) = CInt(lngWidth)
			AGrid.ColAlignment(lngColumnCount) = VSFlex7U.AlignmentSettings.flexAlignLeftTop

		Next

		' A column may grow to the whole usable width less 10 pixels.
		AGrid.ColWidthMax = CInt(PixelsToTwipsX(AGrid.Width - _
			System.Windows.Forms.SystemInformation.VerticalScrollBarWidth - 10))

		AGrid.AutoSizeMode = VSFlex7U.AutoSizeSettings.flexAutoSizeRowHeight
		AGrid.Redraw = VSFlex7U.RedrawSettings.flexRDDirect
		' In row-height mode, AutoSize grows rows so that wrapped header text fits.
		AGrid.AutoSize(0, AGrid.Cols - 1)
		AGrid.Refresh()

	End Sub

	''' <summary>
	''' Builds a two-level outline: a bold subtotal row for each source and destination pair, then
	''' one row for each item beneath it. With IncludeSettings, the version and column text go to
	''' columns 2 and 3, in the header order InitializeGrid uses when both settings are shown.
	''' </summary>
	Friend Shared Sub FillData(ByVal AObjExportSettings As ExportSettings, _
		ByVal AObjGrid As AxVSFlex7U.AxVSFlexGrid, ByVal IncludeSettings As Boolean, _
		ByVal ProcessStatusUpdater As SPProcessStatusUpdater, ByVal StartIndex As Double, _
		ByVal TotalCount As Double)

		Try
			' Cleared first so that a cancel from an earlier load does not stop this one.
			mblnCancelLoading = False

			AObjGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
			' Keeps only the header row.
			AObjGrid.Rows = 1
			AObjGrid.ExtendLastCol = False
			AObjGrid.BackColorBkg = System.Drawing.SystemColors.AppWorkspace

			Dim objExportSource As LibrarySetting
			Dim objDestinationLibrary As DestinationLibrary
			Dim objDestinationLocation As DestinationLocation
			Dim objSource As LibraryItem

			If IncludeSettings Then
				For Each objExportSource In AObjExportSettings.Items
					For Each objDestinationLibrary In objExportSource.DestinationLibraries
						AObjGrid.AddItem(objExportSource.LibraryURL _
							& vbTab & objDestinationLibrary.DestinationLibraryURL _
							& vbTab & IIf(objDestinationLibrary.ExportAllVersions, "Export all versions", "Export latest version only") & _
							vbTab & objDestinationLibrary.ColumnSetting.ToString())
						AObjGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontBold, AObjGrid.Rows - 1, 0, , AObjGrid.Cols - 1) = True
						' Marking the row as a subtotal makes it an outline node, which Outline(0)
						' later collapses with its items beneath it.
						AObjGrid.IsSubtotal(AObjGrid.Rows - 1) = True

						For Each objDestinationLocation In objDestinationLibrary.Locations

							For Each objSource In objDestinationLocation.Items
								AObjGrid.AddItem(objSource.Source _
									& vbTab & objDestinationLibrary.DestinationLibraryURL _
									& objDestinationLocation.DestinationLocationURL _
									& Mid(objSource.Source, InStrRev(objSource.Source, "/")))


								' Progress is (StartIndex + Rows - 1) * 100 / TotalCount. For
								' example, StartIndex 1, four grid rows and TotalCount 10 give 40.
								ProcessStatusUpdater.OnProcessStatusUpdate( _
									"Loading task settings...", CInt((StartIndex + AObjGrid.Rows - 1) * 100 / TotalCount))
								' Checked after each item. Exit For leaves only one loop, so each
								' outer level checks the flag again to unwind completely.
								If mblnCancelLoading Then
									Exit For
								End If

							Next

							If mblnCancelLoading Then
								Exit For
							End If

						Next

						If mblnCancelLoading Then
							Exit For
						End If

					Next

					If mblnCancelLoading Then
						Exit For
					End If

				Next
			Else
				' This branch writes only the two URL columns and never checks the cancel flag
				' inside its loops.
				For Each objExportSource In AObjExportSettings.Items
					For Each objDestinationLibrary In objExportSource.DestinationLibraries
						AObjGrid.AddItem(objExportSource.LibraryURL _
							& vbTab & objDestinationLibrary.DestinationLibraryURL)
						AObjGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontBold, AObjGrid.Rows - 1, 0, , AObjGrid.Cols - 1) = True
						AObjGrid.IsSubtotal(AObjGrid.Rows - 1) = True

						For Each objDestinationLocation In objDestinationLibrary.Locations

							For Each objSource In objDestinationLocation.Items
								AObjGrid.AddItem(objSource.Source _
									& vbTab & objDestinationLibrary.DestinationLibraryURL _
									& objDestinationLocation.DestinationLocationURL _
									& Mid(objSource.Source, InStrRev(objSource.Source, "/")))

								ProcessStatusUpdater.OnProcessStatusUpdate( _
									"Loading task settings...", CInt((StartIndex + AObjGrid.Rows - 1) * 100 / TotalCount))
							Next

						Next

					Next

				Next
			End If

		Catch ex As Exception
			'do nothing
		End Try

		' After a cancel, the grid is cut back to the header plus its first data row.
		If mblnCancelLoading Then
			AObjGrid.Rows = 2
			AObjGrid.Redraw = VSFlex7U.RedrawSettings.flexRDDirect
		Else
			' Cancellation is switched off for the final collapse and autosize phase.
			ProcessStatusUpdater.CanCancel = False
			ProcessStatusUpdater.OnProcessStatusUpdate("Updating entries...")
			AObjGrid.Redraw = VSFlex7U.RedrawSettings.flexRDDirect
			' Collapses to level 0, so only the subtotal rows show, with their items folded
			' beneath them.
			AObjGrid.Outline(0)
			AObjGrid.AutoSize(0, AObjGrid.Cols - 1)
		End If
		' An empty message clears the status text.
		ProcessStatusUpdater.OnProcessStatusUpdate("")
		AObjGrid.Refresh()

	End Sub

	''' <summary>
	''' Builds three levels: a hidden subtotal row for each source and destination pair, a bold
	''' level-1 subtotal row for each location, and the item rows. It clears the cancel flag but
	''' never checks it, and it does not collapse the outline.
	''' </summary>
	Friend Shared Sub FillDataForEditing(ByVal AObjExportSettings As ExportSettings, _
		ByVal AObjGrid As AxVSFlex7U.AxVSFlexGrid, _
		ByVal ProcessStatusUpdater As SPProcessStatusUpdater, ByVal StartIndex As Double, _
		ByVal TotalCount As Double)

		Try
			mblnCancelLoading = False

			AObjGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
			AObjGrid.Rows = 1
			AObjGrid.ExtendLastCol = False

			Dim objExportSource As LibrarySetting
			Dim objDestinationLibrary As DestinationLibrary
			Dim objDestinationLocation As DestinationLocation
			Dim objSource As LibraryItem

			For Each objExportSource In AObjExportSettings.Items
				For Each objDestinationLibrary In objExportSource.DestinationLibraries
					AObjGrid.AddItem(objExportSource.LibraryURL & vbTab & objDestinationLibrary.DestinationLibraryURL)
					AObjGrid.IsSubtotal(AObjGrid.Rows - 1) = True
					' Hiding the pair row leaves the location rows as the visible top nodes.
					AObjGrid.RowHidden(AObjGrid.Rows - 1) = True

					For Each objDestinationLocation In objDestinationLibrary.Locations
						' Column 1 of a location row is the library URL joined to the location
						' URL.
						AObjGrid.AddItem(objExportSource.LibraryURL & vbTab & objDestinationLibrary.DestinationLibraryURL & objDestinationLocation.DestinationLocationURL)
						AObjGrid.Cell(VSFlex7U.CellPropertySettings.flexcpFontBold, AObjGrid.Rows - 1, 0, , 1) = True
						AObjGrid.IsSubtotal(AObjGrid.Rows - 1) = True
						AObjGrid.RowOutlineLevel(AObjGrid.Rows - 1) = 1
						For Each objSource In objDestinationLocation.Items
							AObjGrid.AddItem(objSource.Source _
								& vbTab & objDestinationLibrary.DestinationLibraryURL _
								& objDestinationLocation.DestinationLocationURL _
								& Mid(objSource.Source, InStrRev(objSource.Source, "/")))


							ProcessStatusUpdater.OnProcessStatusUpdate( _
								"Loading task settings...", CInt((StartIndex + AObjGrid.Rows - 1) * 100 / TotalCount))
						Next

					Next

				Next

			Next
		Catch ex As Exception
			'do nothing
		End Try

		ProcessStatusUpdater.CanCancel = False
		ProcessStatusUpdater.OnProcessStatusUpdate("Updating entries...")
		AObjGrid.Redraw = VSFlex7U.RedrawSettings.flexRDDirect
		AObjGrid.AutoSize(0, AObjGrid.Cols - 1)
		ProcessStatusUpdater.OnProcessStatusUpdate("")

		AObjGrid.Refresh()
	End Sub

	''' <summary>
	''' Writes one row for each source and destination pair directly into pre-sized rows instead of
	''' using AddItem. Only "Version" or "Column" fills column 2; any other option leaves that
	''' column empty.
	''' </summary>
	Friend Shared Sub FillData(ByVal AObjExportSettings As ExportSettings, _
		ByVal AObjGrid As AxVSFlex7U.AxVSFlexGrid, ByVal strOption As String)

		mblnCancelLoading = False

		AObjGrid.TextMatrix(0, 0) = "Source library"
		AObjGrid.TextMatrix(0, 1) = "Destination library"
		AObjGrid.Refresh()

		AObjGrid.Redraw = VSFlex7U.RedrawSettings.flexRDNone
		' Level 1 means pairs plus the header. For example, two sources with one and two
		' destinations give 3 + 1 = 4 rows.
		AObjGrid.Rows = GetRowsRequired(AObjExportSettings, 1)

		Dim intRowCount As Integer
		' Row 0 holds the header, so data starts at row 1.
		intRowCount = 1
		Dim objExportSource As LibrarySetting
		Dim objDestinationLibrary As DestinationLibrary

		For Each objExportSource In AObjExportSettings.Items

			For Each objDestinationLibrary In objExportSource.DestinationLibraries
				AObjGrid.TextMatrix(intRowCount, 0) = objExportSource.LibraryURL
				AObjGrid.TextMatrix(intRowCount, 1) = objDestinationLibrary.DestinationLibraryURL

				Select Case strOption
					Case "Version"
						AObjGrid.TextMatrix(intRowCount, 2) = IIf(objDestinationLibrary.ExportAllVersions, "Export all versions", "Export latest version only")
					Case "Column"
						AObjGrid.TextMatrix(intRowCount, 2) = objDestinationLibrary.ColumnSetting.ToString()
				End Select
				intRowCount += 1
			Next
		Next

		AObjGrid.Redraw = VSFlex7U.RedrawSettings.flexRDDirect
		AObjGrid.AutoSize(0, AObjGrid.Cols - 1)
		AObjGrid.Refresh()

	End Sub

	''' <summary>
	''' Level 1 counts one row per source and destination pair. Level 2 also adds, for each
	''' location, its item count plus one. Level 3 adds three more per pair. One header row is added
	''' at the end. For example, a single pair with locations of 3 and 0 items gives 2, 7 or 10 rows
	''' for levels 1, 2 and 3.
	''' </summary>
	Friend Shared Function GetRowsRequired(ByVal AObjExportSettings As ExportSettings, _
		ByVal Level As Byte)

		Dim intRowsRequired As Integer
		intRowsRequired = 0

		' Corresponding to the Sources

		Dim objSource As LibrarySetting
		Dim objDestination As DestinationLibrary
		Dim objDestinationLocation As DestinationLocation

		For Each objSource In AObjExportSettings.Items
			For Each objDestination In objSource.DestinationLibraries
				intRowsRequired += 1
				If Level > 1 Then
					For Each objDestinationLocation In objDestination.Locations
						intRowsRequired += objDestinationLocation.Items.Count + 1
					Next
					If Level > 2 Then
						intRowsRequired += 3
					End If
				End If
			Next
		Next

		Return intRowsRequired + 1

	End Function

	''' <summary>
	''' Only the first FillData overload reads the flag. Its IncludeSettings branch checks it inside
	''' the loops, and both of its branches check it after loading.
	''' </summary>
	Friend Shared Sub CancelLoading()
		mblnCancelLoading = True
	End Sub

#End Region

	''' <summary>
	''' Fills the grid with settings, using StartIndex 1 and the number of sources as TotalCount.
	''' </summary>
	Private Sub mobjProcessStatusUpdater_ProcessStart(ByVal sender As Object, ByVal e As Pelvera.SharePoint.Browsing.ProcessStartEventArgs) Handles mobjProcessStatusUpdater.ProcessStart
		Dim objExportSetting As ExportSettings

		Try
			objExportSetting = InitializeTask(mstrTaskName)
			FillData(objExportSetting, mobjGrid, True, mobjProcessStatusUpdater, 1, objExportSetting.Items.Count)
			objExportSetting.Dispose()
		Catch ex As Exception
			ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType().ToString(), System.Reflection.MethodInfo.GetCurrentMethod().Name, Err.Erl, Err.Number, Err.Description)
			' On failure, the grid becomes the header plus one row carrying the error text in
			' column 0.
			mobjGrid.Rows = 2
			mobjGrid.TextMatrix(1, 0) = "The following error occurred while loading task settings: " & vbCrLf & vbCrLf & Err.Description
		End Try
		objExportSetting = Nothing
	End Sub

	''' <summary>
	''' Reads file settings for the named task from the same database path through ExportSettings.
	''' </summary>
	Public Function FileSettings(ByVal AStrTaskName As String) As FileSetting
		Return ExportSettings.FileSettings(mstrDatabasePath, AStrTaskName)
	End Function
End Class
