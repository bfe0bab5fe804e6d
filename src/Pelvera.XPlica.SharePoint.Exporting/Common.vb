' Builds and sends document uploads to a SharePoint site over the author.dll RPC endpoint, with
' the file's system fields and custom column values packed into one form-encoded request. Callers
' fill a Metadata collection through DocumentUploader.MetaData, set SiteURL, FileURL and
' Credentials, and then call Upload. Upload first calls GetServerVersion, which makes its own
' request to the same endpoint, and puts the version it gets into the method string. It then
' appends the escaped metadata, streams the file bytes after the header line, and reads the HTML
' reply to decide whether the upload succeeded.
Imports System.Net
Imports Microsoft.SharePoint
Imports Pelvera.XPlica.Core
Imports Pelvera.XPlica.FileSystem.Exporting

Friend Enum ItemType
    None
    File
    Folder
End Enum


''' <summary>
''' One metadata entry in the form GetMetadata writes out as ";name;type|value", with ColumnType
''' placed into the request without URL-encoding.
''' </summary>
Public Structure SharePointColumn
    Public ColumnInternalName As String
    Public ColumnType As String
    Public ColumnValue As String
End Structure


#Region "Class to create the DocumentMetadata"
''' <summary>
''' Class to Create Document Metadata
''' </summary>
Public Class Metadata
    Inherits CollectionBase
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1043:UseIntegralOrStringArgumentForIndexers")> _
    Default Public ReadOnly Property Item(ByVal Index As Integer) As SharePointColumn
        Get
            ' The cast unboxes the stored structure, so callers get a copy, and an index outside
            ' the list throws from the underlying ArrayList.
            Return CType(InnerList(Index), SharePointColumn)
        End Get
    End Property
    ''' <summary>
    ''' This function will be used to Add MetaData to collection Object
    ''' </summary>
    Public Function Add(ByVal objColumn As Column, ByVal ColumnValue As Object) As SharePointColumn
        Dim strDateValue As String
        Dim objSharePointColumn As SharePointColumn
        Try
            Dim errPosition As Integer = 10
            Dim dtDateValue As DateTime
            Dim typ As SPFieldType
            objSharePointColumn = New SharePointColumn
            errPosition = 20
            ' The Title column is sent under the system name vti_title rather than its own
            ' internal name.
            If objColumn.InternalName = "Title" Then
                errPosition = 30
                objSharePointColumn.ColumnInternalName = "vti_title"
                errPosition = 40
            Else
                errPosition = 50
                objSharePointColumn.ColumnInternalName = objColumn.InternalName
                errPosition = 60
            End If
            errPosition = 70
            ' This type code is kept for every column except DateTime columns, which are switched
            ' to "SW" below.
            objSharePointColumn.ColumnType = objColumn.FPSEDataType
            errPosition = 80
            typ = objColumn.DataType
            Select Case typ
                Case SPFieldType.DateTime
                    objSharePointColumn.ColumnType = "SW"
                    errPosition = 100
                    ' The value must be a DateTime or convertible to one, or the cast throws and
                    ' nothing is added.
                    dtDateValue = CType(ColumnValue, DateTime)
                    ' The literal Z is appended to the value as given, with no time-zone
                    ' conversion here, so a value at 14:05:09 becomes "...T14:05:09Z".
                    strDateValue = dtDateValue.ToString("yyyy'-'MM'-'dd'T'HH':'mm':'ss'Z'")

                    errPosition = 110
                    objSharePointColumn.ColumnValue = strDateValue
                    errPosition = 120
                Case Else
                    errPosition = 130
                    ' A Nothing ColumnValue throws here, and the exception reaches the caller
                    ' through the rethrow below.
                    objSharePointColumn.ColumnValue = ColumnValue.ToString()
            End Select
            ' If any earlier step throws, nothing is added and the exception is passed to the
            ' caller.
            Me.InnerList.Add(objSharePointColumn)
        Catch Exp As Exception
            ' A bare Throw rethrows with the original stack trace.
            Throw
        End Try
        Return objSharePointColumn
    End Function

    ''' <summary>
    ''' Adds an entry with a caller-supplied type code instead of reading it from a column
    ''' definition, and stores the entry unescaped, because escaping happens later in GetMetadata.
    ''' </summary>
    Public Function Addxyz(ByVal ColumnInternalName As String, ByVal ColumnType As String, ByVal ColumnValue As Object) As SharePointColumn
        Dim objSharePointColumn As New SharePointColumn
        objSharePointColumn.ColumnInternalName = ColumnInternalName
        objSharePointColumn.ColumnType = ColumnType
        ' A type code starting with "T" marks a date, as with the TR system fields in Upload, and
        ' the value is written in the same "dd MMM yyyy HH:mm:ss -0000" shape as
        ' FormatDateForSystemFields, using invariant-culture month names.
        If ColumnType.StartsWith("T") Then
            objSharePointColumn.ColumnValue = CType(ColumnValue, DateTime).ToString("dd MMM yyyy HH':'mm':'ss '-0000'", System.Globalization.CultureInfo.InvariantCulture)
        Else
            ' For other types the value must already be a String or convert to one.
            objSharePointColumn.ColumnValue = CType(ColumnValue, String)
        End If
        Me.InnerList.Add(objSharePointColumn)
        Return objSharePointColumn
    End Function


End Class
#End Region


#Region "Class to upload the document"

Public Class DocumentUploader

    Private mstrSiteURL As String
    Private mstrFileURL As String
    Private mObjCredentials As ICredentials
    ''' <summary>
    ''' Created once in the constructor, so MetaData is never Nothing until Dispose clears it.
    ''' </summary>
    Private mObjMetadata As Metadata

    Public Property SiteURL() As String
        Get
            Return mstrSiteURL
        End Get
        Set(ByVal value As String)
            mstrSiteURL = value
            ' Every change of the site address is written to the active error log.
            Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("DocumentUploader", "SiteURL", "CUSTOM", value)
        End Set
    End Property

    Public Property FileURL() As String
        Get
            Return mstrFileURL
        End Get
        Set(ByVal value As String)
            mstrFileURL = value
            Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("DocumentUploader", "FileURL", "CUSTOM", value)
        End Set
    End Property

    Public ReadOnly Property MetaData() As Metadata
        Get
            Return mObjMetadata
        End Get
    End Property

    Public Property Credentials() As ICredentials
        Get
            Return mObjCredentials
        End Get
        Set(ByVal value As ICredentials)
            mObjCredentials = value
        End Set
    End Property

    Public Sub New()
        mObjMetadata = New Metadata
    End Sub

    Public Sub Dispose()
        mObjMetadata = Nothing
    End Sub

    Public Function Upload(ByVal Content As System.IO.Stream, ByVal createdBy As String, _
        ByVal modifiedBy As String, ByVal timeCreated As DateTime, ByVal timeLastModified As DateTime, _
        ByVal comments As String, ByRef strPostData As String, ByRef strResult As String) As Boolean

        ' Both this method and GetServerVersion post to this same endpoint under the site.
        Dim strTargetURL As String = mstrSiteURL & "/_vti_bin/_vti_aut/author.dll"

        ' GetServerVersion runs a separate request here, before any upload data is sent, and if it
        ' fails the method string ends in an empty version.
        strPostData = "method=put+document:" & GetServerVersion()
        strPostData += "&service_name=/"
        ' The overwrite option replaces an existing file, and createdir creates missing folders in
        ' the target path.
        strPostData += "&put_option=overwrite,createdir,migrationsemantics"
        strPostData += "&comment=" & System.Web.HttpUtility.UrlEncode(comments)
        strPostData += "&keep_checked_out=false"
        ' The file path is escaped for RPC first and URL-encoded after that, and the same order is
        ' used for every value below.
        strPostData += "&document=[document_name=" & System.Web.HttpUtility.UrlEncode(ReplaceInvalidCharacters(mstrFileURL))

        strPostData += ";meta_info=["
        ' Both timestamps are converted to UTC before formatting, because
        ' FormatDateForSystemFields writes a fixed -0000 offset.
        strPostData += "vti_timecreated;TR|" & System.Web.HttpUtility.UrlEncode(FormatDateForSystemFields(timeCreated.ToUniversalTime))
        strPostData += ";vti_author;SR|" & System.Web.HttpUtility.UrlEncode(ReplaceInvalidCharacters(createdBy))
        strPostData += ";vti_timelastmodified;TR|" & System.Web.HttpUtility.UrlEncode(FormatDateForSystemFields(timeLastModified.ToUniversalTime))
        strPostData += ";vti_modifiedby;SR|" & System.Web.HttpUtility.UrlEncode(ReplaceInvalidCharacters(modifiedBy))

        ' Custom columns follow the four system fields inside the same meta_info list, and the
        ' result is an empty string when the collection is empty.
        strPostData += GetMetadata()
        ' The closing brackets and newline end the form-encoded header, and the raw file bytes are
        ' written right after it in the same request body.
        strPostData += "]]" & vbLf

        Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("DocumentUploader", "Upload", "CUSTOM", strPostData)

        Dim strData As Byte()
        Dim intRead As Integer
        Dim intBytesRead As Integer
        Dim lData As Long
        Dim ascii As New System.Text.ASCIIEncoding
        Dim strm As IO.Stream
        Dim reader As IO.StreamReader
        Dim resp As HttpWebResponse
        Dim req As HttpWebRequest
        Dim tBuf() As Byte

        strData = ascii.GetBytes(strPostData)
        ' The character count is used as the byte count, which is valid because ASCII gives one
        ' byte per character.
        lData = strPostData.Length

        Try
            req = CType(HttpWebRequest.Create(strTargetURL), HttpWebRequest)
            req.ServicePoint.Expect100Continue = True

            req.Method = "POST"
            req.ContentType = "application/x-www-form-urlencoded"
            req.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")
            req.Credentials = mObjCredentials
            ' The proxy gets the same credentials as the site.
            req.Proxy.Credentials = mObjCredentials

            strm = req.GetRequestStream
            intRead = 0
            ' The header is written in 4096-byte chunks, so a 9000-byte header goes out as 4096,
            ' 4096 and then 808 bytes.
            While lData > 0
                If lData > 4096 Then
                    strm.Write(strData, intRead, 4096)
                    lData -= 4096
                    intRead += 4096
                Else
                    strm.Write(strData, intRead, CInt(lData))
                    Exit While
                End If
            End While
            If Not IsNothing(Content) Then
                ' ReDim with an upper bound of 4096 gives a 4097-byte buffer, and each read writes
                ' only the bytes actually returned.
                ReDim tBuf(4096)
                intBytesRead = Content.Read(tBuf, 0, tBuf.Length)
                While intBytesRead > 0
                    strm.Write(tBuf, 0, intBytesRead)
                    Array.Clear(tBuf, 0, tBuf.Length)
                    intBytesRead = Content.Read(tBuf, 0, tBuf.Length)
                End While
            End If
            ' The request stream has to be closed before GetResponse sends the request and waits
            ' for the reply.
            strm.Close()

            resp = CType(req.GetResponse(), HttpWebResponse)
            reader = New IO.StreamReader(resp.GetResponseStream, System.Text.Encoding.UTF8)
            strResult = reader.ReadToEnd()
            resp.Close()
            reader.Close()
        Catch ex As Exception
            ' On any failure the caller gets the exception message in strResult and a False
            ' result, and the post data built so far is still returned through strPostData.
            strResult = ex.Message
            Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("DocumentUploader", "Upload", "CUSTOM", ex.Message)
            Return False
        Finally
            If Not IsNothing(strm) Then strm.Close()
            If Not IsNothing(reader) Then reader.Close()
            If Not IsNothing(resp) Then resp.Close()
        End Try

        Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("DocumentUploader", "Upload", "CUSTOM", strResult)

        ' Success is judged only by whether the reply HTML contains the "<p>message=" marker,
        ' compared case-sensitively.
        Return (InStr(strResult, "<p>message=", CompareMethod.Binary) > 0)

    End Function

    Private Function GetServerVersion() As String
        Dim strMethod As String = "server version"
        Dim strError As String
        Dim strServerVersion As String
        Dim strReply As String = String.Empty

        strServerVersion = ""
        strServerVersion += "method=" & System.Web.HttpUtility.UrlEncode(strMethod)
        strServerVersion += "&service_name="
        ' The request body is only the method name, an empty service name and a newline.
        strServerVersion += vbLf
        Dim Buffer() As Byte = System.Text.Encoding.ASCII.GetBytes(strServerVersion)

        Dim lData As Int64 = Buffer.Length

        Dim strTargetURL As String = mstrSiteURL & "/_vti_bin/_vti_aut/author.dll"
        Dim req As HttpWebRequest

        req = CType(HttpWebRequest.Create(strTargetURL), HttpWebRequest)
        req.ServicePoint.Expect100Continue = True
        req.Credentials = mObjCredentials
        req.Proxy.Credentials = mObjCredentials
        req.Method = "POST"
        req.ContentType = "application/x-www-form-urlencoded"
        req.Headers.Add("X-Vermeer-Content-Type", "application/x-www-form-urlencoded")

        Try
            Dim Stream As IO.Stream = req.GetRequestStream
            Dim I As Integer = 0
            While lData > 0
                If lData > 4096 Then
                    Stream.Write(Buffer, I, 4096)
                    lData -= 4096
                    I += 4096
                Else
                    Stream.Write(Buffer, I, CInt(lData))
                    Exit While
                End If
            End While
            Stream.Close()

            Dim response As HttpWebResponse = CType(req.GetResponse, HttpWebResponse)
            Dim retStream As IO.Stream = response.GetResponseStream()
            Dim sr As IO.StreamReader = New IO.StreamReader(retStream)
            Dim strResult As String = sr.ReadToEnd()
            sr.Close()
            response.Close()

            strError = GetValue(strResult, "msg")
            ' A "msg=" entry in the reply marks an error, and in that case the version stays an
            ' empty string.
            If strError = "" Then
                strReply = GetValue(strResult, "major ver")
                strReply += "." & GetValue(strResult, "minor ver")
                strReply += "." & GetValue(strResult, "phase ver")
                strReply += "." & GetValue(strResult, "ver incr")
            End If
        Catch ex As Exception
            ' Errors are logged and swallowed, so Upload continues with an empty version.
            Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("DocumentUploader", "GetServerVersion", ex.Message)
        End Try
        Pelvera.Application.Logging.ErrorLogger.ActiveErrorLogWriter.WriteToLog("DocumentUploader", "GetServerVersion", "CUSTOM", strReply)
        Return strReply

    End Function


    ''' <summary>
    ''' Builds the ";name;type|value" segments for every collected column, in insertion order.
    ''' </summary>
    Private Function GetMetadata() As String
        Dim objSharePointColumn As SharePointColumn
        Dim strPostValue As String

        strPostValue = String.Empty

        If mObjMetadata.Count = 0 Then
            Return ""
        Else
            For Each objSharePointColumn In mObjMetadata
                ' The name is mapped through Common.GetRpcInternalName before it is escaped, and
                ' the type code is sent as it stands, so a column named Dept with type SW and
                ' value HR adds ";Dept;SW|HR".
                strPostValue += ";" & System.Web.HttpUtility.UrlEncode(ReplaceInvalidCharacters(Common.GetRpcInternalName(objSharePointColumn.ColumnInternalName))) & ";" & objSharePointColumn.ColumnType & "|" & System.Web.HttpUtility.UrlEncode(ReplaceInvalidCharacters(objSharePointColumn.ColumnValue))
            Next
        End If
        Return strPostValue
    End Function


    ''' <summary>
    ''' Puts a backslash in front of every occurrence of each entry in Common.InvalidRpcCharacters,
    ''' before the text is URL-encoded.
    ''' </summary>
    Private Function ReplaceInvalidCharacters(ByVal value As String) As String
        Dim escaped As New Text.StringBuilder(value)
        For Each Item As String In Common.InvalidRpcCharacters
            escaped.Replace(Item, "\" & Item)
        Next
        Return escaped.ToString
    End Function


    ''' <summary>
    ''' Reads a "name=value" entry from the HTML reply and returns the trimmed text between the
    ''' equals sign and the next "&lt;".
    ''' </summary>
    Private Function GetValue(ByVal response As String, ByVal [Property] As String) As String

        ' The first occurrence wins, so a property whose name also ends another property's name
        ' can match the wrong entry.
        Dim strStartTag As String = [Property] & "="
        Dim intStartPosition1, intLastPosition, intStartPosition2 As Integer

        intStartPosition1 = response.IndexOf(strStartTag)

        If intStartPosition1 = -1 Then
            Return ""
        End If

        ' Skips the property name plus the equals sign, so for "major ver=6\n<li>" the result is
        ' "6".
        intStartPosition2 = intStartPosition1 + [Property].Length + 1
        intLastPosition = response.IndexOf("<", intStartPosition1)

        Return response.Substring(intStartPosition2, intLastPosition - intStartPosition2).Trim()

    End Function

    Private Function FormatDateForSystemFields(ByVal DateValue As DateTime) As String

        ' THE DATE HAS TO BE GMT SINCE SHAREPOINT TREATS EVERYTHING AS GMT REGARDLESS OF WHAT THE TIMEZONE SETTING IS IN THE SERVER
        ' REMEMBER TO CALL ToUniversalTime BEFORE CALLING THIS METHOD
        ' dd MMM yyyy HH:mm:ss -0000
        ' 17 Jul 2006 14:14:34 -0000(GMT)
        ' 17 Jul 2006 15:14:34 +0100 (BST)
        ' 17 Jul 2006 15:14:34 +0100
        Dim MonthYear() As String = New String() {"", "Jan", "Feb", "Mar", "Apr", "May", "Jun", "Jul", "Aug", "Sep", "Oct", "Nov", "Dec"}
        ' A time of 14:05:09 comes out as "dd Mon yyyy 14:05:09 -0000", with each part zero-padded
        ' to two digits and the year to four.
        Dim formattedDate() As String = New String() {DateValue.ToString("dd"), " ", MonthYear(DateValue.Month), " ", _
                                                DateValue.ToString("yyyy"), " ", DateValue.ToString("HH"), ":", DateValue.ToString("mm"), _
                                                ":", DateValue.ToString("ss"), " -0000"}

        Return String.Concat(formattedDate)
    End Function


End Class

#End Region
