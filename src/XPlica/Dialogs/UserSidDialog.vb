Imports System.Runtime.InteropServices
Imports System.Text

Namespace Dialogs
Public Class UserSidDialog
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		InitializeComponent()
		txtUserName.Text = Environment.UserDomainName & "\" & Environment.UserName
	End Sub

	Private Sub txtUserName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserName.TextChanged
		'Enable Get User Sid button only if the user name text box contains characters.
		cmdGetUserSid.Enabled = txtUserName.Text.Trim.Length > 0

		'Clear user sid string label and disable copy sid into clipboard button each time the user name is changed
		lblUserSidString.Text = String.Empty
		' Keeps a sid from an earlier name from being copied for a new name.
		cmdCopySidIntoClipboard.Enabled = False
	End Sub

	Private Sub cmdGetUserSid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGetUserSid.Click
		'Clear user sid string label and disable copy sid into clipboard button each time 'get user sid' button is clicked
		lblUserSidString.Text = String.Empty
		cmdCopySidIntoClipboard.Enabled = False

		lblUserSidString.Text = DisplaySidString()

		'Enabling copy sid into clipboard button only if sid string is not empty.
		cmdCopySidIntoClipboard.Enabled = lblUserSidString.Text.Trim <> String.Empty
	End Sub

	Private Sub cmdCopySidIntoClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCopySidIntoClipboard.Click
		' The lookup runs again for the current text. Any edit disables this button, so the text
		' is the one that last succeeded.
		lblUserSidString.Text = DisplaySidString(True)
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Function returns 'True' if the user name is valid
	''' </summary>
	''' <remarks>
	'''		1. DomainName\UserName (success)
	'''     2.  UserName (error)
	'''		3.  DomainName\UserName\ (error)
	'''     4.  DomainName\UserName\anything (error)
	'''		5.  \DomainName\UserName (error)
	'''		6.  \DomainName\UserName\anything (error)
	''' </remarks>
	''' -----------------------------------------------------------------------------
	Private Function ValidateUserName() As Boolean
		Dim bIsValid As Boolean
		bIsValid = False
		Dim strAccountName As String
		strAccountName = txtUserName.Text.Trim
		Dim nIndexValue As Integer
		Dim nLastIndexValue As Integer
		nIndexValue = strAccountName.IndexOf("\"c)
		nLastIndexValue = strAccountName.LastIndexOf("\"c)
		' Accepts only text with exactly one backslash that is neither first nor last.
		If nIndexValue < 0 OrElse nIndexValue <> nLastIndexValue OrElse strAccountName.StartsWith("\") OrElse strAccountName.EndsWith("\") Then
			MessageBox.Show("Specify valid account name.", "Get User SID", MessageBoxButtons.OK, MessageBoxIcon.Warning)
		Else
			bIsValid = True
		End If
		Return bIsValid
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' 	Returns the sid string of the specified user name
	''' </summary>
	''' <param name="copyToClipboard">
	'''    True for copying sid string into clipboard.  default value is False.
	''' </param>
	''' <returns>
	''' 	Sid string of the specified user name.
	''' </returns>
	''' <remarks>
	'''   If Sid string is copied into clipboard, we can use this string to lookup accounts on another computer.
	''' </remarks>
	''' -----------------------------------------------------------------------------
	Private Function DisplaySidString(Optional ByVal copyToClipboard As Boolean = False) As String
		Dim dwcbSid As UInteger
		Dim sid() As Byte = Nothing
		Dim peUse As Pelvera.XPlica.Common.SID_NAME_USE
		Dim stringSidPtr As IntPtr
		Dim bSuccess As Boolean = False
		Dim strSID As String = String.Empty
		If ValidateUserName() Then
			Dim strDomainUserName As String
			Dim dwcbDnSize As UInteger
			Dim ErrorCode As Integer
			Dim domainName As New StringBuilder()
			dwcbDnSize = CType(domainName.Capacity, UInteger)
			strDomainUserName = txtUserName.Text.Trim
			Try
				'Initially passing a zero length buffer to find the required size
				Pelvera.XPlica.Common.LookupAccountName(Nothing, strDomainUserName, sid, dwcbSid, domainName, dwcbDnSize, peUse)

				' Read the error right after the sizing call, before any other call can replace
				' it.
				ErrorCode = Marshal.GetLastWin32Error()

				'ERROR_INSUFFICIENT_BUFFER
				If ErrorCode = 122 Then
					' ReDim takes the upper bound, so the array holds one byte more than the size
					' the first call reported.
					ReDim sid(CType(dwcbSid, Integer))
					domainName.EnsureCapacity(CType(dwcbDnSize, Integer))

					If Pelvera.XPlica.Common.LookupAccountName(Nothing, strDomainUserName, sid, dwcbSid, domainName, dwcbDnSize, peUse) Then

						'Convert sid into string
						Pelvera.XPlica.Common.ConvertSidToStringSid(sid, stringSidPtr)

						'Converting pointer variable into string
						strSID = Marshal.PtrToStringAuto(stringSidPtr)

						'Releasing the pointer handle by calling local free method with the stringSidPtr pointer handle
						Pelvera.XPlica.Common.LocalFree(stringSidPtr)
						bSuccess = True
					Else
						ErrorCode = Marshal.GetLastWin32Error()
						Dim objException As New System.ComponentModel.Win32Exception(ErrorCode)
						MessageBox.Show(objException.Message, "Get User SID")
					End If

					If bSuccess And copyToClipboard Then
						'if the operation is success and copyToClipboard is true
						'copy  sid into clip board in binary format
						Dim clpData As New DataObject
						Dim _objMemStrm As New System.IO.MemoryStream
						' Four-byte little-endian length prefix, then the sid bytes. The count
						' equals sid.Length because ReDim sid(n) makes n + 1 elements. A 28-byte
						' sid writes 29, 0, 0, 0. A count above 255 would throw in the Byte
						' conversion.
						_objMemStrm.WriteByte(CType(CType(dwcbSid, Integer) + 1, Byte))
						_objMemStrm.WriteByte(CType(0, Byte))
						_objMemStrm.WriteByte(CType(0, Byte))
						_objMemStrm.WriteByte(CType(0, Byte))
						_objMemStrm.Write(sid, 0, sid.Length)
						clpData.SetData("RegEdit_HexData", _objMemStrm)
						Clipboard.SetDataObject(clpData)
					End If
				Else
					' Any result of the sizing call other than 122 ends here, and an empty string
					' is returned.
					Dim objException As New System.ComponentModel.Win32Exception(ErrorCode)
					MessageBox.Show(objException.Message, "Get User SID")
				End If
			Catch exc As Exception
				bSuccess = False
				MessageBox.Show(exc.Message & vbCrLf & vbCrLf & exc.StackTrace, "Get User SID")
			Finally
				sid = Nothing
				domainName = Nothing
			End Try
		End If

		' Every failure path returns an empty string, and the caller uses that to keep the copy
		' button disabled.
		If Not bSuccess Then
			strSID = String.Empty
		End If

		Return strSID
	End Function

End Class
End Namespace
