' Runs an export that copies configured files and folders from SharePoint source libraries into
' destination libraries through the server object model, reporting progress and writing an
' activity log. BeginExport walks the source libraries, then each destination library, then each
' destination location and its configured items. It opens a source and a destination connection
' and keeps the current library, destination and location in member fields, which nested methods
' read instead of taking them as parameters. Each item resolves to a file or folder: folders
' recurse through ExportFolder, and files go through PrepareForFileExport, an optional zero-byte
' placeholder, optional version history and UploadDocument with mapped metadata. Shared flags for
' errors, cancellation and the evaluation limit are checked at every level. Progress reaches
' listeners through OnChange, which carries one CurrentStatus object.
Option Strict Off

Imports Microsoft.SharePoint
Imports Microsoft.SharePoint.WebControls
Imports Microsoft.SharePoint.Utilities
Imports Microsoft.SharePoint.Administration
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.Application.Logging
Imports Pelvera.XPlica.SharePoint.Common
Imports Pelvera.SharePoint.Browsing
Imports Pelvera.SharePoint.Administration
Imports Pelvera.XPlica.Common.Exporting

''' <summary>
''' Also serves as the IMetadataTracker handed to each MetadataColumnList it creates; the four
''' write-only properties and TrackMetadata near the end implement that contract.
''' </summary>
Public Class ExportController
    Implements IMetadataTracker

    ''' <summary>
    ''' Raised with the CurrentStatus object created by BeginExport, so handlers see live values
    ''' that later calls keep changing; SetCurrentProcess, AddCurrentCompleted and the item loops
    ''' all raise it.
    ''' </summary>
    Public Event OnChange(ByVal CS As CurrentStatus)

    ''' <summary>
    ''' Set by the constructor; its Items, FileSetting and per-library settings drive every stage of
    ''' the export.
    ''' </summary>
    Private mobjExportSettings As ExportSettings
    ''' <summary>
    ''' These cursor fields, together with mobjDestinationLibrary and mobjDestinationLocation, are
    ''' the For Each loop variables of the enumeration methods, so nested methods read the current
    ''' library, destination and location from them.
    ''' </summary>
    Private mobjLibrarySetting As LibrarySetting
    Dim mobjDestinationLibrary As DestinationLibrary
    Dim mobjDestinationLocation As DestinationLocation
    Private mobjItem As LibraryItem

    ''' <summary>
    ''' Source and destination lists of the pair being processed; each is set right after its
    ''' connection opens and is read by the item, file and metadata code.
    ''' </summary>
    Private mSPListSrc, mSPListDest As SPList

    ''' <summary>
    ''' Two separate connections; the destination one is also driven through SourceUrl,
    ''' OpenSourceConnection and SourceList, so the same API opens either side.
    ''' </summary>
    Private mobjSrcLibCn, mobjDestLibCn As LibraryExportController
    ''' <summary>
    ''' Rebuilt by CollectSourceLibraryColumns for each destination library that exports columns;
    ''' ExportFile and ExportFileVersions load file properties into it and UploadDocument reads
    ''' column values from it.
    ''' </summary>
    Private mobjmetadataTable As LibraryMetadataTable

    ''' <summary>
    ''' Last values written through the IMetadataTracker properties, read together by TrackMetadata.
    ''' </summary>
    Private mstrActionName As String
    Private mintActionResult As Integer
    Private mstrColumnName As String
    Private mstrMetadataRemarks As String

    ''' <summary>
    ''' Run-wide flags checked at each enumeration level; the evaluation flag comes from
    ''' EvalRestrictor, and the error flag is saved and cleared around each destination and
    ''' location, then merged back.
    ''' </summary>
    Private mblnIsEvalLimitReached As Boolean
    Private mblnHasErrors As Boolean

    ''' <summary>
    ''' Status texts written for destinations that were skipped or stopped by cancellation or by the
    ''' evaluation limit.
    ''' </summary>
    Private Const CstrEvalLimitReached As String = "Eval limit reached"
    Private Const CstrUserCancelledExport As String = "Export was cancelled by user"
    Private Const CstrTerminatedAbnormally As String = "Terminated abnormally"

    Private mblnIsCancelled As Boolean
    ''' <summary>
    ''' Read only at loop and file boundaries, so setting it lets an upload that is already running
    ''' finish before work stops.
    ''' </summary>
    Public Property IsCancelled() As Boolean
        Get
            Return mblnIsCancelled
        End Get
        Set(ByVal value As Boolean)
            mblnIsCancelled = value
            ' Empty strings, unlike Nothing, clear the displayed source and destination; this
            ' relies on mCurrentStatus, which BeginExport creates.
            If value = True Then
                SetCurrentProcess("Please wait...", "", "")
            End If
        End Set
    End Property

    Private mobjActivityLogWriter As ActivityLog

    Private mCurrentStatus As CurrentStatus
    Private mobjDocumentUploader As DocumentUploader

    ''' <summary>
    ''' The activity writer's own LogInfo; the enumeration sets its indexes and item paths before
    ''' each writer call, and ExportFile reads the destination path back from it.
    ''' </summary>
    Dim LogInfo As LogInfo
    ''' <summary>
    ''' Set per destination library in EnumerateDestination; bCreateZeroByteFileUsingSOM chooses
    ''' whether ExportFile creates the placeholder through SPFileCollection.Add or through
    ''' DocumentUploader.
    ''' </summary>
    Private bSiteLibrary As Boolean
    Private bCreateZeroByteFileUsingSOM As Boolean

    ''' <summary>
    ''' Prepares the activity log, and the uploader with the process's default credentials. The
    ''' numeric labels in this and other methods are what Err.Erl reports to the error log when a
    ''' step fails. A failure here is only logged, which leaves the later members Nothing.
    ''' </summary>
    Public Sub New(ByVal objExportSettings As ExportSettings, ByVal ActivityLogFilePath As String, ByVal ActivityLogBaseFile As String)
        Try
10:             mobjExportSettings = objExportSettings

20:             mobjActivityLogWriter = New ActivityLog(ActivityLogFilePath, ActivityLogBaseFile)

30:             LogInfo = mobjActivityLogWriter.LogInfo

40:             mobjDocumentUploader = New DocumentUploader()

50:             mobjDocumentUploader.Credentials = System.Net.CredentialCache.DefaultCredentials

            mblnIsEvalLimitReached = False
            mblnHasErrors = False
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole export once and returns one outcome. When it returns, the activity writer and
    ''' uploader have been disposed and set to Nothing, so the instance is not set up for a second
    ''' run.
    ''' </summary>
    Public Function BeginExport() As RunTaskResult
        Try
            mCurrentStatus = New CurrentStatus
            ' Listeners first receive a freshly created status, before the totals are filled in.
            RaiseEvent OnChange(mCurrentStatus)

10:             mCurrentStatus.msngOverallTotal = GetItemsAddedCount()

20:             mobjSrcLibCn = New LibraryExportController(ErrorLogger.ActiveErrorLogWriter)
30:             mobjDestLibCn = New LibraryExportController(ErrorLogger.ActiveErrorLogWriter)

            ' Overall progress counts configured items: AddCurrentCompleted adds the fraction of
            ' the current item that is done, so the value rises from 0 toward the total from
            ' GetItemsAddedCount.
            mCurrentStatus.msngOverallCompleted = 0

            ' Calls SetStatus(Nothing) for every source and destination pair before any work
            ' starts, with the log indexes pointing at that pair.
            For Each mobjLibrarySetting In mobjExportSettings.Items
                LogInfo.SourceLibraryIndex = mobjLibrarySetting.Index
                For Each mobjDestinationLibrary In mobjLibrarySetting.DestinationLibraries
                    LogInfo.DestinationLibraryIndex = mobjDestinationLibrary.Index
                    mobjActivityLogWriter.SetStatus(Nothing)
                Next
            Next

40:             EnumerateSource()
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try

        ' Runs after the enumeration whether or not it raised, because the first Try ends before
        ' this block.
        Try
50:             If IsNothing(mobjActivityLogWriter) = False Then
                mobjActivityLogWriter.Dispose()
            End If
            mobjActivityLogWriter = Nothing

            If IsNothing(mobjDocumentUploader) = False Then
                mobjDocumentUploader.Dispose()
            End If
            mobjDocumentUploader = Nothing

        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try

        ' Precedence is Failed, then EvalLimitReached, then Cancelled, then Success; a cancelled
        ' run that also had an error reports Failed.
        If mblnHasErrors = True Then
            Return RunTaskResult.Failed
        Else
            If mblnIsEvalLimitReached = True Then
                Return RunTaskResult.EvalLimitReached
            Else
                If mblnIsCancelled = True Then
                    Return RunTaskResult.Cancelled
                End If
            End If
        End If

        Return RunTaskResult.Success

    End Function

    ''' <summary>
    ''' Sums the configured items of every destination location and counts a folder item once,
    ''' however many files it holds; two locations with 3 and 2 items give 5. The loops use the
    ''' member cursor fields as variables, so those fields are left on the last entries visited.
    ''' </summary>
    Public Function GetItemsAddedCount() As Int64
        Dim sngItemCount As Int64 = 0

        For Each mobjLibrarySetting In mobjExportSettings.Items
            For Each mobjDestinationLibrary In mobjLibrarySetting.DestinationLibraries
                For Each mobjDestinationLocation In mobjDestinationLibrary.Locations
                    sngItemCount = sngItemCount + mobjDestinationLocation.Items.Count
                Next
            Next
        Next

        Return sngItemCount
    End Function

    ''' <summary>
    ''' Top level of the enumeration: for each source library it opens the source connection and
    ''' calls EnumerateDestination while mSPListSrc stays open. Once the evaluation limit or
    ''' cancellation is set, the remaining libraries are not opened, and each of their destinations
    ''' gets the matching status text.
    ''' </summary>
    Public Sub EnumerateSource()
        Try
            Dim strErrDesc As String
            Dim ItemsSetting As LibrarySettings
            ItemsSetting = mobjExportSettings.Items

            For Each mobjLibrarySetting In ItemsSetting
                LogInfo.SourceLibraryIndex = mobjLibrarySetting.Index

                ' IIf picks the cancellation text when both flags are set.
                If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then
                    For Each mobjDestinationLibrary In mobjLibrarySetting.DestinationLibraries
                        LogInfo.DestinationLibraryIndex = mobjDestinationLibrary.Index
                        mobjActivityLogWriter.SetStatus(IIf(mblnIsCancelled = True, CstrUserCancelledExport, CstrEvalLimitReached))
                    Next
                Else
                    SetCurrentProcess("Preparing to export ...", mobjLibrarySetting.LibraryURL)
                    mobjSrcLibCn.SourceUrl = mobjLibrarySetting.LibraryURL
                    Try
10:                         mobjSrcLibCn.OpenSourceConnection()

                        mSPListSrc = mobjSrcLibCn.SourceList
                        ' Runs only after the source list is available; the remark records whether
                        ' the source keeps versions.
                        mobjActivityLogWriter.SetSourceRemarks("Versioning " & IIf(mobjSrcLibCn.SourceList.EnableVersioning = True, "ENABLED", "DISABLED"))

                        mobjDestinationLibrary = Nothing
30:                         EnumerateDestination()

40:                         mobjSrcLibCn.CloseSourceConnection()
                    Catch objException As Exception
                        strErrDesc = Err.Description
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, strErrDesc)

                        ' A failure anywhere in this block, including opening the connection, is
                        ' recorded against every destination of the library and marks the run as
                        ' failed.
                        For Each mobjDestinationLibrary In mobjLibrarySetting.DestinationLibraries
                            LogInfo.DestinationLibraryIndex = mobjDestinationLibrary.Index
                            mobjActivityLogWriter.SetDestinationRemarks("")
                            mobjActivityLogWriter.AddNonFileError("An error occurred while connecting to source library", strErrDesc)
                        Next

                        mobjActivityLogWriter.SetSourceRemarks("The following error occurred while connecting to source library: " & strErrDesc)

                        mblnHasErrors = True
                    End Try

                End If
            Next

            ItemsSetting = Nothing
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' For each destination library of the current source, opens the destination, collects the
    ''' matching metadata columns, exports every location and writes a status for that destination.
    ''' </summary>
    Private Sub EnumerateDestination()
        Dim DestinationLibs As DestinationLibraryCollection
        Try
            Dim keptErrors As Boolean
            DestinationLibs = mobjLibrarySetting.DestinationLibraries

            For Each mobjDestinationLibrary In DestinationLibs
                LogInfo.DestinationLibraryIndex = mobjDestinationLibrary.Index

                If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then
                    mobjActivityLogWriter.SetStatus(IIf(mblnIsCancelled = True, CstrUserCancelledExport, CstrEvalLimitReached))
                Else
                    SetCurrentProcess("Preparing to export ...", , mobjDestinationLibrary.DestinationLibraryURL)
                    mobjDestLibCn.SourceUrl = mobjDestinationLibrary.DestinationLibraryURL

                    Try
                        ' The outer error flag is saved and cleared so that the status written for
                        ' this destination reflects only its own failures. With an earlier failure
                        ' and a clean destination, the status reads Completed successfully and the
                        ' flag is then restored to True.
                        keptErrors = mblnHasErrors
                        mblnHasErrors = False

                        ' bSiteLibrary is False only on a portal server where the portal
                        ' membership test matches the destination URL; the placeholder goes
                        ' through the object model for site libraries, or when ServerRegistry
                        ' reports full control.
                        bSiteLibrary = Not (VirtualServer.IsPortalServer AndAlso PortalSite.IsPortalMember(mobjDestinationLibrary.DestinationLibraryURL))
                        bCreateZeroByteFileUsingSOM = (bSiteLibrary OrElse ServerRegistry.DoesUserHaveFullControl)

10:                         mobjDestLibCn.OpenSourceConnection()

                        mSPListDest = mobjDestLibCn.SourceList

                        ' AllowUnsafeUpdates lets this web accept the object-model writes made
                        ' during the export, such as folder creation and choice updates; it is
                        ' turned back off once the locations are done.
                        mSPListDest.ParentWeb.AllowUnsafeUpdates = True

                        ' Stored on the destination setting because ExportFile uses it to pick the
                        ' result text and to decide whether version history is exported.
                        mobjDestinationLibrary.VersioningEnabled = mSPListDest.EnableVersioning

                        mobjActivityLogWriter.SetDestinationRemarks("Versioning " & IIf(mobjDestinationLibrary.VersioningEnabled = True, "ENABLED", "DISABLED"))

20:                         CollectDestinationLibraryColumns()

30:                         EnumerateDestinationLocations()

40:                         mSPListDest.ParentWeb.AllowUnsafeUpdates = False

50:                         mobjDestLibCn.CloseSourceConnection()


                        ' Cancellation or the evaluation limit takes precedence over the
                        ' error-based status for this destination.
                        If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then
                            mobjActivityLogWriter.SetStatus(IIf(mblnIsCancelled = True, CstrUserCancelledExport, CstrEvalLimitReached))
                        Else
                            mobjActivityLogWriter.SetStatus(IIf(mblnHasErrors = True, "Some errors occurred while export", "Completed successfully"))
                        End If
                    Catch objException As Exception
                        Dim strErrDesc As String
                        strErrDesc = Err.Description
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, strErrDesc)
                        mobjActivityLogWriter.AddNonFileError("An error occurred while connecting to destination library", strErrDesc)
                        mobjActivityLogWriter.SetDestinationRemarks("The following error occurred while connecting to destination library: " & strErrDesc)
                        ' A connection failure forces the merged flag to True, even though
                        ' mblnHasErrors was cleared for this destination.
                        keptErrors = True
                    End Try

                    ' Merge step: the flag ends True if this destination or anything earlier
                    ' failed.
                    If mblnHasErrors = False Then
                        mblnHasErrors = keptErrors
                    End If
                End If
            Next
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
        DestinationLibs = Nothing
    End Sub

    ''' <summary>
    ''' Resolves each configured location to a folder inside the destination list and exports its
    ''' items there; the loop stops at the first location reached after cancellation or the
    ''' evaluation limit.
    ''' </summary>
    Private Sub EnumerateDestinationLocations()
        Dim DestLocs As DestinationLocations
        Try
            Dim hadErrorsBefore As Boolean
            DestLocs = mobjDestinationLibrary.Locations()

            For Each mobjDestinationLocation In DestLocs
                LogInfo.DestinationLocationIndex = mobjDestinationLocation.Index


                ' Points the log at the location itself, with no source path, so location-level
                ' errors such as a missing folder are recorded against it.
                LogInfo.SetItem(0, "", mobjDestinationLocation.DestinationLocationURL)

                If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then
                    Exit For
                Else
                    SetCurrentProcess("Preparing to export ...", , mobjDestinationLibrary.DestinationLibraryURL & mobjDestinationLocation.DestinationLocationURL)
                    Dim strResource As String
                    ' Joins the list root and the location path, then drops a trailing slash. With
                    ' root Docs, location / gives Docs and location /Reports/ gives Docs/Reports.
                    strResource = mSPListDest.RootFolder.Url & IIf(mobjDestinationLocation.DestinationLocationURL = "/", "", mobjDestinationLocation.DestinationLocationURL)

                    If strResource.EndsWith("/") = True Then
                        strResource = strResource.Substring(0, strResource.Length - 1)
                    End If
                    Dim SPDestinationFolder As SPFolder
                    SPDestinationFolder = mSPListDest.ParentWeb.GetFolder(strResource)

                    ' Uses the same save, clear and merge of the error flag as
                    ' EnumerateDestination, scoped to one location.
                    If SPDestinationFolder.Exists = True Then
                        hadErrorsBefore = mblnHasErrors
                        mblnHasErrors = False
                        EnumerateItems(SPDestinationFolder)

                        If mblnHasErrors = False Then
                            mblnHasErrors = hadErrorsBefore
                        End If
                    Else
                        ' A missing destination folder skips every item of this location and marks
                        ' the run as failed; the remaining locations still run.
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, "Unable to retrieve folder " & mSPListDest.ParentWeb.Url & "/" & strResource)
                        mobjActivityLogWriter.AddNonFileError("No such folder found in destination", "No such folder found in destination")
                        mblnHasErrors = True
                    End If
                End If
            Next
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try

        DestLocs = Nothing
    End Sub

    ''' <summary>
    ''' Exports the current location's configured items one at a time and raises OnChange after
    ''' each, so listeners see the completed count.
    ''' </summary>
    Private Sub EnumerateItems(ByVal SPDestinationFolder As SPFolder)
        Dim objDestinationLocationItems As LibraryItems
        Try
            Dim blnHasErrors As Boolean
            blnHasErrors = False

            objDestinationLocationItems = mobjDestinationLocation.Items
            For Each objLibraryItem As LibraryItem In objDestinationLocationItems
                If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then
                    Exit For
                Else
10:                     EnumerateItem(objLibraryItem, SPDestinationFolder)
                    RaiseEvent OnChange(mCurrentStatus)

                    ' Writes the stop reason as soon as an item sets the limit or cancellation
                    ' flag; the loop then exits at its next check.
                    If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then
                        mobjActivityLogWriter.SetStatus(IIf(mblnIsCancelled = True, CstrUserCancelledExport, CstrEvalLimitReached))
                    End If
                End If
            Next
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
        objDestinationLocationItems = Nothing
    End Sub

    ''' <summary>
    ''' Resolves one configured item path in the source list to a file or folder and exports it into
    ''' the location folder, setting the per-item progress total first.
    ''' </summary>
    Private Sub EnumerateItem(ByVal objLibraryItem As LibraryItem, ByVal SPDestinationFolder As SPFolder)
        Try

            LogInfo.SourceLibraryItemIndex = objLibraryItem.Index
            ' The destination name is the text after the last slash of Source: for /Plans/a.docx
            ' InStrRev gives 7 and Mid from 8 yields a.docx. A path with no slash yields the whole
            ' string.
            LogInfo.SetItem(0, mSPListSrc.RootFolder.Url & objLibraryItem.Source, mSPListDest.RootFolder.Url & mobjDestinationLocation.DestinationLocationURL & Mid(objLibraryItem.Source, InStrRev(objLibraryItem.Source, "/") + 1))
            SetCurrentProcess("Uploading ...", mSPListSrc.ParentWeb.Url & "/" & mSPListSrc.RootFolder.Url & objLibraryItem.Source, (mSPListDest.ParentWeb.Url & "/" & SPDestinationFolder.Url & "/" & Mid(objLibraryItem.Source, InStrRev(objLibraryItem.Source, "/") + 1)))

            Dim obj
            obj = GetFileOrFolder(mSPListSrc, objLibraryItem.Source)

            ' An item missing from the source is logged once, and nothing else is attempted for
            ' it.
            If IsNothing(obj) = True Then
                mobjActivityLogWriter.AddNonFileError("No such folder/file found in the source", "No such folder / file found in source")
                mblnHasErrors = True
                Exit Sub
            Else
                ' Per-item progress restarts at zero; AddCurrentCompleted divides by the
                ' msngCurrentTotal set just after.
                mCurrentStatus.msngCurrentCompleted = 0

                ' GetFileOrFolder returns only an SPFile, an SPFolder or Nothing, so anything that
                ' is not a folder is exported as a file. The full type names are compared as
                ' strings.
                If obj.GetType.ToString = GetType(SPFolder).ToString Then
                    SetCurrentProcess("Uploading ...")

                    ' RecursiveAll with a FileRef prefix of the folder URL plus a slash matches
                    ' every file and subfolder beneath it, at any depth.
                    Dim SPQ As New SPQuery
                    SPQ.ViewAttributes = "Scope='RecursiveAll'"
                    SPQ.Query = "<Where><BeginsWith><FieldRef Name='FileRef'></FieldRef><Value Type='Lookup'>" & obj.Url & "/</Value></BeginsWith></Where>"
                    Dim SPLI As SPListItemCollection
                    SPLI = mSPListSrc.GetItems(SPQ)

                    ' The extra 1 stands for the folder itself, which ExportFolder counts once, as
                    ' it does each subfolder and file. A folder holding 4 items gives a total of
                    ' 5, and each step adds 0.2 to overall progress.
                    mCurrentStatus.msngCurrentTotal = SPLI.Count + 1
                    SPQ = Nothing

                    ' True makes ExportFolder check whether the folder already exists at the
                    ' destination.
                    ExportFolder(obj, SPDestinationFolder, True)
                    ' Current progress shows as complete even when cancellation or the limit cut
                    ' the folder short.
                    mCurrentStatus.msngCurrentCompleted = mCurrentStatus.msngCurrentTotal
                Else
                    ' A single file counts as one step, so finishing it moves overall progress by
                    ' one whole item.
                    mCurrentStatus.msngCurrentTotal = 1

                    'Exporting to SharePoint File

                    ExportFile(obj, SPDestinationFolder, True)
                End If
            End If

            RaiseEvent OnChange(mCurrentStatus)
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Builds mobjDestinationLibrary.MatchingColumns, the columns that UploadDocument fills. A
    ''' destination field is added only when it has the same internal name and the same field type
    ''' as a source column. Runs only when the destination library exports columns.
    ''' </summary>
    Private Sub CollectDestinationLibraryColumns()
        Dim ColumnList As MetadataColumnList
        Dim Column As MetadataColumn
        Dim DestLibColumn As Column
        Dim bImported As Boolean
        Try
            If mobjDestinationLibrary.ColumnSetting.CanExportColumns = False Then Exit Sub

            ' Must run first, because it refills ColumnSetting.ColumnList with the resolved source
            ' columns that the matching loop reads.
            CollectSourceLibraryColumns()

            SetCurrentProcess("Retrieving metadata columns in destination library ...")

10:             ColumnList = New MetadataColumnList(ErrorLogger.ActiveErrorLogWriter, Me)

30:             ColumnList.GenerateMetadataColumnList(MetadataColumnType.AllColumns, mSPListDest.Fields)

40:             For Each DestLibColumn In mobjDestinationLibrary.ColumnSetting.ColumnList
                bImported = False
                For Each Column In ColumnList
                    If Column.InternalName = DestLibColumn.InternalName Then
                        ' A name match with a different type is logged and left out of
                        ' MatchingColumns.
                        If Column.ColumnType <> DestLibColumn.DataType Then
                            mobjActivityLogWriter.AddColumnLog(DestLibColumn.DisplayName, MetadataColumn.GetColumnTypeDescription(DestLibColumn.DataType), "Data type of source does not match with destination library (" & MetadataColumn.GetColumnTypeDescription(Column.ColumnType) & ")")
                        Else
                            Dim Col As Column
                            ' Reached only when the name and type both match, so the column added
                            ' carries a type equal to the source's.
                            Col = mobjDestinationLibrary.MatchingColumns.Add(Column.InternalName, Column.DisplayName)
                            Col.SetType(Column.ColumnType)
                            bImported = True
                            mobjActivityLogWriter.AddColumnLog(DestLibColumn.DisplayName, MetadataColumn.GetColumnTypeDescription(Column.ColumnType), "Available in destination")
                        End If

                        Exit For
                    End If
                Next

                If bImported = False Then
                    mobjActivityLogWriter.AddColumnLog(DestLibColumn.DisplayName, MetadataColumn.GetColumnTypeDescription(DestLibColumn.DataType), "No matching column found in destination")
                End If
            Next

            ColumnList.Clear()

            ColumnList = Nothing
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new metadata table over the source web for the current destination. It then
    ''' rewrites ColumnSetting.ColumnList with the source columns to export, keeping only the field
    ''' types that IsKnownColumnType accepts.
    ''' </summary>
    Private Sub CollectSourceLibraryColumns()
        Try
            SetCurrentProcess("Retrieving metadata columns of source library ...")

            Dim ColumnList As MetadataColumnList
20:             ColumnList = New MetadataColumnList(ErrorLogger.ActiveErrorLogWriter, Me)

30:             mobjmetadataTable = New LibraryMetadataTable(mSPListSrc.ParentWeb, ErrorLogger.ActiveErrorLogWriter)

            ' With export-all, every source field is listed; otherwise the configured columns act
            ' as the filter.
            If mobjDestinationLibrary.ColumnSetting.IsExportAllColumns = True Then
40:                 ColumnList.GenerateMetadataColumnList(MetadataColumnType.AllColumns, mSPListSrc.Fields)
            Else
50:                 ColumnList.GenerateMetadataColumnList(MetadataColumnType.SpecificColumns, mSPListSrc.Fields, mobjDestinationLibrary.ColumnSetting.ColumnList.ToArray)
                ' In the specific-columns case, the configured list has already served as the
                ' filter, so it is emptied here to be refilled with the resolved columns.
                mobjDestinationLibrary.ColumnSetting.ColumnList.Clear()

            End If

60:             mobjmetadataTable.MetadataColumnListEnumerator = ColumnList.GetEnumerator

70:             mobjmetadataTable.CreateMetadataTable()

            Dim Column As MetadataColumn
80:             For Each Column In ColumnList
                ' Columns of other types are still in the list the metadata table was built from,
                ' but they are not offered for matching.
                If IsKnownColumnType(Column.ColumnType) Then
                    Dim DestCol As Column
90:                     DestCol = mobjDestinationLibrary.ColumnSetting.ColumnList.Add(Column.InternalName, Column.DisplayName)
100:                    DestCol.SetType(Column.ColumnType)
                End If

            Next

            ColumnList.Clear()
            ColumnList = Nothing

        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Declared without a return type, so under Option Strict Off it returns a boxed Boolean;
    ''' twelve SPFieldType values are accepted and any other is rejected.
    ''' </summary>
    Private Function IsKnownColumnType(ByVal ColumnType As SPFieldType)
        Select Case ColumnType
            Case SPFieldType.Integer, SPFieldType.Text, SPFieldType.Note, SPFieldType.DateTime, SPFieldType.Choice, SPFieldType.MultiChoice, SPFieldType.Lookup, SPFieldType.Boolean, SPFieldType.Number, SPFieldType.Currency, SPFieldType.URL, SPFieldType.User
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Creates or reuses a destination subfolder named like the source folder and counts it as one
    ''' progress step. It then exports the folder's files and, recursively, its subfolders.
    ''' blnCheckForExistence is True for the top item and for children of an existing folder;
    ''' children of a newly created folder skip the check because that folder starts empty.
    ''' </summary>
    Private Sub ExportFolder(ByVal SPFolderSrc As SPFolder, ByVal SPFolderDest As SPFolder, ByVal blnCheckForExistence As Boolean)
        Try
            LogInfo.SetItem(SPFolderSrc.Url, SPFolderDest.Url & "/" & SPFolderSrc.Name)
            ' Only the evaluation limit is checked here; cancellation is checked before each child
            ' inside the loops.
            If mblnIsEvalLimitReached = True Then Exit Sub
            Dim blnCreateNewFolder As Boolean
            Dim SPDestinationFolder As SPFolder
            Dim strDestinationFolderURL As String

            ' Counted in the statistics before any creation attempt, so a folder that fails to
            ' create is still included.
            mobjActivityLogWriter.UpdateStatistics(False, False, 0)

            blnCreateNewFolder = False
            strDestinationFolderURL = SPFolderDest.Url
            ' Destination Docs and source folder Plans give Docs/Plans; a destination that already
            ' ends in a slash gets no extra one.
            strDestinationFolderURL = strDestinationFolderURL & IIf(strDestinationFolderURL.EndsWith("/") = True, "", "/") & SPFolderSrc.Name

            SetCurrentProcess("Uploading folder ...", SPFolderSrc.ParentWeb.Url & "/" & SPFolderSrc.Url, SPFolderDest.ParentWeb.Url & "/" & SPFolderDest.Url & "/" & SPFolderSrc.Name)

            If blnCheckForExistence = True Then
                Try
                    SPDestinationFolder = SPFolderDest.ParentWeb.GetFolder(strDestinationFolderURL)

                    If SPDestinationFolder.Exists = False Then
                        blnCreateNewFolder = True
                    End If
                Catch objException As Exception
                    ' An error while probing counts as the folder not existing, so creation is
                    ' attempted.
                    blnCreateNewFolder = True
                End Try
            Else
                blnCreateNewFolder = True
            End If

            If blnCreateNewFolder = True Then
                Try
10:                     SPDestinationFolder = SPFolderDest.ParentWeb.Folders.Add(strDestinationFolderURL)

                Catch objException As Exception
                    Dim strErrDesc As String
                    strErrDesc = Err.Description
                    ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, strErrDesc)
                    ' A failed creation counts the folder's step, marks the run as failed and
                    ' skips all of the folder's contents, whose steps are then never added.
                    mobjActivityLogWriter.AddNonFileError("An error occurred while creating folder", "The following error occurred while creating the folder: " & vbNewLine & strErrDesc)
                    AddCurrentCompleted(1)
                    mblnHasErrors = True
                    Exit Sub
                End Try

                ' False is passed for a newly created folder and True for one that already
                ' existed.
                mobjActivityLogWriter.AddFolderCreated(False)
            Else
                mobjActivityLogWriter.AddFolderCreated(True)
            End If

            ' The folder's own progress step, matching the extra 1 in the item total.
            AddCurrentCompleted(1)

            Try
                ' Iterate through the source folder and process files and sub-folders.
                SetCurrentProcess("Retrieving files ...")
                Dim SPFileCollection As SPFileCollection
                SPFileCollection = SPFolderSrc.Files
                ' Files are exported before subfolders, so each folder's own files reach the
                ' destination before its descendants.
                For Each SPFileSrc As SPFile In SPFileCollection
                    If mblnIsEvalLimitReached = True Then Exit For
                    If mblnIsCancelled = True Then Exit For
                    ' The expression blnCreateNewFolder = False is True only when the destination
                    ' folder already existed.
                    ExportFile(SPFileSrc, SPDestinationFolder, blnCreateNewFolder = False)
                Next
                SPFileCollection = Nothing

                SetCurrentProcess("Retrieving sub-folders ...")
                Dim SPSubFolderCollection As SPFolderCollection
                SPSubFolderCollection = SPFolderSrc.SubFolders
                ' Recursion is depth-first; each nested call repeats the existence logic for its
                ' own destination folder.
                For Each SPSubFolder As SPFolder In SPSubFolderCollection
                    If mblnIsEvalLimitReached = True Then Exit For
                    If mblnIsCancelled = True Then Exit For
                    ExportFolder(SPSubFolder, SPDestinationFolder, blnCreateNewFolder = False)
                Next
                SPSubFolderCollection = Nothing

            Catch objException As Exception
                ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
            End Try

            SPFolderSrc = Nothing
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Exports one file: checks the evaluation limit, prepares any existing destination file,
    ''' optionally creates a zero-byte placeholder, exports version history when configured, then
    ''' uploads the current content with mapped metadata.
    ''' </summary>
    Private Sub ExportFile(ByVal SPFileSrc As SPFile, ByVal SPFolderDest As SPFolder, ByVal blnCheckForExistence As Boolean)
        LogInfo.SetItem(SPFileSrc.Url, SPFolderDest.Url & IIf(SPFolderDest.Url.EndsWith("/"), "", "/") & SPFileSrc.Name)


        ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 1", SPFileSrc.Url, SPFolderDest.Url & IIf(SPFolderDest.Url.EndsWith("/"), "", "/") & SPFileSrc.Name)
        ' A stopped run leaves this file with no statistics entry and no progress step.
        If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then Exit Sub
        Dim strResult As String

        ' The file and its size are counted in the statistics before the limit check and before
        ' any existence decision.
        mobjActivityLogWriter.UpdateStatistics(True, False, SPFileSrc.Length)

        ' Reaching the evaluation limit stops before this file's progress step, and the flag makes
        ' every enclosing loop exit.
        If EvalRestrictor.CanAllowFileExport(TaskType.SharePoint) = False Then
            mblnIsEvalLimitReached = True
            Exit Sub
        End If

        Dim blnIsOverwritten As Boolean
        blnIsOverwritten = False

        SetCurrentProcess("Uploading file ...", SPFileSrc.ParentFolder.ParentWeb.Url & "/" & SPFileSrc.Url, SPFolderDest.ParentWeb.Url & "/" & Me.LogInfo.Destination)

        ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 2", SPFileSrc.ParentFolder.ParentWeb.Url & "/" & SPFileSrc.Url, SPFolderDest.ParentWeb.Url & "/" & Me.LogInfo.Destination)

        ' When PrepareForFileExport says skip, the file still advances progress by one step.
        If blnCheckForExistence = True Then
            If PrepareForFileExport(SPFileSrc, SPFolderDest, blnIsOverwritten) = False Then
                AddCurrentCompleted(1)
                Exit Sub
            End If
        End If

        ' Result text by case: with no existing file it is File created successfully; with an
        ' existing file and the overwrite setting it is File overwritten. Otherwise, a versioned
        ' destination gives File created as new version and an unversioned one File version
        ' updated. blnIsOverwritten becomes True only when PrepareForFileExport ran and found the
        ' file.
        strResult = IIf(blnIsOverwritten = False, "File created successfully", IIf(mobjExportSettings.FileSetting.IsOverwrite = True, "File overwritten", IIf(mobjDestinationLibrary.VersioningEnabled = True, "File created as new version", "File version updated")))

        mobjActivityLogWriter.AddFileEntry()

        ' Clears metadata left over from the previous file and points the uploader at this file's
        ' destination path, taken from LogInfo.
        mobjDocumentUploader.MetaData.Clear()
        mobjDocumentUploader.SiteURL = SPFolderDest.ParentWeb.Url
        mobjDocumentUploader.FileURL = Me.LogInfo.Destination

        If mblnIsEvalLimitReached = True Or mblnIsCancelled = True Then
            Exit Sub
        Else
            SetCurrentProcess("Uploading file ...")

            Dim createdBy As SPUser
            Dim modifiedBy As SPUser
            Dim dtTimeCreated As DateTime
            Dim dtTimeLastModified As DateTime
            Dim strComments As String
            Dim strRemarks As String

            Try
                ' Set before any upload so that log entries carry the source's current UI version;
                ' ExportFileVersions changes it for each version, and it is set again before the
                ' final upload.
                Me.LogInfo.VersionNumber = SPFileSrc.UIVersion

                If mobjDestinationLibrary.ColumnSetting.CanExportColumns = True Then
                    Dim createdByLoginName As String
                    Dim modifiedByLoginName As String

                    ' Each source user lookup is wrapped on its own; a failure gives an empty
                    ' login, which then falls back through GetUserOnFailure.
                    Try
                        createdBy = Nothing
                        createdBy = SPFileSrc.Author
                        createdByLoginName = SPFileSrc.Author.LoginName
                    Catch ex As Exception
                        createdBy = Nothing
                        createdByLoginName = ""
                    End Try

                    Try
                        modifiedBy = Nothing
                        modifiedBy = SPFileSrc.ModifiedBy
                        modifiedByLoginName = SPFileSrc.ModifiedBy.LoginName
                    Catch ex As Exception
                        modifiedBy = Nothing
                        modifiedByLoginName = ""
                    End Try


                    If createdByLoginName = "" Then
                        Dim oUser As SPUser
                        oUser = Nothing

                        oUser = GetUserOnFailure()
                        If Not oUser Is Nothing Then
                            createdByLoginName = oUser.LoginName
                        End If

                    End If

                    If modifiedByLoginName = "" Then
                        Dim oUser As SPUser
                        oUser = Nothing

                        oUser = GetUserOnFailure()
                        If Not oUser Is Nothing Then
                            modifiedByLoginName = oUser.LoginName
                        End If
                    End If

                    Try
                        createdBy = Nothing
                        modifiedBy = Nothing


                        ' With synchronisation on, the source login is looked up in the
                        ' destination web's AllUsers, falling back through GetUserOnFailure; with
                        ' it off, the destination's current user is used. createdBy and modifiedBy
                        ' can still end up Nothing when the fallback returns Nothing.
                        If mobjDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedBy = True Then
                            Try
                                createdBy = mSPListDest.ParentWeb.AllUsers(createdByLoginName)
                            Catch ex As Exception
                                createdBy = GetUserOnFailure()
                            End Try
                        Else
                            createdBy = mSPListDest.ParentWeb.CurrentUser
                        End If

                        If mobjDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedBy = True Then
                            Try
                                modifiedBy = mSPListDest.ParentWeb.AllUsers(modifiedByLoginName)
                            Catch ex As Exception
                                modifiedBy = GetUserOnFailure()
                            End Try
                        Else
                            modifiedBy = mSPListDest.ParentWeb.CurrentUser
                        End If

                    Catch ex As Exception
                        Dim strDiag As String
                        strDiag = ex.Message
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "Getting user objects in destination library:", strDiag)
                    End Try


                    Try
                        ' Synchronised dates come from the source file; otherwise the current UTC
                        ' time is used, and the uploads receive these values through ToLocalTime.
                        dtTimeCreated = IIf(mobjDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedDate = True, SPFileSrc.TimeCreated, DateTime.UtcNow)
                        dtTimeLastModified = IIf(mobjDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedDate = True, SPFileSrc.TimeLastModified, DateTime.UtcNow)
                        strComments = IIf(mobjDestinationLibrary.ColumnSetting.EnableSynchronizeComments = True, SPFileSrc.CheckInComment, "")

                        ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 3", "Zero byte file by SOM", bCreateZeroByteFileUsingSOM)

                        ' The placeholder is an empty file at the destination path, created before
                        ' version history, so the historical versions and the current content are
                        ' then uploaded onto an existing file.
                        If bCreateZeroByteFileUsingSOM = True Then
                            Dim files As SPFileCollection
                            files = SPFolderDest.Files
                            files.Add(Me.LogInfo.Destination, New Byte() {}, createdBy, modifiedBy, dtTimeCreated, dtTimeCreated)
                            ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 4a", "Zero byte file created")
                        Else
                            Dim byteStream As IO.Stream
                            Dim strPlaceholderResult As String
                            byteStream = New IO.MemoryStream(New Byte() {})

                            ' A Nothing createdBy or modifiedBy makes this call throw, and the
                            ' catch below logs it.
                            mobjDocumentUploader.Upload(byteStream, createdBy.LoginName, modifiedBy.LoginName, dtTimeCreated.ToLocalTime, dtTimeCreated.ToLocalTime, strComments, strRemarks, strPlaceholderResult)
                            ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 4b", "Zero byte file created")
                        End If

                    Catch ex As Exception
                        Dim strDiag As String
                        strDiag = ex.Message
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "Creating zero byte file:", strDiag)

                    End Try
                Else
                    ' Without column export, the destination's current user and the current time
                    ' are used, and no placeholder is created.
                    createdBy = mSPListDest.ParentWeb.CurrentUser
                    modifiedBy = mSPListDest.ParentWeb.CurrentUser

                    dtTimeCreated = DateTime.UtcNow
                    dtTimeLastModified = DateTime.UtcNow
                    strComments = ""

                End If


                ' This fetch sets ListItemProperties, which ExportFileVersions never sets itself;
                ' each version replaces only FileProperties.
                If (mobjDestinationLibrary.ColumnSetting.CanExportColumns = True) Then
                    Try
                        mobjmetadataTable.ListItemProperties = SPFileSrc.Item
                        mobjmetadataTable.FileProperties = SPFileSrc.Properties
                        mobjmetadataTable.FetchMetadata()
                    Catch ex As Exception
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
                    End Try
                End If

                ' Version history goes only into a versioned destination and only when
                ' ExportAllVersions is set; it is uploaded before the current content, which
                ' therefore goes last.
                If mobjDestinationLibrary.VersioningEnabled = True Then
                    If mobjDestinationLibrary.ExportAllVersions = True Then
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 5a", "Exporting version history")

                        ExportVersionHistory(SPFileSrc, SPFolderDest, Me.LogInfo.Destination, strResult)
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 5b", "Exporting version history")

                    End If
                End If

                ' Fetched again because the version loop leaves the metadata table holding the
                ' last version's file properties; this restores the current file's values for the
                ' final upload.
                If mobjDestinationLibrary.ColumnSetting.CanExportColumns = True Then
                    Try
                        mobjmetadataTable.ListItemProperties = SPFileSrc.Item
                        mobjmetadataTable.FileProperties = SPFileSrc.Properties
                        mobjmetadataTable.FetchMetadata()
                    Catch ex As Exception
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
                    End Try
                End If
                Dim ByData() As Byte
                ByData = SPFileSrc.OpenBinary()

                Me.LogInfo.VersionNumber = SPFileSrc.UIVersion

                ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 6a", "Uploading files")
                ' ExportVersionHistory may have changed strResult through ByRef, so after a
                ' history export the current content is reported with that text.
                UploadDocument(SPFileSrc.Url, Me.LogInfo.Destination, ByData, strResult, createdBy, modifiedBy, dtTimeCreated.ToLocalTime, dtTimeLastModified.ToLocalTime, strComments)
                ErrorLogger.ActiveErrorLogWriter.WriteToLog("ExportController", "ExportFile", "CUSTOM 6b", "Uploading files")

                ' Counted only when the upload step returns without throwing; UploadDocument
                ' records its own failures.
                AddCurrentCompleted(1)

                ByData = Nothing
            Catch objException As Exception
                Dim strErrDesc As String
                strErrDesc = Err.Description
                ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, strErrDesc)

                ' Failures anywhere in this file's upload path are recorded against the file with
                ' its File Size field and mark the run as failed; progress is not advanced.
                mobjActivityLogWriter.AddFileErrorWhileCollectingData("Failed: the following error occurred while uploading" & vbNewLine & strErrDesc, strErrDesc, SPFileSrc.Item("File Size"))
                mblnHasErrors = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the source file's version collection and passes it to ExportFileVersions; a file with
    ''' no earlier versions uploads nothing here.
    ''' </summary>
    Private Sub ExportVersionHistory(ByVal SPFileSrc As SPFile, ByVal destinationFolder As SPFolder, ByVal strDestinationURL As String, ByRef strDefaultResult As String)
        Try
            Dim intVersionCounter As Integer
10:             SetCurrentProcess("Uploading version history ...")

            Dim SPFileVersioning As SPFileVersionCollection

            ' Reading Versions or its Count may throw; the counter then stays 0, so no history is
            ' exported.
            Try
20:                 intVersionCounter = 0
30:                 SPFileVersioning = SPFileSrc.Versions
40:                 intVersionCounter = SPFileVersioning.Count

            Catch objException As Exception
50:                 ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
            End Try
60:             If intVersionCounter > 0 Then
                Try
70:                     ExportFileVersions(SPFileVersioning, destinationFolder, strDestinationURL, strDefaultResult)
                Catch ex As Exception
80:                     ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
                End Try

100:
            End If

110:            SPFileVersioning = Nothing

        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Uploads each historical version's bytes to the same destination URL, in the order the
    ''' collection enumerates them, resolving users and dates for each version.
    ''' </summary>
    Private Sub ExportFileVersions(ByVal SPFileVersionCollectionSrc As SPFileVersionCollection, ByVal destinationFolder As SPFolder, ByVal strDestURL As String, ByRef strDefaultResult As String)
        Try
10:             For Each SPFileVersionSrc As SPFileVersion In SPFileVersionCollectionSrc
                ' Only cancellation is checked, because UploadDocument does not count history URLs
                ' toward the evaluation limit.
                If mblnIsCancelled = True Then Exit For

                ' Drops the first character of the version property and converts the rest with
                ' CInt for the log.
                Me.LogInfo.VersionNumber = CInt(Mid(CStr(SPFileVersionSrc.Properties.Item("vti_sourcecontrolversion")), 2))
50:                 SetCurrentProcess("Uploading file (Version" & Me.LogInfo.VersionNumber & ") ...")

51:                 mobjActivityLogWriter.UpdateStatistics(True, True, SPFileVersionSrc.Size)

60:                 If (mobjDestinationLibrary.ColumnSetting.CanExportColumns = True) Then
                    Try
80:                         mobjmetadataTable.FileProperties = SPFileVersionSrc.Properties
90:                         mobjmetadataTable.FetchMetadata()
                    Catch ex As Exception
100:                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
                    End Try
                End If


                Dim ByData() As Byte
                Dim createdBy As SPUser
                Dim modifiedBy As SPUser
                Dim dtTimeCreated As DateTime
                Dim dtTimeLastModified As DateTime
                Dim strComments As String

                Try
120:                    ByData = SPFileVersionSrc.OpenBinary()

                    If mobjDestinationLibrary.ColumnSetting.CanExportColumns = True Then
                        Dim createdByLoginName As String
                        Dim modifiedByLoginName As String

                        Try
                            createdBy = Nothing
                            ' The creator comes from the parent file's Author, while the modifier
                            ' is the version's own CreatedBy, so each version keeps the user who
                            ' created it.
                            createdBy = SPFileVersionSrc.File.Author
                            createdByLoginName = SPFileVersionSrc.File.Author.LoginName
                        Catch ex As Exception
                            createdBy = Nothing
                            createdByLoginName = ""
                        End Try

                        Try
                            modifiedBy = Nothing
                            modifiedBy = SPFileVersionSrc.CreatedBy
                            modifiedByLoginName = SPFileVersionSrc.CreatedBy.LoginName
                        Catch ex As Exception
                            modifiedBy = Nothing
                            modifiedByLoginName = ""
                        End Try

                        If createdByLoginName = "" Then
                            Dim oUser As SPUser
                            oUser = Nothing

                            oUser = GetUserOnFailure()
                            If Not oUser Is Nothing Then
                                createdByLoginName = oUser.LoginName
                            End If

                        End If

                        If modifiedByLoginName = "" Then
                            Dim oUser As SPUser
                            oUser = Nothing

                            oUser = GetUserOnFailure()
                            If Not oUser Is Nothing Then
                                modifiedByLoginName = oUser.LoginName
                            End If
                        End If


                        createdBy = Nothing
                        modifiedBy = Nothing

                        ' Unlike ExportFile, a failed destination lookup whose fallback is Nothing
                        ' rethrows, so the outer catch records this version as failed and the loop
                        ' moves on to the next version.
                        If mobjDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedBy = True Then
                            Try
                                createdBy = mSPListDest.ParentWeb.AllUsers(createdByLoginName)
                            Catch ex As Exception
                                createdBy = GetUserOnFailure()

121:                                If createdBy Is Nothing Then Throw
                            End Try
                        Else
                            createdBy = mSPListDest.ParentWeb.CurrentUser
                        End If

                        If mobjDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedBy = True Then
                            Try
                                modifiedBy = mSPListDest.ParentWeb.AllUsers(modifiedByLoginName)
                            Catch ex As Exception
                                modifiedBy = GetUserOnFailure()

122:                                If modifiedBy Is Nothing Then Throw
                            End Try
                        Else
                            modifiedBy = mSPListDest.ParentWeb.CurrentUser
                        End If


                        ' The created time is the file's creation time for every version; the
                        ' modified time is when this version was created.
                        dtTimeCreated = IIf(mobjDestinationLibrary.ColumnSetting.EnableSynchronizeCreatedDate = True, SPFileVersionSrc.File.TimeCreated, DateTime.UtcNow)
                        dtTimeLastModified = IIf(mobjDestinationLibrary.ColumnSetting.EnableSynchronizeLastModifiedDate = True, SPFileVersionSrc.Created, DateTime.UtcNow)
                        strComments = IIf(mobjDestinationLibrary.ColumnSetting.EnableSynchronizeComments = True, SPFileVersionSrc.CheckInComment, "")

                    Else
                        createdBy = mSPListDest.ParentWeb.CurrentUser
                        modifiedBy = mSPListDest.ParentWeb.CurrentUser

                        dtTimeCreated = DateTime.UtcNow
                        dtTimeLastModified = DateTime.UtcNow
                        strComments = ""
                    End If


130:                    UploadDocument(SPFileVersionSrc.Url, strDestURL, ByData, strDefaultResult, createdBy, modifiedBy, dtTimeCreated.ToLocalTime, dtTimeLastModified.ToLocalTime, strComments)
                    ' After the first version, every later upload, including the current content
                    ' back in ExportFile, is reported as File created as new version; an overwrite
                    ' run logs File overwritten for the first version only.
                    strDefaultResult = "File created as new version"
140:                    ByData = Nothing
                Catch objException As Exception
                    Dim strErrDesc As String
                    strErrDesc = Err.Description
                    ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, strErrDesc)
                    ' A failure on one version is logged with that version's size, and the loop
                    ' continues.
                    mobjActivityLogWriter.AddFileErrorWhileCollectingData("Failed: the following error occurred while uploading" & vbNewLine & strErrDesc, strErrDesc, SPFileVersionSrc.Size)
                    mblnHasErrors = True
                End Try
150:
            Next
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the uploader's metadata from MatchingColumns and the current metadata table, then
    ''' uploads the bytes through DocumentUploader and logs the outcome. Metadata problems do not
    ''' stop the upload; they only append a note to the result text.
    ''' </summary>
    Private Sub UploadDocument(ByVal SourceURL As String, ByVal DestinationURL As String, ByVal ByData() As Byte, ByVal strDefaultResult As String, ByVal createdBy As SPUser, ByVal modifiedBy As SPUser, ByVal timeCreated As DateTime, ByVal timeLastModified As DateTime, ByVal comments As String)
        Dim hasMetadataErrors As Boolean
        Dim strRemarks As String
        Dim strUploadRemarks As String
        Dim strResult As String

        Try
            SetCurrentProcess("Uploading file ...")

            If (mobjDestinationLibrary.ColumnSetting.CanExportColumns = True) Then
                hasMetadataErrors = False
                Dim ColLib As Column
                Dim Value

70:                 For Each ColLib In mobjDestinationLibrary.MatchingColumns
                    Value = Nothing
                    Try
                        ' Columns with no entry in the metadata table, or with a Nothing value,
                        ' are not sent.
                        If mobjmetadataTable.Contains(ColLib.InternalName) Then
                            Dim objLibraryMetadataColumn As LibraryMetadataColumn

80:                             objLibraryMetadataColumn = CType(mobjmetadataTable.Item(ColLib.InternalName), LibraryMetadataColumn)
                            Value = objLibraryMetadataColumn.ColumnValue

                        End If
82:                         If IsNothing(Value) = False Then
90:                             Select Case ColLib.DataType
                                ' Choice values are first added to the destination field's choice
                                ' list, so the field lists every value being sent.
                                Case SPFieldType.Choice, SPFieldType.MultiChoice
100:                                    UpdateChoices(ColLib.InternalName, CStr(Value))

                                ' Source values are treated as UTC and converted to the
                                ' destination web's regional time zone, then sent as text.
                                Case SPFieldType.DateTime
                                    Dim dt As DateTime
                                    dt = mSPListDest.ParentWeb.RegionalSettings.TimeZone.UTCToLocalTime(CType(Value, DateTime))
                                    Value = dt.ToString()

                            End Select
110:                            mobjDocumentUploader.MetaData.Add(ColLib, Value)
                        End If
                    Catch ex As Exception
                        ' A failure on one column is logged with both full URLs and the column
                        ' name; the remaining columns are still processed.
                        Dim strErrorDescription As String
                        strErrorDescription = Err.Description
                        ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, strErrorDescription, mobjLibrarySetting.LibraryURL & "/" & SourceURL, mobjDestinationLibrary.DestinationLibraryURL & "/" & DestinationURL, ColLib.InternalName)
                        mobjActivityLogWriter.AddFileMetadataError("An error occurred while retrieving metadata", strErrorDescription)
                        mblnHasErrors = True
                        hasMetadataErrors = True
                    End Try
                Next
            End If
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try

        Try
            Dim byteStream As IO.Stream
150:            byteStream = New IO.MemoryStream(ByData)

            ' The remarks are chosen before calling Upload because Upload reads LoginName from
            ' both users. When either user is Nothing the call throws, and the catch reports User
            ' cannot be found along with the exception message.
            strRemarks = ""

            If createdBy Is Nothing Or modifiedBy Is Nothing Then
                strRemarks = "User cannot be found"
            Else
                strRemarks = "Unable to upload the document"
            End If


160:            If mobjDocumentUploader.Upload(byteStream, createdBy.LoginName, modifiedBy.LoginName, timeCreated, timeLastModified, comments, strUploadRemarks, strResult) = True Then
                Dim strRemarksShort As String
                Dim strVersion As String
170:                DecodeRemarks(strResult, strRemarksShort, strVersion)

                ' Only a decoded success counts toward the evaluation limit, and only for source
                ' URLs that do not start with _vti_history/, as version URLs do. The limit is
                ' checked again at once, so the next file stops.
                If strRemarksShort = "File created successfully" Then
190:                    If Not SourceURL.StartsWith("_vti_history/") Then
                        EvalRestrictor.IncrementExportedFilesCount(TaskType.SharePoint)
                        mblnIsEvalLimitReached = Not EvalRestrictor.CanAllowFileExport(TaskType.SharePoint)
                    End If

                    ' The decoded success text is replaced with the caller's result, such as File
                    ' overwritten or File created as new version.
                    strRemarksShort = strDefaultResult
                End If

                ' A successful overwrite with one failed column logs File overwritten with some
                ' metadata errors.
                If hasMetadataErrors = True Then
                    strRemarksShort = strRemarksShort & " with some metadata errors"
                End If

220:                mobjActivityLogWriter.AddFileCreated(strRemarksShort, ByData.LongLength, CInt(Val(strVersion)))
            Else
                ' A False from Upload logs the uploader's result and remarks and records an upload
                ' failure with the byte count.
                ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "CUSTOM", "CUSTOM", strResult & " - " & strUploadRemarks)
                mobjActivityLogWriter.AddFileUploadFailed(strResult, ByData.LongLength)
                mblnHasErrors = True
            End If
270:            mobjDocumentUploader.MetaData.Clear()

280:            byteStream = Nothing
        Catch objException As Exception
            ' Exceptions, including the one raised by a Nothing user, append their message to the
            ' prepared remarks.
            strRemarks = strRemarks & vbCrLf & objException.Message
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
            mobjActivityLogWriter.AddFileUploadFailed(strResult & vbCrLf & strRemarks, ByData.LongLength)
            mblnHasErrors = True
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether the file may be uploaded: True means proceed and False means skip.
    ''' blnFileExists tells the caller whether a file of that name was already in the destination
    ''' folder. A setting combination that no branch matches, or an exception, ends the function
    ''' with its default False, so the file is skipped.
    ''' </summary>
    Private Function PrepareForFileExport(ByVal SPFileSrc As SPFile, ByVal SPFolderDest As SPFolder, ByRef blnFileExists As Boolean) As Boolean
        Dim SPFile As SPFile
        Try
            ' A lookup that throws leaves SPFile as Nothing, which is treated as no existing file.
            Try
10:                 SPFile = SPFolderDest.Files.Item(SPFileSrc.Name)
            Catch objException As Exception
                'Do nothing
            End Try

            ' False for a missing file; set True once an existing file is confirmed, including
            ' when that file is then skipped or overwritten.
            blnFileExists = False

            If IsNothing(SPFile) = True Then
                Return True
            End If

            If SPFile.Exists = False Then
                Return True
            End If

            blnFileExists = True

            ' Leave-as-is skips any existing file without touching it.
            If mobjExportSettings.FileSetting.IsLeaveAsIs = True Then
                mobjActivityLogWriter.AddFileIgnored(True, False)
                Return False
            ElseIf mobjExportSettings.FileSetting.IsOverwrite = True Then
                ' Overwrite first undoes a long-term checkout, then deletes the destination file
                ' so that the upload creates it afresh.
                Try
20:                     If SPFile.CheckOutStatus = SPFile.SPCheckOutStatus.LongTerm Then
30:                         SPFile.UndoCheckOut()
                    End If

40:                     SPFolderDest.Files.Delete(SPFileSrc.Name)
                Catch objException As Exception
50:                     mobjActivityLogWriter.AddFileFailedWhilePreparing("Failed: the following error occurred while overwriting file" & vbNewLine & objException.Message, "The following error occurred while overwriting file " & vbNewLine & objException.Message)
                    mblnHasErrors = True
                    Return False
                End Try
                Return True
            ElseIf mobjExportSettings.FileSetting.IsNewVersion = True Then
                Dim strFileCheckedOutBy As String

60:                 If SPFile.CheckOutStatus <> SPFile.SPCheckOutStatus.LongTerm Then
                    Return True
                End If

70:                 strFileCheckedOutBy = LCase(SPFile.CheckedOutBy.LoginName)

80:                 If (LCase(System.Environment.UserDomainName & "\" & System.Environment.UserName) = strFileCheckedOutBy) Then
90:                     Select Case mobjExportSettings.FileSetting.SameUserAction
                        ' For the same user, the setting can undo the checkout, check the file in
                        ' with a fixed comment, or skip the file.
                        Case FileSetting.CheckedOutBySameUserSetting.CancelCheckOutIfCheckedOutBySameUser
                            Try
100:                                SPFile.UndoCheckOut()
                            Catch objException As Exception
110:                                mobjActivityLogWriter.AddFileFailedWhilePreparing("Failed: The following error occurred while performing undo check-out" & vbNewLine & objException.Message, "The following error occurred while performing undo check-out (same user context)" & vbNewLine & objException.Message)
                                mblnHasErrors = True
                                Return False
                            End Try
                            Return True
                        Case FileSetting.CheckedOutBySameUserSetting.CheckInIfCheckedOutBySameUser
                            Try
120:                                SPFile.CheckIn("XPlica")
                            Catch objException As Exception
130:                                mobjActivityLogWriter.AddFileFailedWhilePreparing("Failed: The following error occurred while performing Checkin" & vbNewLine & objException.Message, "The following error occurred while performing Checkin " & vbNewLine & objException.Message)
                                mblnHasErrors = True
                                Return False
                            End Try
                            Return True
                        Case FileSetting.CheckedOutBySameUserSetting.LeaveAsIsIfCheckedOutBySameUser
150:                            mobjActivityLogWriter.AddFileIgnored(False, True)
                            Return False
                    End Select
                Else
160:                    Select Case mobjExportSettings.FileSetting.DifferentUserAction
                        ' For a different user only skipping or undoing the checkout is offered;
                        ' there is no check-in option.
                        Case FileSetting.CheckedOutByDifferentUserSetting.LeaveAsIsIfCheckedOutByADifferentUser
170:                            mobjActivityLogWriter.AddFileIgnored(False, False)
                            Return False
                        Case FileSetting.CheckedOutByDifferentUserSetting.CancelCheckOutIfCheckedOutByADifferentUser
                            Try
180:                                SPFile.UndoCheckOut()
                            Catch objException As Exception
                                mobjActivityLogWriter.AddFileFailedWhilePreparing("Failed: The following error occurred while performing undo check-out" & vbNewLine & objException.Message, "The following error occurred while performing undo check-out (different user context)" & vbNewLine & objException.Message)
                                mblnHasErrors = True
                                Return False
                            End Try
                            Return True
                    End Select
                End If
            End If
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Adds to the destination choice field each non-blank value in ChoiceValues that the field
    ''' does not already list, then saves the field with Update. SPField is late bound, so Choices
    ''' is resolved at run time on the field returned.
    ''' </summary>
    Private Sub UpdateChoices(ByVal StrColumnInternalName As String, ByVal ChoiceValues As String)
        Try
            Dim i As Integer
            Dim SPField
            Dim arrChoice As String()
10:             SPField = mSPListDest.Fields.GetFieldByInternalName(StrColumnInternalName)

            ' A single value is wrapped in delimiters so it lands at index 1: Red becomes ;#Red;#,
            ' which splits into empty, Red, empty. A stored multi-value such as ;#Red;#Blue;#
            ' splits into empty, Red, Blue, empty; the loop starts at 1, and the Trim test skips
            ' the empty pieces.
            If InStr(ChoiceValues, ";#") = 0 Then
                ChoiceValues = ";#" & ChoiceValues & ";#"
            End If
20:             arrChoice = Split(ChoiceValues, ";#")
30:             For i = 1 To UBound(arrChoice)

40:                 If Trim(arrChoice(i)) <> "" Then
50:                     If Not SPField.Choices.Contains(arrChoice(i)) Then
60:                         SPField.Choices.Add(arrChoice(i))
70:
                    End If
80:
                End If
90:
            Next
100:            SPField.Update()
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Returns an SPFile if the path names an existing file in the list, else an SPFolder if it
    ''' names an existing folder, else Nothing; lookup exceptions are swallowed. The return type is
    ''' Object, which EnumerateItem compares by type name.
    ''' </summary>
    Private Function GetFileOrFolder(ByVal objSPList As SPList, ByVal Path As String)
        Dim file As SPFile
        Dim folder As SPFolder

        Try
            ' Path is appended directly to the root folder URL, so configured paths carry their
            ' own leading slash.
            file = objSPList.ParentWeb.GetFile(objSPList.RootFolder.Url & Path)
            If file.Exists = True Then
                Return file
            End If
        Catch objException As Exception
            'Do nothing
        End Try

        Try
            folder = objSPList.ParentWeb.GetFolder(objSPList.RootFolder.Url & Path)

            If folder.Exists = True Then
                Return folder
            End If
        Catch objException As Exception
            'Do nothing
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Classifies the uploader's response text: if it contains &lt;p&gt;message, it reports File
    ''' created successfully and extracts the version text; otherwise it reports an error with no
    ''' version. The version is the line after the one holding vti_sourcecontrolversion, minus its
    ''' first Len("&lt;LI&gt;SR|V") = 8 characters. For a line &lt;LI&gt;SR|V3.0 that leaves 3.0,
    ''' which UploadDocument turns into 3 through Val and CInt.
    ''' </summary>
    Private Sub DecodeRemarks(ByVal Remarks As String, ByRef retRemarks As String, ByRef retVersion As String)
        Try
10:             If InStr(Remarks, "<p>message") > 0 Then
                'Success

20:                 retRemarks = "File created successfully"
30:                 retVersion = Mid(Remarks, InStr(Remarks, "vti_sourcecontrolversion"))
40:                 retVersion = Mid(retVersion, InStr(retVersion, vbLf) + 1)
50:                 retVersion = Mid(retVersion, 1, InStr(retVersion, vbLf) - 1)
60:                 retVersion = Mid(retVersion, Len("<LI>SR|V") + 1)
70:
            Else
80:                 retRemarks = "An error occurred while uploading file"
90:                 retVersion = ""
100:
            End If
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Updates only the fields passed: an omitted argument stays Nothing and keeps the previous
    ''' text, while an empty string clears it. Every call raises OnChange, even one with no
    ''' arguments.
    ''' </summary>
    Private Sub SetCurrentProcess(Optional ByVal Action As String = Nothing, Optional ByVal Source As String = Nothing, Optional ByVal Destination As String = Nothing)
        If IsNothing(Action) = False Then
            mCurrentStatus.mstrAction = Action
        End If

        If IsNothing(Source) = False Then
            mCurrentStatus.mstrSource = Source
        End If

        If IsNothing(Destination) = False Then
            mCurrentStatus.mstrDestination = Destination
        End If
        RaiseEvent OnChange(mCurrentStatus)
    End Sub

    ''' <summary>
    ''' Adds to the current item's steps and recomputes overall progress as the whole items already
    ''' done plus the current fraction. With overall 2.0 and a folder total of 4, one step gives 2 +
    ''' 1/4 = 2.25 and four steps give 3.0; the next item then starts its fraction above 3.
    ''' </summary>
    Private Sub AddCurrentCompleted(ByVal incVal As Double)
        ' Any runtime error in the arithmetic is ignored, and the event is still raised.
        On Error Resume Next
        mCurrentStatus.msngCurrentCompleted += incVal
        mCurrentStatus.msngOverallCompleted = Math.Floor(mCurrentStatus.msngOverallCompleted) + (mCurrentStatus.msngCurrentCompleted / mCurrentStatus.msngCurrentTotal)

        RaiseEvent OnChange(mCurrentStatus)
    End Sub

    ''' <summary>
    ''' The four write-only properties store the values a tracker caller sets before it calls
    ''' TrackMetadata.
    ''' </summary>
    WriteOnly Property ActionName() As String Implements IMetadataTracker.ActionName
        Set(ByVal Value As String)
            mstrActionName = Value
        End Set
    End Property

    WriteOnly Property ActionResult() As Integer Implements IMetadataTracker.ActionResult
        Set(ByVal Value As Integer)
            mintActionResult = Value
        End Set
    End Property

    WriteOnly Property ColumnName() As String Implements IMetadataTracker.ColumnName
        Set(ByVal Value As String)
            mstrColumnName = Value
        End Set
    End Property

    WriteOnly Property MetadataRemarks() As String Implements IMetadataTracker.MetadataRemarks
        Set(ByVal Value As String)
            mstrMetadataRemarks = Value
        End Set
    End Property

    ''' <summary>
    ''' Only a MetadataFetchError result is acted on: it is logged with the current library and
    ''' destination indexes, added to the column log, and marks the run as failed. Other results are
    ''' ignored.
    ''' </summary>
    Public Sub TrackMetadata() Implements IMetadataTracker.TrackMetadata
        Try
            If mintActionResult = MetadataColumnResultCode.MetadataFetchError Then
                ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, "Custom", mintActionResult, mstrMetadataRemarks, mobjLibrarySetting.Index, mobjDestinationLibrary.Index, mstrColumnName)
                mobjActivityLogWriter.AddColumnLog(mstrColumnName, "", mstrMetadataRemarks)
                mblnHasErrors = True
            End If
        Catch objException As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString(), System.Reflection.MethodInfo.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Fallback for users that cannot be resolved: only the CurrentlyLoggedOnUser option yields a
    ''' user, the destination's current user. DoNotExportFile and any other value return Nothing,
    ''' which leads to a recorded upload failure when it ends up as the user for an upload.
    ''' </summary>
    Private Function GetUserOnFailure() As SPUser
        Select Case mobjDestinationLibrary.ColumnSetting.UserNameFailureCase
            Case ColumnSetting.UserNameFailureCaseOption.DoNotExportFile
                Return Nothing
            Case ColumnSetting.UserNameFailureCaseOption.CurrentlyLoggedOnUser
                Return mSPListDest.ParentWeb.CurrentUser
            Case Else
                Return Nothing
        End Select
    End Function

End Class
