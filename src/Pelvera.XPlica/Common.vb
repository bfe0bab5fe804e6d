Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Pelvera.Application.Data
Imports Pelvera.Windows.Stubs

''' <summary>
''' Product details, name rules and helpers that every part uses.
''' </summary>
Public Module Common

#Region " Product "

    ''' <summary>
    ''' Names, version and the licence as the licence store answers it; the licence fields are
    ''' read from the store on every call.
    ''' </summary>
    Public NotInheritable Class Product

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ShortName() As String
            Get
                Return "XPlica"
            End Get
        End Property

        Public Shared ReadOnly Property FullName() As String
            Get
                Return "Pelvera XPlica"
            End Get
        End Property

        ''' <summary>Major.minor.build of the running program.</summary>
        Public Shared ReadOnly Property Version() As String
            Get
                Dim program As Reflection.Assembly = Reflection.Assembly.GetEntryAssembly()
                If program Is Nothing Then
                    program = GetType(Common).Assembly
                End If
                Return program.GetName().Version.ToString(3)
            End Get
        End Property

        Public Shared ReadOnly Property CopyRight() As String
            Get
                Return "Copyright © Pelvera. All rights reserved."
            End Get
        End Property

        Public Shared ReadOnly Property Contact() As String
            Get
                Return "Email: support@vendor.example   Web: www.vendor.example"
            End Get
        End Property

        ''' <summary>"Multi License", "Single License", "NFR License", "Evaluation Copy", or "" without a licence.</summary>
        Public Shared ReadOnly Property LicenseType() As String
            Get
                Dim license As LicenseInfo = LicenseStore.Current
                If license Is Nothing Then Return ""
                Return license.Type
            End Get
        End Property

        Public Shared ReadOnly Property LicenseDisplayName() As String
            Get
                Dim license As LicenseInfo = LicenseStore.Current
                If license Is Nothing Then Return ""
                Return license.DisplayName
            End Get
        End Property

        Public Shared ReadOnly Property LicenseDescription() As String
            Get
                Dim license As LicenseInfo = LicenseStore.Current
                If license Is Nothing Then Return ""
                Return license.Description
            End Get
        End Property

        Public Shared ReadOnly Property CustomerName() As String
            Get
                Dim license As LicenseInfo = LicenseStore.Current
                If license Is Nothing Then Return ""
                Return license.CustomerName
            End Get
        End Property

        ''' <summary>Which day of the licence period today is, counting its first day as 1.</summary>
        Public Shared ReadOnly Property EvalNthDay() As String
            Get
                Dim license As LicenseInfo = LicenseStore.Current
                If license Is Nothing Then Return "0"
                Return CStr(DateDiff(DateInterval.Day, license.StartDate.Date, Today) + 1)
            End Get
        End Property

        ''' <summary>Length of the licence period in days.</summary>
        Public Shared ReadOnly Property EvalTotalPeriod() As String
            Get
                Dim license As LicenseInfo = LicenseStore.Current
                If license Is Nothing Then Return "0"
                Return CStr(license.TotalDays)
            End Get
        End Property

        ''' <summary>
        ''' True without a licence, and when today lies after the last day of a licence period.
        ''' </summary>
        Public Shared ReadOnly Property IsEvalPeriodExpired() As Boolean
            Get
                Dim license As LicenseInfo = LicenseStore.Current
                If license Is Nothing Then Return True
                If license.TotalDays <= 0 Then Return False
                Return CInt(EvalNthDay) > license.TotalDays
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Checks the licence again. With showMessages, a missing or expired licence is told in a
    ''' message box; activate asks for activation, which the licence store never grants.
    ''' </summary>
    Public Sub CheckEval(ByVal showMessages As Boolean, ByVal activate As Boolean)
        If Not showMessages Then Return
        If Product.LicenseType.Trim.Length = 0 Then
            MessageBox.Show(IIf(activate, "The product could not be activated. ", "").ToString() & _
                            "No license was found for " & Product.ShortName & ".", Product.ShortName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ElseIf Product.IsEvalPeriodExpired Then
            MessageBox.Show("Your " & Product.LicenseDisplayName & " has expired.", Product.ShortName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#End Region

#Region " Names "

    Private Const MaxTaskNameLength As Integer = 100
    Private Const InvalidFileNameCharacters As String = "\/:*?""<>|"
    ' Jet does not allow these in a field name.
    Private Const InvalidFieldNameCharacters As String = ".!`[]"
    Private Const MaxFieldNameLength As Integer = 64

    ''' <summary>
    ''' False when the name is empty or holds one of \ / : * ? " &lt; &gt; | or a control character.
    ''' </summary>
    Public Function IsValidFileName(ByVal fileName As String) As Boolean
        If fileName Is Nothing OrElse fileName.Length = 0 Then Return False
        For Each character As Char In fileName
            If InvalidFileNameCharacters.IndexOf(character) >= 0 OrElse AscW(character) < 32 Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Checks a new task's name (trimmed): not empty, at most 100 characters, not "." or "..",
    ''' not starting with ".", not the name of an existing task, and a valid file name. With
    ''' showMessages the first broken rule is told in a message box over owner.
    ''' </summary>
    Public Function IsValidTaskName(ByVal taskName As String, ByVal showMessages As Boolean, ByVal owner As IWin32Window, ByVal caption As String) As Boolean
        Dim name As String = IIf(taskName Is Nothing, "", taskName).ToString().Trim()
        Dim message As String = Nothing

        If name.Length = 0 Then
            message = "Enter a valid task name."
        ElseIf name.Length > MaxTaskNameLength Then
            message = "Task name cannot exceed 100 characters."
        ElseIf name = "." Or name = ".." Then
            message = "Task name cannot be '.' or '..'" & vbCrLf & vbCrLf & "Enter a valid task name"
        ElseIf name.StartsWith(".") Then
            message = "Task name should not start with '.'" & vbCrLf & vbCrLf & "Enter a valid task name"
        ElseIf Not IsValidFileName(name) Then
            message = String.Format("The {0} cannot contain any of the following characters:" & vbCrLf & vbTab & " \ / : * ? "" < > |", "task name")
        ElseIf TaskManagerBase.IsTaskExists(name) Then
            message = "A task with name '" & name & "' already exists." & vbCrLf & vbCrLf & "Enter a different task name."
        End If

        If message Is Nothing Then Return True
        If showMessages Then
            MessageBox.Show(owner, message, caption, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        Return False
    End Function

    ''' <summary>The name with each character that a file name cannot hold replaced by "_".</summary>
    Public Function GetValidFileName(ByVal fileName As String) As String
        Dim result As New StringBuilder(IIf(fileName Is Nothing, "", fileName).ToString())
        For index As Integer = 0 To result.Length - 1
            If InvalidFileNameCharacters.IndexOf(result(index)) >= 0 OrElse AscW(result(index)) < 32 Then
                result(index) = "_"c
            End If
        Next
        Return result.ToString()
    End Function

    ''' <summary>
    ''' A column name that a metadata file (Jet table or sheet) accepts: . ! ` [ ] and control
    ''' characters become "_", leading spaces go, and it is cut to 64 characters.
    ''' </summary>
    Public Function GetValidFieldName(ByVal fieldName As String) As String
        Dim result As New StringBuilder(IIf(fieldName Is Nothing, "", fieldName).ToString().TrimStart())
        For index As Integer = 0 To result.Length - 1
            If InvalidFieldNameCharacters.IndexOf(result(index)) >= 0 OrElse AscW(result(index)) < 32 Then
                result(index) = "_"c
            End If
        Next
        If result.Length > MaxFieldNameLength Then
            result.Length = MaxFieldNameLength
        End If
        If result.Length = 0 Then
            Return "_"
        End If
        Return result.ToString()
    End Function

    ''' <summary>
    ''' The column name as the FrontPage RPC meta_info expects it: the _xHHHH_ escapes of an
    ''' internal name read back as their characters, e.g. "My_x0020_Column" as "My Column".
    ''' </summary>
    Public Function GetRpcInternalName(ByVal internalName As String) As String
        If internalName Is Nothing Then Return ""
        Return Xml.XmlConvert.DecodeName(internalName)
    End Function

    ''' <summary>
    ''' The characters that a FrontPage RPC value carries behind a backslash; the backslash comes
    ''' first so that the escapes added for the others are not escaped again.
    ''' </summary>
    Public ReadOnly Property InvalidRpcCharacters() As String()
        Get
            Return New String() {"\", ";", "|", "[", "]", "="}
        End Get
    End Property

#End Region

#Region " Sizes and dates "

    ''' <summary>
    ''' A size given in kilobytes, in the largest unit that keeps it at 1 or more: KB, MB, GB or
    ''' TB, with two decimals, e.g. 1536 gives "1.50 MB".
    ''' </summary>
    Public Function GetSizeinUnits(ByVal sizeInKB As Double) As String
        Dim units() As String = {"KB", "MB", "GB", "TB"}
        Dim unitIndex As Integer = 0
        Dim size As Double = sizeInKB
        While Math.Abs(size) >= 1024 AndAlso unitIndex < units.Length - 1
            size = size / 1024
            unitIndex += 1
        End While
        Return Format(size, "0.00") & " " & units(unitIndex)
    End Function

    ''' <summary>
    ''' A date as a Jet date literal reads it between # signs: month first, with the time.
    ''' </summary>
    Public Function FormatDate(ByVal value As Date) As String
        Return value.ToString("MM\/dd\/yyyy HH\:mm\:ss", CultureInfo.InvariantCulture)
    End Function

#End Region

#Region " Task history "

    ''' <summary>
    ''' Deletes the activity log folder of one run with all it holds. True when the folder is gone
    ''' (or was never there); with showMessages a failure is told in a message box.
    ''' </summary>
    Public Function DeleteTaskHistoryFolder(ByVal activityLogPath As String, ByVal showMessages As Boolean) As Boolean
        Try
            If activityLogPath IsNot Nothing AndAlso activityLogPath.Trim.Length > 0 AndAlso Directory.Exists(activityLogPath) Then
                Directory.Delete(activityLogPath, True)
            End If
            Return True
        Catch ex As Exception
            ErrorLog.WriteToLog("Common", "DeleteTaskHistoryFolder", activityLogPath, ex.Message)
            If showMessages Then
                MessageBox.Show("Unable to delete the activity log folder '" & activityLogPath & "'." & vbCrLf & vbCrLf & ex.Message, _
                                Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the TaskHistory row of one run, found by task name and start time (to the second),
    ''' through a connection the caller has opened.
    ''' </summary>
    Public Function DeleteTaskHistory(ByVal taskName As String, ByVal startTime As Date, ByVal connection As AdoConnection) As Boolean
        Dim fromTime As Date = startTime.AddTicks(-(startTime.Ticks Mod TimeSpan.TicksPerSecond))
        Try
            connection.Execute("DELETE FROM TaskHistory WHERE [Task Name] = @p0 AND [Start Time] >= @p1 AND [Start Time] < @p2", _
                               taskName, fromTime, fromTime.AddSeconds(1))
            Return True
        Catch ex As Exception
            ErrorLog.WriteToLog("Common", "DeleteTaskHistory", taskName, ex.Message)
            Return False
        End Try
    End Function

#End Region

#Region " Windows "

    ''' <summary>How an account name was found (SID_NAME_USE of Windows).</summary>
    Public Enum SID_NAME_USE
        SidTypeUser = 1
        SidTypeGroup
        SidTypeDomain
        SidTypeAlias
        SidTypeWellKnownGroup
        SidTypeDeletedAccount
        SidTypeInvalid
        SidTypeUnknown
        SidTypeComputer
    End Enum

    ''' <summary>
    ''' The SID of an account, in the two-call form of Windows: first with no buffer to learn the
    ''' sizes (last error 122), then with buffers of those sizes.
    ''' </summary>
    Public Function LookupAccountName(ByVal systemName As String, ByVal accountName As String, ByVal sid As Byte(), ByRef cbSid As UInteger, ByVal referencedDomainName As StringBuilder, ByRef cchReferencedDomainName As UInteger, ByRef peUse As SID_NAME_USE) As Boolean
        Dim use As Integer = CInt(peUse)
        Dim found As Boolean = Accounts.LookupAccountName(systemName, accountName, sid, cbSid, referencedDomainName, cchReferencedDomainName, use)
        peUse = CType(use, SID_NAME_USE)
        Return found
    End Function

    ''' <summary>The string form of a SID, in memory the caller frees with LocalFree.</summary>
    Public Function ConvertSidToStringSid(ByVal sid As Byte(), ByRef stringSid As IntPtr) As Boolean
        Return Accounts.ConvertSidToStringSid(sid, stringSid)
    End Function

    Public Function LocalFree(ByVal memory As IntPtr) As IntPtr
        Return Accounts.LocalFree(memory)
    End Function

    Public Function LockWindowUpdate(ByVal windowHandle As Integer) As Boolean
        Return Accounts.LockWindowUpdate(windowHandle)
    End Function

#End Region

End Module
