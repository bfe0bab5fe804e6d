Imports System.Drawing
Imports System.Windows.Forms

Partial Public Class CustomMessageBoxdlg
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

		'get the maximum dialog bounds
		mintMaxWidth = SystemInformation.WorkingArea.Width * 0.9
		mintMaxHeight = SystemInformation.WorkingArea.Height * 0.6
	End Sub

	Private mintMaxWidth As Integer
	Private mintMaxHeight As Integer
	Private mintSelectedButtonIndex As Integer
	Private miconImage As Icon
	Private mintTotalButtonWidth As Integer
	Private mclnButtonCollection As Collection

	Public Enum CustomMessageBoxIcons
		Information = 0
		Exclamation
		[Error]
		Question
	End Enum

	Private Const PADDING As Integer = 12
	Private Const ICON_SIZE As Integer = 32
	Private Const BUTTON_PADDING As Integer = 4

	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		MyBase.OnPaint(e)
		' Draw the icon
		e.Graphics.DrawIcon(Me.miconImage, New Rectangle(PADDING, PADDING, ICON_SIZE, ICON_SIZE))
	End Sub

	Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
		MyBase.OnActivated(e)
		' Focuses the default button when the default button index matched a button, so that
		' AcceptButton is set by the time the dialog activates.
		If Me.AcceptButton IsNot Nothing Then
			CType(Me.AcceptButton, Button).Focus()
		End If
	End Sub

	'show the dialog with the specified parameters
	Function Show(ByVal Owner As Object, ByVal Title As String, ByVal Message As String, ByVal ButtonTexts() As String, ByVal MessageIcon As CustomMessageBoxIcons, ByVal DefaultButtonIndex As Integer, ByVal CancelButtonIndex As Integer) As Integer
		'Determine which button will be the DialogResult.Cancel button
		If CancelButtonIndex = -1 Then
			'index not specified, default to last button
			CancelButtonIndex = ButtonTexts.Length
		End If
		'Set the window title
		Me.Text = Title
		'Set the message text and icon
		Me.rtMessage.Text = Message
		Select Case MessageIcon
			Case CustomMessageBoxIcons.Error
				Me.miconImage = SystemIcons.Error
			Case CustomMessageBoxIcons.Exclamation
				Me.miconImage = SystemIcons.Exclamation
			Case CustomMessageBoxIcons.Information
				Me.miconImage = SystemIcons.Information
			Case CustomMessageBoxIcons.Question
				Me.miconImage = SystemIcons.Question
		End Select
		'Set the maximum size of the window
		Me.Size = New Size(mintMaxWidth, mintMaxHeight)
		'Set the location of the message textbox - always the same.
		Me.rtMessage.Left = PADDING + ICON_SIZE + PADDING
		' The Left of 56 is PADDING + ICON_SIZE + PADDING (12 + 32 + 12), which puts the text
		' just right of the painted icon.
		Me.rtMessage.Top = PADDING
		'Add buttons according to the the button texts
		AddButtons(ButtonTexts, DefaultButtonIndex, CancelButtonIndex)
		'Resize the window to fit the text+buttons if necessary
		ResizeToFit()
		'Show the dialog in the center of the screen
		Me.CenterToScreen()
		'Show the dialog to the user
		If MyBase.ShowDialog(Owner) = System.Windows.Forms.DialogResult.Cancel Then
			' Any Cancel result, such as the close box, returns the cancel index. Indexes are
			' 1-based, so -1 maps to the last button.
			Return CancelButtonIndex
		Else
			Return mintSelectedButtonIndex
		End If
	End Function
	'set the return value to the index of the button clicked
	Private Sub OnButtonClick(ByVal Sender As Object, ByVal e As System.EventArgs)
		mintSelectedButtonIndex = Sender.tag
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
	Private Sub AddButtons(ByVal ButtonTexts() As String, ByVal DefaultButtonIndex As Integer, ByVal CancelButtonIndex As Integer)
		Me.mclnButtonCollection = New Collection
		For i As Integer = 0 To ButtonTexts.Length - 1
			Dim btnButton As New Button
			btnButton.Text = ButtonTexts(i)
			btnButton.Tag = i + 1
			AddHandler btnButton.Click, AddressOf OnButtonClick
			' The total is never reset, so it is only right for the first Show on an instance.
			' CustomMessageBox makes one per call.
			Me.mintTotalButtonWidth += btnButton.Width + BUTTON_PADDING
			If Me.rtMessage.Left + Me.mintTotalButtonWidth > Me.pnlButtons.Width Then
				Me.pnlButtons.AutoScroll = True
				' When the buttons are too wide, the panel scrolls and grows to hold button,
				' margin and scroll bar; e.g. 23 + 30 + 17 = 70.
				Me.pnlButtons.Height = btnButton.Height + 30 + SystemInformation.HorizontalScrollBarHeight
			End If
			If (i + 1) = DefaultButtonIndex Then
				Me.AcceptButton = btnButton
			End If
			If (i + 1) = CancelButtonIndex Then
				Me.CancelButton = btnButton
			End If
			Me.pnlButtons.Controls.Add(btnButton)
			Me.mclnButtonCollection.Add(btnButton)
		Next
	End Sub
	Private Sub ResizeToFit()
		SetMessageSize()
		ArrangeButtons()
	End Sub
	Private Sub SetMessageSize()
		Dim gDialog As Graphics
		Dim intWidth As Integer
		Dim sizMessage As System.Drawing.Size
		Dim sizfMessage As SizeF

		'Take into account the left position of the textbox, the padding, and the control's border
		intWidth = Me.ClientSize.Width - PADDING - Me.rtMessage.Left - SystemInformation.VerticalScrollBarWidth

		' Measures the message wrapped to the width left after the icon column, the right
		' padding and a vertical scroll bar.
		gDialog = Me.CreateGraphics
		sizfMessage = gDialog.MeasureString(Me.rtMessage.Text, Me.Font, intWidth)
		gDialog.Dispose()

		sizMessage = New Size(Math.Ceiling(sizfMessage.Width), Math.Ceiling(sizfMessage.Height))

		'Add room for the vertical scrollbar which will be displayed
		With sizMessage
			.Width += SystemInformation.VerticalScrollBarWidth
			.Height += PADDING
		End With

		Me.rtMessage.Size = sizMessage

		SetDialogSize()
	End Sub

	Private Sub SetDialogSize()
		Dim intTextRight As Integer
		Dim intVBorders As Integer
		Dim intHBorders As Integer
		Dim intDesiredDialogHeight As Integer
		Dim intDesiredDialogWidth As Integer
		Dim intNewDialogHeight As Integer
		Dim intNewDialogWidth As Integer

		'Get the dialog's borders
		intVBorders = (Me.Width - Me.ClientSize.Width)
		intHBorders = (Me.Height - Me.ClientSize.Height)

		'See how much width we need for the longest line
		'and how much height we need for the whole paragraph

		'Add room for what's to the left (icon) and padding on right and below the message,
		' and for the dialog's borders
		intTextRight = Me.rtMessage.Left + Math.Max(Me.rtMessage.Width, Me.mintTotalButtonWidth)
		intDesiredDialogWidth = intTextRight + PADDING + intVBorders

		' Takes the taller of the icon block (32 + 12) and the message, then adds padding
		' around the button panel and the borders; e.g. 100 + 12 + 30 + 12.
		intDesiredDialogHeight = Math.Max(ICON_SIZE + PADDING, Me.rtMessage.Height) + _
		  PADDING + Me.pnlButtons.Height + PADDING + intHBorders

		'Resize the textbox downwards if necessary
		If intDesiredDialogHeight > Me.mintMaxHeight Then
			' The overflow is taken off the message box, so the dialog stays within the cap
			' and the text scrolls instead.
			Me.rtMessage.Height -= (intDesiredDialogHeight - Me.mintMaxHeight)
		End If

		intNewDialogHeight = Math.Min(intDesiredDialogHeight, Me.mintMaxHeight)
		intNewDialogWidth = Math.Min(intDesiredDialogWidth, Me.mintMaxWidth)

		Me.Size = New Size(intNewDialogWidth, intNewDialogHeight)
		Me.rtMessage.Width = intNewDialogWidth - Me.rtMessage.Left - PADDING
	End Sub

	'arrange the buttons horizontally
	Private Sub ArrangeButtons()
		If Me.pnlButtons.Width < Me.mintTotalButtonWidth Then
			'The buttons will be left-aligned and the user will need to scroll to the right
			'to view or click the other buttons
			Me.mclnButtonCollection.Item(1).Left = 0
		Else
			' Centers the buttons in the area right of the icon column; e.g. panel 500,
			' buttons 170: 56 + (500 - 226) / 2 = 193.
			Me.mclnButtonCollection.Item(1).Left = Me.rtMessage.Left + ((Me.pnlButtons.Width - (Me.mintTotalButtonWidth + Me.rtMessage.Left)) / 2)
		End If

		'arrange all the other buttons
		For i As Integer = 2 To Me.mclnButtonCollection.Count
			' The collection is 1-based; each button follows the previous one with a 4-pixel
			' gap.
			Me.mclnButtonCollection.Item(i).left = Me.mclnButtonCollection.Item(i - 1).Left + Me.mclnButtonCollection.Item(i - 1).Width + BUTTON_PADDING
		Next
	End Sub
End Class
