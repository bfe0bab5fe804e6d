' Records the progress of an export to SharePoint in two places: rows of an ADO database opened
' from the base file given to the constructor, and two CSV files appended under the log folder.
' Callers set the source and destination indexes on the public LogInfo. They then call one of the
' Add... wrappers, which clear LogInfo, set outcome fields, append a line to
' DetailedActivityLog.CSV and sometimes to ActivityErrors.CSV, and raise a counter on the matching
' destination-list row. Each database method opens its own recordset on one shared connection, so
' the constructor must run first and Dispose last. The Try blocks log errors through ErrorLogger
' instead of rethrowing them.
Imports System.IO
Imports System.Data.OleDb
Imports Pelvera.Application.Data
Imports Pelvera.Application.IO
Imports Pelvera.Application.Logging
Imports Pelvera.Application.Text

Public Class ActivityLog

    ''' <summary>
    ''' Folder that receives both CSV files; each file name is appended to it after a single
    ''' backslash.
    ''' </summary>
    Private mstrActivityLogPath As String
    Private mstrActivityLogBaseFile As String
    ''' <summary>
    ''' The one connection every recordset in this class is opened on; it is opened in the
    ''' constructor and closed only in Dispose.
    ''' </summary>
    Private madoCn As AdoConnection

    ''' <summary>
    ''' Current item record: the database methods read its SourceLibraryIndex and
    ''' DestinationLibraryIndex to find rows, and the two CSV writers format its fields into one
    ''' line.
    ''' </summary>
    Public LogInfo As LogInfo
    ''' <summary>
    ''' The connection is opened before LogInfo is created, so if opening throws, the error is
    ''' logged, construction still completes, and LogInfo stays Nothing.
    ''' </summary>
    Public Sub New(ByVal ActivityLogFilePath As String, ByVal ActivityLogBaseFile As String)

        Try
10:         mstrActivityLogPath = ActivityLogFilePath

20:         mstrActivityLogBaseFile = ActivityLogBaseFile

30:         madoCn = New AdoConnection(ActivityLogBaseFile)

40:         madoCn.Open()

            LogInfo = New LogInfo

        Catch ex As Exception
            ' Err.Erl reports the numbered label (10 to 40) of the statement that failed, which is
            ' why the body's statements carry labels.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Overwrites Remarks on the LibrarySourceLists_ToSharePoint row whose SNo equals the current
    ''' source index; the index is concatenated into the SQL unquoted, so it must be numeric, and
    ''' with no matching row the field assignment fails and is logged.
    ''' </summary>
    Public Sub SetSourceRemarks(ByVal Remarks As String)

        Dim madoRsSource As AdoRecordset
        Dim stradoRsSource As String

        stradoRsSource = "Select * from LibrarySourceLists_ToSharePoint Where [SNo]=" & LogInfo.SourceLibraryIndex

        Try
            madoRsSource = New AdoRecordset(madoCn)

            madoRsSource.Open(stradoRsSource)

            madoRsSource.Fields("Remarks") = Remarks

            madoRsSource.Update()

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description, stradoRsSource)

        Finally
            ' Closes the recordset only if it was created and actually opened, so a failed Open
            ' does not cause a second error in cleanup.
            If Not IsNothing(madoRsSource) Then
                If madoRsSource.IsRecordsetStateOpened Then
                    madoRsSource.Close()
                End If
            End If
            madoRsSource = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Sets the destination row's Remarks and zeroes, in the same Update, every counter that
    ''' UpdateStatistics, UpdateErrors, UpdateIgnored and UpdateFileCreated later add to.
    ''' </summary>
    Public Sub SetDestinationRemarks(ByVal Remarks As String)

        Dim madoRsDestination As AdoRecordset
        Dim stradoRsDestination As String

        ' Destination rows are keyed by the pair Source SNo and SNo, so both indexes must be set
        ' on LogInfo before this call.
        stradoRsDestination = "Select * from LibraryDestinationLists_ToSharePoint Where [Source SNo]=" & LogInfo.SourceLibraryIndex & " And [SNo]=" & LogInfo.DestinationLibraryIndex

        Try
            madoRsDestination = New AdoRecordset(madoCn)

            madoRsDestination.Open(stradoRsDestination)

            madoRsDestination.Fields("Remarks") = Remarks
            'Reset all counters to ZERO
            madoRsDestination.Fields("Total Folders") = 0
            madoRsDestination.Fields("Total Files") = 0
            madoRsDestination.Fields("Total Versions") = 0
            madoRsDestination.Fields("Total Size") = 0
            madoRsDestination.Fields("Files Created") = 0
            madoRsDestination.Fields("Versions Created") = 0
            madoRsDestination.Fields("Files Ignored") = 0
            madoRsDestination.Fields("Errors") = 0
            madoRsDestination.Fields("Uploaded Size") = 0

            madoRsDestination.Update()

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description, stradoRsDestination)

        Finally
            If Not IsNothing(madoRsDestination) Then
                If madoRsDestination.IsRecordsetStateOpened Then
                    madoRsDestination.Close()
                End If
            End If

            madoRsDestination = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Two modes on tblStatusLog: with the argument omitted it appends a new row holding only the
    ''' two indexes; with Remarks given it overwrites Remarks on the first row the query returns, so
    ''' the insert call must come first or there is nothing to update.
    ''' </summary>
    Public Sub SetStatus(Optional ByVal Remarks As String = Nothing)

        Dim madoRsStatusLog As AdoRecordset
        Dim stradoRsStatusLog As String

        stradoRsStatusLog = "Select * from tblStatusLog Where [Source Index]=" & LogInfo.SourceLibraryIndex & " And [Dest Index]=" & LogInfo.DestinationLibraryIndex

        Try
            madoRsStatusLog = New AdoRecordset(madoCn)

            madoRsStatusLog.Open(stradoRsStatusLog)
            ' Only Nothing selects the insert; an empty string "" takes the update branch.
            If IsNothing(Remarks) Then
                madoRsStatusLog.AddNew()
                madoRsStatusLog.Fields("Source Index") = LogInfo.SourceLibraryIndex
                madoRsStatusLog.Fields("Dest Index") = LogInfo.DestinationLibraryIndex
            Else
                madoRsStatusLog.Fields("Remarks") = Remarks
            End If
            madoRsStatusLog.Update()


        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description, stradoRsStatusLog)

        Finally
            If Not IsNothing(madoRsStatusLog) Then
                If madoRsStatusLog.IsRecordsetStateOpened Then
                    madoRsStatusLog.Close()
                End If
            End If
            madoRsStatusLog = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Counts one scanned item on the destination row. For a file, Total Versions or Total Files
    ''' rises by 1 and Total Size by dblSize / 1024; otherwise Total Folders rises by 1 and the size
    ''' is ignored. Example: a non-version file with dblSize 2048 gives Total Files +1 and Total
    ''' Size +2.
    ''' </summary>
    Public Sub UpdateStatistics(ByVal ABlnIsFile As Boolean, ByVal ABlnIsVersion As Boolean, ByVal dblSize As Double)

        Dim madoRsDestination As AdoRecordset
        Dim stradoRsDestination As String

        Try
            stradoRsDestination = "Select * from LibraryDestinationLists_ToSharePoint Where [Source SNo]=" & LogInfo.SourceLibraryIndex & " And [SNo]=" & LogInfo.DestinationLibraryIndex

            madoRsDestination = New AdoRecordset(madoCn)

            madoRsDestination.Open(stradoRsDestination)

            Dim strField As String

            If (ABlnIsFile) Then
                If (ABlnIsVersion) Then
                    strField = "Total Versions"
                Else
                    strField = "Total Files"
                End If
                madoRsDestination.Fields(strField) += 1
                strField = "Total Size"
                madoRsDestination.Fields(strField) += dblSize / 1024
            Else
                strField = "Total Folders"
                madoRsDestination.Fields(strField) += 1
            End If

            madoRsDestination.Update()
            madoRsDestination.Close()

            madoRsDestination = Nothing

        Catch MadoRsEx As AdoRecordsetException
            ' The three handlers differ only in the label text passed to the logger; none of them
            ' passes the SQL.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Recordset exception", Err.Number, Err.Description)

        Catch AdoFieldEx As AdoFieldException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Field exception", Err.Number, Err.Description)

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Appends one tblColumnLog row tying a column's name, data type and remarks to the current
    ''' source and destination indexes.
    ''' </summary>
    Public Sub AddColumnLog(ByVal ColumnName As String, ByVal DataType As String, ByVal Remarks As String)

        Dim madoRsColumnLog As AdoRecordset

        Try
            'Called when variety fields are created
            madoRsColumnLog = New AdoRecordset(madoCn)

            ' The condition 1=2 matches no row, so the recordset opens empty but with the table's
            ' columns, ready for AddNew.
            madoRsColumnLog.Open("Select * from tblColumnLog Where 1=2")
            madoRsColumnLog.AddNew()

            madoRsColumnLog.Fields("Source Index") = LogInfo.SourceLibraryIndex
            madoRsColumnLog.Fields("Dest Index") = LogInfo.DestinationLibraryIndex
            madoRsColumnLog.Fields("Column Name") = ColumnName
            madoRsColumnLog.Fields("Data Type") = DataType
            madoRsColumnLog.Fields("Remarks") = Remarks

            madoRsColumnLog.Update()
            madoRsColumnLog.Close()

            madoRsColumnLog = Nothing

        Catch MadoRsEx As AdoRecordsetException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Recordset exception", Err.Number, Err.Description)

        Catch AdoFieldEx As AdoFieldException
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Field exception", Err.Number, Err.Description)

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Appends one line to DetailedActivityLog.CSV, and File.AppendText creates the file if it is
    ''' missing. The columns run: source index, destination index, location index, source item
    ''' index, item SNo, version, source, destination, size, destination version, remarks. They are
    ''' separated by ", ", numbers are written bare, and text goes through DoubleQuotes. Size is
    ''' divided by 1024 before Common.GetSizeinUnits formats it.
    ''' </summary>
    Public Sub AddToDetailedLogFile()

        Dim DetailedLogFileTextStream As TextWriter

        Try
10:         DetailedLogFileTextStream = File.AppendText( _
            mstrActivityLogPath & "\" & _
            "DetailedActivityLog" & _
            ".CSV")

20:         DetailedLogFileTextStream.WriteLine(LogInfo.SourceLibraryIndex & ", " & LogInfo.DestinationLibraryIndex & ", " & LogInfo.DestinationLocationIndex & ", " & LogInfo.SourceLibraryItemIndex & ", " & _
            LogInfo.ItemSNo & ", " & LogInfo.VersionNumber & ", " & DoubleQuotes(LogInfo.Source) & ", " & DoubleQuotes(LogInfo.Destination) & ", " & DoubleQuotes(Common.GetSizeinUnits(LogInfo.Size / 1024)) & ", " & DoubleQuotes(LogInfo.DestinationVersionNumber) & ", " & DoubleQuotes(LogInfo.Remarks))

30:         DetailedLogFileTextStream.Close()

        Catch ex As Exception
            ' Err.Erl names the label 10, 20 or 30 of the failing step: opening, writing or
            ' closing the file.
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Writes the same eleven columns as the detailed log into ActivityErrors.CSV, except that the
    ''' last column holds LogInfo.RPCError instead of Remarks.
    ''' </summary>
    Public Sub AddToErrorLogFile()

        Dim ErrorLogFileTextStream As TextWriter

        Try
10:         ErrorLogFileTextStream = File.AppendText( _
            mstrActivityLogPath & "\" & _
            "ActivityErrors" & _
            ".CSV")

20:         ErrorLogFileTextStream.WriteLine(LogInfo.SourceLibraryIndex & ", " & LogInfo.DestinationLibraryIndex & ", " & LogInfo.DestinationLocationIndex & ", " & LogInfo.SourceLibraryItemIndex & ", " & _
            LogInfo.ItemSNo & ", " & LogInfo.VersionNumber & ", " & DoubleQuotes(LogInfo.Source) & ", " & DoubleQuotes(LogInfo.Destination) & ", " & DoubleQuotes(Common.GetSizeinUnits(LogInfo.Size / 1024)) & ", " & DoubleQuotes(LogInfo.DestinationVersionNumber) & ", " & DoubleQuotes(LogInfo.RPCError))


30:         ErrorLogFileTextStream.Close()


        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)

        End Try

    End Sub


    ''' <summary>
    ''' Adds one to Errors on the current destination row; the other counters are untouched.
    ''' </summary>
    Public Sub UpdateErrors()

        Dim madoRsDestination As AdoRecordset
        Dim stradoRsDestination As String

        stradoRsDestination = "Select * from LibraryDestinationLists_ToSharePoint Where [Source SNo]=" & LogInfo.SourceLibraryIndex & " And [SNo]=" & LogInfo.DestinationLibraryIndex

        Try
            madoRsDestination = New AdoRecordset(madoCn)

            madoRsDestination.Open(stradoRsDestination)

            madoRsDestination.Fields("Errors") += 1

            madoRsDestination.Update()

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description, stradoRsDestination)

        Finally
            If Not IsNothing(madoRsDestination) Then
                If madoRsDestination.IsRecordsetStateOpened Then
                    madoRsDestination.Close()
                End If
            End If

            madoRsDestination = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Adds one to Files Ignored on the current destination row.
    ''' </summary>
    Public Sub UpdateIgnored()

        Dim madoRsDestination As AdoRecordset
        Dim stradoRsDestination As String

        stradoRsDestination = "Select * from LibraryDestinationLists_ToSharePoint Where [Source SNo]=" & LogInfo.SourceLibraryIndex & " And [SNo]=" & LogInfo.DestinationLibraryIndex

        Try
            madoRsDestination = New AdoRecordset(madoCn)

            madoRsDestination.Open(stradoRsDestination)

            madoRsDestination.Fields("Files Ignored") += 1

            madoRsDestination.Update()

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description, stradoRsDestination)

        Finally
            If Not IsNothing(madoRsDestination) Then
                If madoRsDestination.IsRecordsetStateOpened Then
                    madoRsDestination.Close()
                End If
            End If

            madoRsDestination = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Picks the counter from the start of LogInfo.Remarks: "File created successfully" or "File
    ''' overwritten" selects Files Created, and any other text selects Versions Created. Size / 1024
    ''' is added to Uploaded Size either way. Example: Remarks "File overwritten" with Size 5120
    ''' gives Files Created +1 and Uploaded Size +5.
    ''' </summary>
    Public Sub UpdateFileCreated()

        Dim madoRsDestination As AdoRecordset
        Dim strField As String
        Dim stradoRsDestination As String

        ' This test runs before the Try, so Remarks must not be Nothing; StartsWith is
        ' case-sensitive, so "file created" would count as a version.
        If LogInfo.Remarks.StartsWith("File created successfully") OrElse LogInfo.Remarks.StartsWith("File overwritten") Then
            strField = "Files Created"
        Else
            strField = "Versions Created"
        End If

        stradoRsDestination = "Select * from LibraryDestinationLists_ToSharePoint Where [Source SNo]=" & LogInfo.SourceLibraryIndex & " And [SNo]=" & LogInfo.DestinationLibraryIndex

        Try
            madoRsDestination = New AdoRecordset(madoCn)

            madoRsDestination.Open(stradoRsDestination)

            madoRsDestination.Fields(strField) += 1
            madoRsDestination.Fields("Uploaded Size") += LogInfo.Size / 1024

            madoRsDestination.Update()

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, "Exception", Err.Number, Err.Description, stradoRsDestination)

        Finally
            If Not IsNothing(madoRsDestination) Then
                If madoRsDestination.IsRecordsetStateOpened Then
                    madoRsDestination.Close()
                End If
            End If

            madoRsDestination = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes to both CSV files and adds to Errors, then clears LogInfo again so the next item does
    ''' not inherit these values.
    ''' </summary>
    Public Sub AddNonFileError(ByVal Remarks As String, _
                                    ByVal RPCResult As String)
        'In the case of site columns / Taxonomy

        LogInfo.Clear()

        LogInfo.DestinationVersionNumber = 0
        LogInfo.SetError(Remarks, RPCResult)

        AddToDetailedLogFile()
        AddToErrorLogFile()
        UpdateErrors()

        LogInfo.Clear()
    End Sub

    ''' <summary>
    ''' A folder result only reaches the detailed CSV; folder counts come from UpdateStatistics
    ''' instead.
    ''' </summary>
    Public Sub AddFolderCreated(ByVal IsAlreadyExists As Boolean)

        LogInfo.Clear()

        LogInfo.DestinationVersionNumber = 0
        ' IIf evaluates both strings and returns Object, which is converted back to String on
        ' assignment.
        LogInfo.Remarks = IIf(IsAlreadyExists, "Folder already exists", "Folder created successfully")

        AddToDetailedLogFile()

        LogInfo.Clear()

    End Sub

    ''' <summary>
    ''' When both flags are set, the already-exists reason wins; with neither flag set, the reason
    ''' given is a checkout by a different user. The outcome goes to the detailed CSV and to Files
    ''' Ignored.
    ''' </summary>
    Public Sub AddFileIgnored(ByVal BlnAlreadyExists As Boolean, ByVal BlnCheckedOutByCurrentUser As Boolean)
        LogInfo.Clear()

        LogInfo.DestinationVersionNumber = 0
        LogInfo.Result = 0

        If BlnAlreadyExists Then
            LogInfo.Remarks = "Ignored: File already exists."
        ElseIf BlnCheckedOutByCurrentUser Then
            LogInfo.Remarks = "Ignored: File is checkedout by current user."
        Else
            LogInfo.Remarks = "Ignored: File is checkedout by different user."
        End If

        AddToDetailedLogFile()
        UpdateIgnored()

        LogInfo.Clear()
    End Sub

    ''' <summary>
    ''' Has the same effect as AddNonFileError: a detailed line, an error line, one more Errors, and
    ''' LogInfo cleared afterwards.
    ''' </summary>
    Public Sub AddFileFailedWhilePreparing(ByVal Remarks As String, _
                                    ByVal RPCResult As String)

        LogInfo.Clear()

        LogInfo.DestinationVersionNumber = 0
        LogInfo.SetError(Remarks, RPCResult)

        AddToDetailedLogFile()
        AddToErrorLogFile()
        UpdateErrors()

        LogInfo.Clear()

    End Sub

    ''' <summary>
    ''' Unlike the other wrappers it does not clear LogInfo afterwards, so values written into it
    ''' after this call remain for the next call; both version numbers are logged as 0.
    ''' </summary>
    Public Sub AddFileEntry()

        LogInfo.Clear()

        LogInfo.VersionNumber = 0
        LogInfo.DestinationVersionNumber = 0

        AddToDetailedLogFile()
    End Sub

    ''' <summary>
    ''' Like AddFileFailedWhilePreparing, but the given size is stored after SetError, so the size
    ''' column shows dblSize / 1024 formatted.
    ''' </summary>
    Public Sub AddFileErrorWhileCollectingData(ByVal Remarks As String, _
                                    ByVal RPCResult As String, _
                                    ByVal dblSize As Double)

        LogInfo.Clear()

        LogInfo.DestinationVersionNumber = 0
        LogInfo.SetError(Remarks, RPCResult)
        LogInfo.Size = dblSize

        AddToDetailedLogFile()
        AddToErrorLogFile()
        UpdateErrors()

        LogInfo.Clear()

    End Sub


    ''' <summary>
    ''' Writes to both CSV files but does not call UpdateErrors, so metadata errors never appear in
    ''' the destination row's Errors count.
    ''' </summary>
    Public Sub AddFileMetadataError(ByVal Remarks As String, _
                                    ByVal RPCResult As String)

        LogInfo.Clear()

        LogInfo.DestinationVersionNumber = 0
        LogInfo.SetError(Remarks, RPCResult)

        AddToDetailedLogFile()
        AddToErrorLogFile()

        LogInfo.Clear()

    End Sub


    ''' <summary>
    ''' The Remarks text passed here decides, in UpdateFileCreated, whether Files Created or
    ''' Versions Created is incremented.
    ''' </summary>
    Public Sub AddFileCreated(ByVal Remarks As String, _
                              ByVal dblSize As Double, _
                              ByVal DestinationVersion As Integer)

        LogInfo.Clear()

        LogInfo.Remarks = Remarks
        LogInfo.Size = dblSize
        LogInfo.DestinationVersionNumber = DestinationVersion

        AddToDetailedLogFile()
        UpdateFileCreated()

        LogInfo.Clear()

    End Sub

    ''' <summary>
    ''' Builds a two-line "Failed: ..." remark with vbCrLf, so the remark column of the CSV line
    ''' contains a line break; the parsed message alone becomes the RPC error column.
    ''' </summary>
    Public Sub AddFileUploadFailed(ByVal RPCResult As String, _
                                   ByVal dblSize As Double)


        LogInfo.Clear()

        Dim strError As String

        ' ParseRPCResult runs outside any Try, so an exception raised inside it reaches the
        ' caller.
        strError = ParseRPCResult(RPCResult)
        LogInfo.SetError("Failed: the following error occurred while uploading" & vbCrLf & strError, strError)

        LogInfo.Size = dblSize
        LogInfo.DestinationVersionNumber = 0

        AddToDetailedLogFile()
        AddToErrorLogFile()
        UpdateErrors()

        LogInfo.Clear()

    End Sub

    ''' <summary>
    ''' A plain method rather than an IDisposable implementation, so a Using block will not call it.
    ''' Afterwards madoCn and LogInfo are Nothing and no other member should be used.
    ''' </summary>
    Public Sub Dispose()

        Try
10:         madoCn.Close()
20:         madoCn = Nothing

30:         LogInfo = Nothing

        Catch ex As Exception
            ErrorLogger.ActiveErrorLogWriter.WriteToLog(Me.GetType.ToString, System.Reflection.MethodBase.GetCurrentMethod.Name, Err.Erl, Err.Number, Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Reduces an RPC reply to its message text. A reply without "&lt;p&gt;status=" or without
    ''' "&lt;li&gt;msg=" is returned unchanged. Otherwise the text runs from just after
    ''' "&lt;li&gt;msg=" up to the next "&lt;li&gt;", minus the one character in front of it, or to
    ''' the end when no "&lt;li&gt;" follows. For example, "...&lt;li&gt;msg=Access denied" &amp;
    ''' vbLf &amp; "&lt;li&gt;..." gives "Access denied".
    ''' </summary>
    Private Function ParseRPCResult(ByVal RPCResult As String) As String

        ' InStr returns a 1-based position or 0 when the text is absent; both markers must be
        ' present before any cutting starts.
        If InStr(RPCResult, "<p>status=") = 0 Or InStr(RPCResult, "<li>msg=") = 0 Then
            ParseRPCResult = RPCResult
            Exit Function
        End If

        ' After the first cut the string starts with "<li>msg=", so the first "=" found next is
        ' the one in "msg=" and the second cut keeps only the message and what follows it.
        ParseRPCResult = Mid(RPCResult, InStr(RPCResult, "<li>msg="))
        ParseRPCResult = Mid(ParseRPCResult, InStr(ParseRPCResult, "=") + 1)

        ' The length InStr - 2 drops the "<li>" and one character before it. Math.Max keeps the
        ' length from going negative: "<li>x" gives InStr 1, a length of max(-1, 0) = 0, and an
        ' empty result.
        If InStr(ParseRPCResult, "<li>") > 0 Then ParseRPCResult = Mid(ParseRPCResult, 1, Math.Max(InStr(ParseRPCResult, "<li>") - 2, 0))

    End Function

End Class
