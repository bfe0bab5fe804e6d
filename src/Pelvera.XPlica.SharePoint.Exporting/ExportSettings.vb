' Holds the configuration of one task that exports files to SharePoint libraries, and moves it to
' and from a database through the AdoConnection and AdoRecordset wrappers. The public constructor
' loads an existing task by name through Initialize. It rebuilds a four-level tree of source
' libraries, destination libraries, destination locations and source items, together with
' per-destination column lists, the existing-file option and the schedule. Save writes that tree
' back, one table per level, numbering each row with a 1-based SNo in enumeration order alongside
' the SNo values of its parents. Initialize turns those numbers back into zero-based collection
' positions, so both sides depend on that numbering, while Clone builds a copy without touching
' the database.
Option Explicit On 


Imports Microsoft.SharePoint

Imports Pelvera.SharePoint.Browsing
Imports Pelvera.Application.Data

Imports DateAndTime = Microsoft.VisualBasic.DateAndTime

'Purpose       : Used to handle the export setting informations
'Created       : 31 Jan 2005

Public Class ExportSettings
 Implements ICloneable

#Region "Member Variables"

 ''' <summary>
 ''' Name of the task; every table row read or written by this class is keyed on it, and after
 ''' construction only SaveAs changes it.
 ''' </summary>
 Dim mstrTaskName As String
 Dim mstrDatabasePath As String
 ''' <summary>
 ''' Root of the loaded tree; Initialize creates it empty and fills it from the database, while the
 ''' private constructor leaves it Nothing until Clone assigns it.
 ''' </summary>
 Dim mobjLibrarySettings As LibrarySettings
 ''' <summary>
 ''' Existing-file option, stored as File Setting 0, 1 or 2 for leave as is, overwrite or new
 ''' version; it starts as leave as is.
 ''' </summary>
 Dim mobjExistingFileOption As FileSetting
 ''' <summary>
 ''' Kept in memory only: neither Save nor Initialize nor Clone reads or writes it.
 ''' </summary>
 Dim _runNow As Boolean
 ''' <summary>
 ''' Public field; Save and Initialize set its task name and type themselves before saving or
 ''' loading, so callers need not set them.
 ''' </summary>
 Public ScheduleSettings As ScheduleTaskSettings

#End Region

#Region "Properties"

 ''' <summary>
 ''' Read-only so that a rename goes through SaveAs, which writes the rows under the new name.
 ''' </summary>
 Public ReadOnly Property TaskName() As String
  Get
   Return mstrTaskName
  End Get
 End Property

 Public ReadOnly Property Items() As LibrarySettings
  Get
   Return mobjLibrarySettings
  End Get
 End Property

 ''' <summary>
 ''' Changing the path after construction redirects later Save calls but does not reload the
 ''' settings from the new database.
 ''' </summary>
 Public Property DatabasePath() As String
  Get
   Return mstrDatabasePath
  End Get
  Set(ByVal Value As String)
   mstrDatabasePath = Value
  End Set
 End Property

 Public ReadOnly Property FileSetting() As FileSetting
  Get
   Return mobjExistingFileOption
  End Get
 End Property

 Public Property RunNow() As Boolean
  Get
   Return _runNow
  End Get
  Set(ByVal Value As Boolean)
   _runNow = Value
  End Set
 End Property

#End Region

#Region "Constructor"

 ''' <summary>
 ''' Order matters here: ScheduleSettings and the default leave-as-is file option must exist before
 ''' Initialize runs. Initialize loads schedule values into the former and keeps the default when
 ''' the stored File Setting is not 0, 1 or 2. An empty task name yields empty Items and default
 ''' settings.
 ''' </summary>
 Public Sub New(ByVal AStrDataBase As String, ByVal AStrTaskName As String)
  mstrTaskName = AStrTaskName
  mstrDatabasePath = AStrDataBase
  ScheduleSettings = New ScheduleTaskSettings(mstrTaskName, TaskType.SharePoint)
  ScheduleSettings.ScheduleTaskDescription = "Export Task Wizard (To SharePoint Library)"
  mobjExistingFileOption = New FileSetting
  mobjExistingFileOption.SetAsLeaveAsIS()
  Initialize()
 End Sub

 ''' <summary>
 ''' Used only by Clone: it skips Initialize, so no database reads happen and Items stays Nothing
 ''' until the caller assigns it; the schedule starts with an empty task name.
 ''' </summary>
 Private Sub New(ByVal AStrDataBase As String)
  mstrDatabasePath = AStrDataBase
  ScheduleSettings = New ScheduleTaskSettings("", TaskType.SharePoint)
  ScheduleSettings.ScheduleTaskDescription = "Export Task Wizard (To SharePoint Library)"
  mobjExistingFileOption = New FileSetting
  mobjExistingFileOption.SetAsLeaveAsIS()
 End Sub

#End Region

#Region "Public methods"

 ''' <summary>
 ''' Deletes the task's source-list and file-setting rows, then rewrites tasks, file setting,
 ''' schedule and each level of the tree, parents before children, over one connection. Returns True
 ''' whenever it completes, and failures come out as exceptions. The connection is closed in Finally
 ''' even if a step throws.
 ''' </summary>
 Public Function Save() As Boolean
  Dim sSQLString As String, oAdoConnection As AdoConnection
  Try
   oAdoConnection = New AdoConnection(mstrDatabasePath)
   oAdoConnection.Open()
   'Delete old settings
   sSQLString = "Delete From LibrarySourceLists_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName)
   oAdoConnection.Execute(sSQLString)
   sSQLString = "Delete From ExportSources_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName)
   oAdoConnection.Execute(sSQLString)
   'Update Tasks
   UpdateTasks(oAdoConnection)
   'Update file exist setting value
   UpdateFileSettings(oAdoConnection)
   'Update schedule settings
   ScheduleSettings.ScheduleTaskName = mstrTaskName
   ' Name and type are set just before saving, so a rename made by SaveAs reaches the schedule as
   ' well.
   ScheduleSettings.ScheduleTaskType = TaskType.SharePoint
   ScheduleSettings.SaveScheduleSettings()
   'Update task file source items
   UpdateTaskSourceItems(oAdoConnection)
   'Update task destination library items
   UpdateTaskDestinationItems(oAdoConnection)
   'Update Task destination locations
   UpdateTaskDestinationLocations(oAdoConnection)
   'Update destination location items
   UpdateTaskLibraryItems(oAdoConnection)
   'Update task columns source items
   UpdateTaskColumnList(oAdoConnection)
  Finally
   oAdoConnection.Close()
   oAdoConnection = Nothing
  End Try
  Return True
 End Function

 ''' <summary>
 ''' Sets the new name before calling Save, so the object keeps the new name even if Save throws.
 ''' Save touches only rows under the new name, so the old task's rows stay in the database.
 ''' </summary>
 Public Function SaveAs(ByVal AStrNewTaskName As String) As Boolean
  mstrTaskName = AStrNewTaskName
  Try
   Return Save()
  Catch oException As Exception
   Throw oException
  End Try
 End Function

 ''' <summary>
 ''' Drops the file option and disposes the library tree; afterwards FileSetting and Items return
 ''' Nothing.
 ''' </summary>
 Public Sub Dispose()
  mobjExistingFileOption = Nothing
  mobjLibrarySettings.Dispose()
  mobjLibrarySettings = Nothing
 End Sub

#End Region

#Region "Private methods"

 ''' <summary>
 ''' Ensures the Tasks table has a row for this task: inserts one with Created On, name and type
 ''' when none exists, then stamps Last Modified.
 ''' </summary>
 Private Sub UpdateTasks(ByVal AadoConnection As Object)
  Dim oRecordset As AdoRecordset, dtLocalTime As Date
  ' Captured once, so a newly inserted row gets identical Created On and Last Modified values.
  dtLocalTime = Now
  Try
   ' The connection arrives as Object and is cast here; anything other than an AdoConnection fails
   ' at this cast.
   oRecordset = New AdoRecordset(CType(AadoConnection, AdoConnection))
   oRecordset.Open("Select * from Tasks where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName))
   ' EOF right after Open means no row matched the task name, so the task is new.
   If oRecordset.EOF = True Then
    oRecordset.AddNew()
    oRecordset.Fields("Created On") = dtLocalTime
    oRecordset.Fields("Task Name") = mstrTaskName
    oRecordset.Fields("Task Type") = TaskType.SharePoint
   End If
   oRecordset.Fields("Last Modified") = dtLocalTime
   oRecordset.Update()
   oRecordset.Close()
   oRecordset = Nothing
  Catch oAdoRecordsetException As AdoRecordsetException
   Throw oAdoRecordsetException
  Catch oAdoFieldException As AdoFieldException
   Throw oAdoFieldException
  Catch oException As Exception
   Throw oException
  Finally
   If Not IsNothing(oRecordset) Then
    If oRecordset.IsRecordsetStateOpened() = True Then
     oRecordset.Close()
    End If
   End If
   oRecordset = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Rebuilds the settings from the database, reading each child level only after its parents exist.
 ''' Every child row finds its parent by subtracting 1 from the stored Source, Destination or
 ''' DestinationLocation SNo. This relies on Save writing SNo values 1, 2, 3 in collection order and
 ''' on the ORDER BY clauses adding parents first. For example, a location row with Source SNo 2 and
 ''' Destination SNo 1 is attached to Items.Item(1).DestinationLibraries.Item(0).
 ''' </summary>
 Private Sub Initialize()
  Dim oAdoConnection As AdoConnection, oADORecordset As AdoRecordset
  Dim oLibrarySetting As LibrarySetting, oDestinationLibrary As DestinationLibrary
  Dim oDestinationLocation As DestinationLocation, oFileSourceItem As LibraryItem
  mobjLibrarySettings = New LibrarySettings

  'If no task information then return
  If mstrTaskName = "" Then Return

  Try
   oAdoConnection = New AdoConnection(mstrDatabasePath)
   oAdoConnection.Open()
   oADORecordset = New AdoRecordset(oAdoConnection)
   oADORecordset.Open("Select * from ExportSources_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName))
   ' Reads the current row of the task's file-setting record; a value outside 0 to 2 leaves the
   ' default set by the constructor.
   Select Case oADORecordset.Fields("File Setting")
    Case 0
     FileSetting.SetAsLeaveAsIS()
    Case 1
     FileSetting.SetAsOverwite()
    Case 2
     ' New-version mode also restores the same-user action as an enum and the different-user flag,
     ' which is true only when the stored value is 1.
     FileSetting.SetAsNewVersion(CType(oADORecordset.Fields("Same User Setting"), Pelvera.XPlica.SharePoint.Exporting.FileSetting.CheckedOutBySameUserSetting), oADORecordset.Fields("Different User Setting") = 1)
   End Select
   oADORecordset.Close()
   'Fill file source items from database
   oADORecordset.Open("Select * from LibrarySourceLists_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName) & " Order By [SNo]")
   While oADORecordset.EOF = False
    ' The returned setting keeps its stored SNo as Index; rows come ordered by SNo, so list
    ' position and SNo - 1 agree.
    mobjLibrarySettings.Add(oADORecordset.Fields("Library URL").ToString()).Index = CType(oADORecordset.Fields("SNo"), Integer)
    oADORecordset.MoveNext()
   End While
   oADORecordset.Close()
   'Get schedule values from database
   ScheduleSettings.ScheduleTaskName = mstrTaskName
   ScheduleSettings.ScheduleTaskType = TaskType.SharePoint
   ' Schedule values are looked up by the name and type set on the two lines before.
   ScheduleSettings.LoadScheduleSettings()
   'Fill destination library items from database
   oADORecordset.Open("Select * from LibraryDestinationLists_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName) & " Order By [Source SNo], [SNo]")
   While oADORecordset.EOF = False
    ' Rows are sorted by Source SNo then SNo, so each destination is appended to its source in
    ' stored order.
    oLibrarySetting = mobjLibrarySettings.Item(CType(oADORecordset.Fields("Source SNo"), Integer) - 1)
    oDestinationLibrary = oLibrarySetting.DestinationLibraries.Add(oADORecordset.Fields("Destination URL"))
    oDestinationLibrary.Index = CType(oADORecordset.Fields("SNo"), Integer)
    ' Version Setting 1 means export all versions; any other value means not.
    oDestinationLibrary.ExportAllVersions = oADORecordset.Fields("Version Setting") = 1
    ' Column Setting 0, 1 and 2 mirror the encoding written by UpdateTaskDestinationItems: no
    ' columns, all columns, specified columns.
    Select Case oADORecordset.Fields("Column Setting")
     Case 0
      oDestinationLibrary.ColumnSetting.SetNotToExportColumns()
     Case 1
      oDestinationLibrary.ColumnSetting.SetToExportAllColumns()
     Case 2
      oDestinationLibrary.ColumnSetting.SetToExportSepcifiedColumns()
    End Select
    oDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedBy = CType(oADORecordset.Fields("Synchronize Created By"), Boolean)
    oDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedBy = CType(oADORecordset.Fields("Synchronize Last Modified By"), Boolean)
    oDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedDate = CType(oADORecordset.Fields("Synchronize Created Date"), Boolean)
    oDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedDate = CType(oADORecordset.Fields("Synchronize Last Modified Date"), Boolean)
    oDestinationLibrary.ColumnSetting.EnableSynchronizeComments = CType(oADORecordset.Fields("Synchronize Comments"), Boolean)
    oDestinationLibrary.ColumnSetting.UserNameFailureCase = CType(oADORecordset.Fields("User Name Failure Case"), Pelvera.XPlica.SharePoint.Exporting.ColumnSetting.UserNameFailureCaseOption)
    oADORecordset.MoveNext()
   End While
   oADORecordset.Close()
   ' Column rows carry no SNo of their own, and the query has no ORDER BY, so columns are added in
   ' whatever order the query returns them.
   oADORecordset.Open("Select * from MetadataColumns_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName))
   While oADORecordset.EOF = False
    oLibrarySetting = mobjLibrarySettings.Item(CType(oADORecordset.Fields("Source SNo"), Integer) - 1)
    oDestinationLibrary = oLibrarySetting.DestinationLibraries.Item(CType(oADORecordset.Fields("Destination SNo"), Integer) - 1)
    ' Columns are loaded whatever the destination's Column Setting, but UpdateTaskColumnList
    ' writes them only for the specified-columns mode.
    oDestinationLibrary.ColumnSetting.ColumnList.Add(oADORecordset.Fields("Column Internal Name"), oADORecordset.Fields("Column Display Name"))
    oADORecordset.MoveNext()
   End While
   oADORecordset.Close()
   'Fill destination locations from database
   oADORecordset.Open("Select * from LibraryDestinationLocationLists_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName) & " Order by [Source SNo], [Destination SNo], [SNo]")
   While oADORecordset.EOF = False
    oLibrarySetting = mobjLibrarySettings.Item(CType(oADORecordset.Fields("Source SNo"), Integer) - 1)
    oDestinationLibrary = oLibrarySetting.DestinationLibraries.Item(CType(oADORecordset.Fields("Destination SNo"), Integer) - 1)
    oDestinationLocation = oDestinationLibrary.Locations.Add(oADORecordset.Fields("Destination Location"))
    oDestinationLocation.Index = CType(oADORecordset.Fields("SNo"), Integer)
    oADORecordset.MoveNext()
   End While
   oADORecordset.Close()
   'Fill destination items from database
   oADORecordset.Open("Select * from LibraryListItems_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(mstrTaskName) & " Order by [Source SNo], [Destination SNo], [DestinationLocation SNo], [SNo]")
   While oADORecordset.EOF = False
    oLibrarySetting = mobjLibrarySettings.Item(CType(oADORecordset.Fields("Source SNo"), Integer) - 1)
    oDestinationLibrary = oLibrarySetting.DestinationLibraries.Item(CType(oADORecordset.Fields("Destination SNo"), Integer) - 1)
    ' Items sit four levels deep; each row names its source, destination library and location
    ' positions, all converted from 1-based SNo to a zero-based index.
    oDestinationLocation = oDestinationLibrary.Locations.Item(CType(oADORecordset.Fields("DestinationLocation SNo"), Integer) - 1)
    oFileSourceItem = oDestinationLocation.Items.Add(CType(oADORecordset.Fields("Source Path"), String))
    oFileSourceItem.Index = CType(oADORecordset.Fields("SNo"), Integer)
    oADORecordset.MoveNext()
   End While
   oADORecordset.Close()
  Finally
   ' Cleanup runs even when a lookup fails part way, closing the recordset and connection whatever
   ' state the load reached; the tree keeps whatever was added before the failure.
   If Not IsNothing(oADORecordset) Then
    If oADORecordset.IsRecordsetStateOpened() = True Then
     oADORecordset.Close()
    End If
   End If
   oADORecordset = Nothing
   If Not IsNothing(oAdoConnection) Then
    If oAdoConnection.IsConnectionStateOpened Then
     oAdoConnection.Close()
    End If
   End If
   oAdoConnection = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Writes one LibrarySourceLists row per source library. SNo is a fresh counter from 1 in
 ''' enumeration order rather than the setting's Index, which is what lets Initialize use SNo - 1 as
 ''' a list position.
 ''' </summary>
 Private Sub UpdateTaskSourceItems(ByVal AadoConnection As Object)
  Dim iSourceItemCount As Integer, oAdoRecordset As AdoRecordset, oLibrarySetting As LibrarySetting
  Try
   oAdoRecordset = New AdoRecordset(CType(AadoConnection, AdoConnection))
   ' The always-false filter opens an empty recordset whose columns match the table, so AddNew can
   ' insert without loading existing rows.
   oAdoRecordset.Open("Select * from LibrarySourceLists_ToSharePoint where 1=2")
   iSourceItemCount = 0
   For Each oLibrarySetting In mobjLibrarySettings
    iSourceItemCount += 1
    oAdoRecordset.AddNew()
    oAdoRecordset.Fields("Task Name") = mstrTaskName
    oAdoRecordset.Fields("Sno") = iSourceItemCount
    oAdoRecordset.Fields("Library URL") = oLibrarySetting.LibraryURL
    oAdoRecordset.Update()
   Next
  Finally
   If Not IsNothing(oAdoRecordset) Then
    If oAdoRecordset.IsRecordsetStateOpened() = True Then
     oAdoRecordset.Close()
    End If
   End If
   oAdoRecordset = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Writes one row per destination library, keyed by Source Sno and a per-source Sno that restarts
 ''' at 1 for each source library. With two sources holding two and one destinations, the rows get
 ''' (1,1), (1,2) and (2,1).
 ''' </summary>
 Private Sub UpdateTaskDestinationItems(ByVal AadoConnection As Object)
  Dim iSNo As Integer, oLibrarySetting As LibrarySetting
  Dim iSourceSNo As Integer, oDestinationLibrary As DestinationLibrary
  Dim oAdoRecordset As AdoRecordset
  Try
   oAdoRecordset = New AdoRecordset(CType(AadoConnection, AdoConnection))
   oAdoRecordset.Open("Select * from LibraryDestinationLists_ToSharePoint where 1=2")
   iSourceSNo = 0
   For Each oLibrarySetting In mobjLibrarySettings
    iSourceSNo += 1
    iSNo = 0
    For Each oDestinationLibrary In oLibrarySetting.DestinationLibraries
     iSNo += 1
     oAdoRecordset.AddNew()
     oAdoRecordset.Fields("Task Name") = mstrTaskName
     oAdoRecordset.Fields("Source Sno") = iSourceSNo
     oAdoRecordset.Fields("Sno") = iSNo
     oAdoRecordset.Fields("Destination URL") = oDestinationLibrary.DestinationLibraryURL
     oAdoRecordset.Fields("Version Setting") = IIf(oDestinationLibrary.ExportAllVersions = True, 1, 0)
     ' Encodes the column mode: 0 when columns are not exported, otherwise 1 for all columns and 2
     ' for specified ones, matching Initialize's Select Case.
     oAdoRecordset.Fields("Column Setting") = IIf(oDestinationLibrary.ColumnSetting.CanExportColumns = False, 0, IIf(oDestinationLibrary.ColumnSetting.IsExportAllColumns = True, 1, 2))
     oAdoRecordset.Fields("Synchronize Created By") = oDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedBy
     oAdoRecordset.Fields("Synchronize Last Modified By") = oDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedBy
     oAdoRecordset.Fields("Synchronize Created Date") = oDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedDate
     oAdoRecordset.Fields("Synchronize Last Modified Date") = oDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedDate
     oAdoRecordset.Fields("Synchronize Comments") = oDestinationLibrary.ColumnSetting.EnableSynchronizeComments
     oAdoRecordset.Fields("User Name Failure Case") = oDestinationLibrary.ColumnSetting.UserNameFailureCase
     oAdoRecordset.Update()
    Next
   Next
  Finally
   If Not IsNothing(oAdoRecordset) Then
    If oAdoRecordset.IsRecordsetStateOpened() = True Then
     oAdoRecordset.Close()
    End If
   End If
   oAdoRecordset = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Writes destination locations keyed by source, destination and a location Sno. Each counter
 ''' restarts under its parent exactly as the earlier levels were numbered, so the parent keys match
 ''' the rows written by UpdateTaskDestinationItems.
 ''' </summary>
 Private Sub UpdateTaskDestinationLocations(ByVal AadoConnection As Object)
  Dim iSNo As Integer, oLibrarySetting As LibrarySetting
  Dim iSourceSNo As Integer, oDestinationLibrary As DestinationLibrary
  Dim iDestinationSNo As Integer, oAdoRecordset As AdoRecordset, oDestinationLocation As DestinationLocation
  Try
   oAdoRecordset = New AdoRecordset(CType(AadoConnection, AdoConnection))
   oAdoRecordset.Open("Select * from LibraryDestinationLocationLists_ToSharePoint where 1=2")
   iSourceSNo = 0
   For Each oLibrarySetting In mobjLibrarySettings
    iSourceSNo += 1
    iDestinationSNo = 0
    For Each oDestinationLibrary In oLibrarySetting.DestinationLibraries
     iDestinationSNo += 1
     iSNo = 0
     For Each oDestinationLocation In oDestinationLibrary.Locations
      iSNo += 1
      oAdoRecordset.AddNew()
      oAdoRecordset.Fields("Task Name") = mstrTaskName
      oAdoRecordset.Fields("SNo") = iSNo
      oAdoRecordset.Fields("Source Sno") = iSourceSNo
      oAdoRecordset.Fields("Destination Sno") = iDestinationSNo
      oAdoRecordset.Fields("Destination Location") = oDestinationLocation.DestinationLocationURL
      oAdoRecordset.Update()
     Next
    Next
   Next
  Finally
   If Not IsNothing(oAdoRecordset) Then
    If oAdoRecordset.IsRecordsetStateOpened() = True Then
     oAdoRecordset.Close()
    End If
   End If
   oAdoRecordset = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Writes every source item under its location, with four counters running in step with the nested
 ''' loops. For example, the second item of the first location of the third destination of source 1
 ''' is stored as Source Sno 1, Destination Sno 3, DestinationLocation Sno 1, SNo 2.
 ''' </summary>
 Private Sub UpdateTaskLibraryItems(ByVal AadoConnection As Object)
  Dim iFileSNo As Integer, oFileSourceItem As LibraryItem
  Dim oLibrarySetting As LibrarySetting, oDestinationLibrary As DestinationLibrary
  Dim iSourceSNo As Integer, oDestinationLocation As DestinationLocation
  Dim iDestinationSNo As Integer, oAdoRecordset As AdoRecordset
  Dim iFolderSNo As Integer
  Try
   oAdoRecordset = New AdoRecordset(CType(AadoConnection, AdoConnection))
   oAdoRecordset.Open("Select * from LibraryListItems_ToSharePoint where 1=2")
   iSourceSNo = 0
   For Each oLibrarySetting In mobjLibrarySettings
    iSourceSNo += 1
    iDestinationSNo = 0
    For Each oDestinationLibrary In oLibrarySetting.DestinationLibraries
     iDestinationSNo += 1
     iFolderSNo = 0
     For Each oDestinationLocation In oDestinationLibrary.Locations
      iFolderSNo += 1
      iFileSNo = 0
      For Each oFileSourceItem In oDestinationLocation.Items
       iFileSNo += 1
       oAdoRecordset.AddNew()
       oAdoRecordset.Fields("Task Name") = mstrTaskName
       oAdoRecordset.Fields("SNo") = iFileSNo
       oAdoRecordset.Fields("Source Sno") = iSourceSNo
       oAdoRecordset.Fields("Destination Sno") = iDestinationSNo
       oAdoRecordset.Fields("DestinationLocation Sno") = iFolderSNo
       oAdoRecordset.Fields("Source Path") = oFileSourceItem.Source
       oAdoRecordset.Update()
      Next
     Next
    Next
   Next
  Finally
   If Not IsNothing(oAdoRecordset) Then
    If oAdoRecordset.IsRecordsetStateOpened() = True Then
     oAdoRecordset.Close()
    End If
   End If
   oAdoRecordset = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Stores the chosen columns of each destination, but only for destinations in specified-columns
 ''' mode; columns held under other modes are not saved, so they are absent after the next load.
 ''' </summary>
 Private Sub UpdateTaskColumnList(ByVal AadoConnection As Object)
  Dim oLibrarySetting As LibrarySetting
  Dim iSourceSNo As Integer, oDestinationLibrary As DestinationLibrary
  Dim oColumn As Column, oAdoRecordset As AdoRecordset
  Dim iDestinationSNo As Integer
  Try
   oAdoRecordset = New AdoRecordset(CType(AadoConnection, AdoConnection))
   oAdoRecordset.Open("Select * from MetadataColumns_ToSharePoint where 1=2")
   iSourceSNo = 0
   For Each oLibrarySetting In mobjLibrarySettings
    iSourceSNo += 1
    iDestinationSNo = 0
    For Each oDestinationLibrary In oLibrarySetting.DestinationLibraries
     iDestinationSNo += 1
     If oDestinationLibrary.ColumnSetting.IsExportSpecificColumns = True Then
      For Each oColumn In oDestinationLibrary.ColumnSetting.ColumnList
       oAdoRecordset.AddNew()
       oAdoRecordset.Fields("Task Name") = mstrTaskName
       oAdoRecordset.Fields("Source Sno") = iSourceSNo
       oAdoRecordset.Fields("Destination Sno") = iDestinationSNo
       oAdoRecordset.Fields("Column Internal Name") = oColumn.InternalName
       oAdoRecordset.Fields("Column Display Name") = oColumn.DisplayName
       oAdoRecordset.Update()
      Next
     End If
    Next
   Next
  Finally
   If Not IsNothing(oAdoRecordset) Then
    If oAdoRecordset.IsRecordsetStateOpened() = True Then
     oAdoRecordset.Close()
    End If
   End If
   oAdoRecordset = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Writes the task's single file-setting row, which Save's earlier delete has cleared.
 ''' </summary>
 Private Sub UpdateFileSettings(ByVal AadoConnection As Object)
  Dim oAdoRecordset As AdoRecordset
  Try
   oAdoRecordset = New AdoRecordset(CType(AadoConnection, AdoConnection))
   oAdoRecordset.Open("Select * from ExportSources_ToSharePoint where 1=2")
   oAdoRecordset.AddNew()
   oAdoRecordset.Fields("Task Name") = mstrTaskName
   ' Encoded as 0 for leave as is, 1 for overwrite and 2 otherwise, the same codes Initialize and
   ' FileSettings decode.
   oAdoRecordset.Fields("File Setting") = IIf(FileSetting.IsLeaveAsIs = True, 0, IIf(FileSetting.IsOverwrite = True, 1, 2))
   If Me.FileSetting.IsNewVersion = True Then
    oAdoRecordset.Fields("Same User Setting") = Me.FileSetting.SameUserAction
    oAdoRecordset.Fields("Different User Setting") = Me.FileSetting.DifferentUserAction
   Else
    ' The user actions only matter in new-version mode, so other modes store 0 for both.
    oAdoRecordset.Fields("Same User Setting") = 0
    oAdoRecordset.Fields("Different User Setting") = 0
   End If
   oAdoRecordset.Update()
  Finally
   If Not IsNothing(oAdoRecordset) Then
    If oAdoRecordset.IsRecordsetStateOpened() = True Then
     oAdoRecordset.Close()
    End If
   End If
   oAdoRecordset = Nothing
  End Try
 End Sub

 ''' <summary>
 ''' Reads just the existing-file option of a named task over its own connection, without building
 ''' an ExportSettings. Returns Nothing for an empty name, and for a File Setting outside 0 to 2
 ''' returns a new FileSetting left in its default state.
 ''' </summary>
 Public Shared Function FileSettings(ByVal DataBasePath As String, ByVal TaskName As String) As FileSetting
  Dim oAdoConnection As AdoConnection, oAdoRecordset As AdoRecordset, oFileSetting As FileSetting
  'If no task information then return
  If TaskName = "" Then Return Nothing
  Try
   oAdoConnection = New AdoConnection(DataBasePath)
   oAdoConnection.Open()
   oAdoRecordset = New AdoRecordset(oAdoConnection)
   oAdoRecordset.Open("Select * from ExportSources_ToSharePoint Where [Task Name]=" & Pelvera.Application.Text.Quotes(TaskName))

   oFileSetting = New FileSetting
   Select Case oAdoRecordset.Fields("File Setting")
    Case 0
     oFileSetting.SetAsLeaveAsIS()
    Case 1
     oFileSetting.SetAsOverwite()
    Case 2
     oFileSetting.SetAsNewVersion(CType(oAdoRecordset.Fields("Same User Setting"), Pelvera.XPlica.SharePoint.Exporting.FileSetting.CheckedOutBySameUserSetting), oAdoRecordset.Fields("Different User Setting") = 1)
   End Select
  Finally
   If Not IsNothing(oAdoRecordset) Then
    If oAdoRecordset.IsRecordsetStateOpened() = True Then
     oAdoRecordset.Close()
    End If
   End If
   If Not IsNothing(oAdoConnection) Then
    If oAdoConnection.IsConnectionStateOpened Then
     oAdoConnection.Close()
    End If
   End If
   oAdoRecordset = Nothing
   oAdoConnection = Nothing
  End Try
  Return oFileSetting
 End Function

#End Region

#Region " Interface "

 ''' <summary>
 ''' Copies through the private constructor, so no database reads happen. The task name and file
 ''' option are carried over, and the library tree comes from LibrarySettings.Clone. The copy's
 ''' ScheduleSettings is a fresh object with an empty name until Save sets it, and RunNow is not
 ''' copied.
 ''' </summary>
 Public Function Clone() As Object Implements System.ICloneable.Clone
  Dim oExportSettings As ExportSettings
  oExportSettings = New ExportSettings(DatabasePath)
  oExportSettings.mstrTaskName = TaskName
  oExportSettings.mobjExistingFileOption = FileSetting
  oExportSettings.mobjLibrarySettings = CType(Items.Clone(), LibrarySettings)
  Return oExportSettings
 End Function

#End Region

End Class
