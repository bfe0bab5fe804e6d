Imports System.Globalization

''' <summary>
''' Chooses the months in which a monthly schedule runs. DoDataExchange(True) checks the months
''' that SelectedMonths names; DoDataExchange(False) writes the checked months back, as month
''' names in capitals joined by " | " in calendar order.
''' </summary>
Public Class ScheduleMonthOptionsDialog
    Inherits System.Windows.Forms.Form

    Private _settings As ScheduleTaskSettings

    Public Sub New(ByVal settings As ScheduleTaskSettings)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If settings Is Nothing Then
            Throw New ArgumentNullException("settings")
        End If
        _settings = settings
        ' The callers drop the dialog without Dispose. Under Mono a form's finalizer detaches
        ' it from its owner and lays the owner out on the finalizer thread, where fonts may
        ' already be gone; ShowDialog has destroyed the window, so nothing is left to finalize.
        GC.SuppressFinalize(Me)
    End Sub

    ''' <summary>
    ''' True checks the months of the settings; False writes the checked months into the
    ''' settings.
    ''' </summary>
    Public Sub DoDataExchange(ByVal toDialog As Boolean)
        Dim monthBoxes() As CheckBox = MonthCheckBoxes()

        If toDialog Then
            Dim selected As New ArrayList
            If Not _settings.SelectedMonths Is Nothing Then
                For Each monthText As String In _settings.SelectedMonths.Split("|"c)
                    selected.Add(monthText.Trim().ToUpper(CultureInfo.InvariantCulture))
                Next
            End If
            For month As Integer = 1 To 12
                monthBoxes(month - 1).Checked = _
                    selected.Contains(EnglishMonthName(month)) OrElse _
                    selected.Contains(CultureInfo.InvariantCulture.DateTimeFormat.GetAbbreviatedMonthName(month).ToUpper(CultureInfo.InvariantCulture))
            Next
        Else
            Dim checkedMonths As New ArrayList
            For month As Integer = 1 To 12
                If monthBoxes(month - 1).Checked Then
                    checkedMonths.Add(EnglishMonthName(month))
                End If
            Next
            _settings.SelectedMonths = String.Join(" | ", CType(checkedMonths.ToArray(GetType(String)), String()))
        End If
    End Sub

    ''' <summary>
    ''' Shows a warning over the dialog; the tests replace it.
    ''' </summary>
    Protected Overridable Sub ShowWarning(ByVal message As String)
        MessageBox.Show(Me, message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' Mono leaves the closed message box owned by the dialog; detached here, its finalizer
        ' does not lay the dialog out on the finalizer thread.
        For Each ownedForm As Form In Me.OwnedForms
            ownedForm.Owner = Nothing
        Next
    End Sub

    ''' <summary>The English name of a month (1 to 12) in capitals, as SelectedMonths holds it.</summary>
    Private Shared Function EnglishMonthName(ByVal month As Integer) As String
        Return CultureInfo.InvariantCulture.DateTimeFormat.GetMonthName(month).ToUpper(CultureInfo.InvariantCulture)
    End Function

    ''' <summary>The month check boxes, January first.</summary>
    Private Function MonthCheckBoxes() As CheckBox()
        Return New CheckBox() {chkJanuary, chkFebruary, chkMarch, chkApril, chkMay, chkJune, _
                               chkJuly, chkAugust, chkSeptember, chkOctober, chkNovember, chkDecember}
    End Function

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' A monthly task needs at least one month to run in.
        For Each monthBox As CheckBox In MonthCheckBoxes()
            If monthBox.Checked Then
                ' Setting the result closes the modal dialog; the caller reads the controls after it.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Return
            End If
        Next
        ShowWarning("Select at least one month.")
        chkJanuary.Select()
    End Sub

End Class
