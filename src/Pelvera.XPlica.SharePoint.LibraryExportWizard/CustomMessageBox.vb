''' <summary>
''' Shows a new CustomMessageBoxdlg on each call and returns its result: the 1-based index of the
''' clicked button, or the cancel index if the dialog is dismissed.
''' </summary>
Public Class CustomMessageBox
	Shared Function Show(ByVal Owner As Object, ByVal Title As String, ByVal Message As String, ByVal ButtonTexts() As String, ByVal MessageIcon As CustomMessageBoxdlg.CustomMessageBoxIcons, Optional ByVal DefaultButtonIndex As Integer = 1, Optional ByVal CancelButtonIndex As Integer = -1) As Integer
		With New CustomMessageBoxdlg
			Return .Show(Owner, Title, Message, ButtonTexts, MessageIcon, DefaultButtonIndex, CancelButtonIndex)
		End With
	End Function
End Class
