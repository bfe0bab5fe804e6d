' A Windows Forms dialog that lets the user choose which file versions an export takes: all
' versions, a start-to-end range of versions, or only the latest one. The VersionType setter, the
' three option handlers and the text-change handler all call InvalidateExportVersion. That method
' enables the folder-name and range fields for the chosen mode, and it enables OK only when the
' required fields are non-empty. Clicking OK then checks the values themselves and sets
' DialogResult to OK only if every check passes. ApplyToDialog must be assigned before the Apply
' To button is clicked, because the click shows that dialog.
Option Explicit On 

Imports Pelvera.XPlica.FileSystem.Exporting

Namespace Dialogs
    Public Class VersionEntryDialog
        Inherits System.Windows.Forms.Form
        Implements IAppliable

        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()
        End Sub

        Dim _applyToDialog As ApplyOptionDialog
        ''' <summary>
        ''' The setter calls LoadList on the assigned dialog, so its list is filled at assignment
        ''' time. Assigning Nothing makes that call throw a NullReferenceException.
        ''' </summary>
        Public WriteOnly Property ApplyToDialog() As ApplyOptionDialog Implements IAppliable.ApplyToDialog
            Set(ByVal Value As ApplyOptionDialog)
                _applyToDialog = Value
                _applyToDialog.LoadList()
            End Set
        End Property


        ''' <summary>
        ''' The option handlers also write this field, so it follows the user's choice and not only
        ''' the last value given to the setter.
        ''' </summary>
        Dim _versionType As ExportVersionType
        Public Property VersionType() As ExportVersionType
            Get
                Return _versionType
            End Get
            Set(ByVal Value As ExportVersionType)
                _versionType = Value

                ' A value outside these three cases leaves every option button unchanged.
                Select Case _versionType
                    Case Pelvera.XPlica.FileSystem.Exporting.ExportVersionType.AllVersions
                        optAllVersions.Checked = True
                    Case Pelvera.XPlica.FileSystem.Exporting.ExportVersionType.SpecificVersions
                        optSpecificVersions.Checked = True
                    Case Pelvera.XPlica.FileSystem.Exporting.ExportVersionType.LatestVersion
                        optLatestVersion.Checked = True
                End Select

                ' An explicit call is needed here, because assigning True to a button that is
                ' already checked raises no CheckedChanged, so no handler would refresh the
                ' fields.
                InvalidateExportVersion()
            End Set
        End Property
        Public Property StartingVersionID() As Integer
            Get
                ' Text that is empty, non-numeric or too large for Int32 (e.g. "99999999999")
                ' throws inside Convert.ToInt32 and yields 0. The value 0 therefore means "no
                ' usable number", not only a typed zero.
                Try
                    Return Convert.ToInt32(txtVersionNoStart.Text)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
            Set(ByVal Value As Integer)
                ' A zero or negative value clears the box, so it reads back as 0. The positive
                ' value is converted to its decimal text implicitly.
                If Value > 0 Then
                    txtVersionNoStart.Text = Value
                Else
                    txtVersionNoStart.Text = ""
                End If
            End Set
        End Property
        Public Property EndingVersionID() As Integer
            Get
                Try
                    Return Convert.ToInt32(txtVersionNoEnd.Text)
                Catch ex As Exception
                    Return 0
                End Try
            End Get
            Set(ByVal Value As Integer)
                If Value > 0 Then
                    txtVersionNoEnd.Text = Value
                Else
                    txtVersionNoEnd.Text = ""
                End If
            End Set
        End Property
        Public Property VersionFolderName() As String
            Get
                Return txtVersionFolderName.Text
            End Get
            Set(ByVal Value As String)
                txtVersionFolderName.Text = Value
            End Set
        End Property

        ''' <summary>
        ''' This method only checks that the required fields are present. For example, with Specific
        ''' checked, folder "v", start "3" and an empty end, valid becomes False and OK is disabled.
        ''' </summary>
        Private Sub InvalidateExportVersion()
            Dim valid As Boolean = True

            ' The folder name is used for All and Specific but not for Latest, so the field is
            ' disabled and skipped in the Latest case.
            Dim isFolderNameEnabled As Boolean = (optAllVersions.Checked Or optSpecificVersions.Checked)
            lblVersionFolderName.Enabled = isFolderNameEnabled
            txtVersionFolderName.Enabled = isFolderNameEnabled

            If isFolderNameEnabled Then
                If txtVersionFolderName.Text.Trim.Length = 0 Then
                    valid = False
                End If
            End If

            Dim isVersionRangeEnabled As Boolean = optSpecificVersions.Checked
            lblVersionNoStart.Enabled = isVersionRangeEnabled
            txtVersionNoStart.Enabled = isVersionRangeEnabled
            lblVersionNoEnd.Enabled = isVersionRangeEnabled
            txtVersionNoEnd.Enabled = isVersionRangeEnabled

            ' The range is tested only if the folder name already passed, and only for emptiness.
            ' cmdOK_Click checks for zero and for the order of the two numbers.
            If isVersionRangeEnabled And valid Then
                If txtVersionNoStart.Text.Length = 0 OrElse txtVersionNoEnd.Text.Length = 0 Then valid = False
            End If

            ' If no option is checked yet, OK stays disabled even when valid is True.
            cmdOK.Enabled = valid And (optAllVersions.Checked Or optSpecificVersions.Checked Or optLatestVersion.Checked)
        End Sub

        ''' <summary>
        ''' This throws if ApplyToDialog was never assigned.
        ''' </summary>
        Private Sub cmdApplyTo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyTo.Click
            _applyToDialog.ShowDialog()
        End Sub

        Private Sub optAllVersions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optAllVersions.CheckedChanged
            _versionType = ExportVersionType.AllVersions
            InvalidateExportVersion()
        End Sub

        Private Sub optSpecificVersions_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSpecificVersions.CheckedChanged
            _versionType = ExportVersionType.SpecificVersions
            InvalidateExportVersion()
        End Sub

        Private Sub optLatestVersion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLatestVersion.CheckedChanged
            _versionType = ExportVersionType.LatestVersion
            InvalidateExportVersion()
        End Sub

        ''' <summary>
        ''' This handler rejects every typed key that is not a digit or a control key such as
        ''' Backspace, so a minus sign or a letter cannot be typed into either box.
        ''' </summary>
        Private Sub VersionNo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVersionNoStart.KeyPress, txtVersionNoEnd.KeyPress
            If Not (Char.IsDigit(e.KeyChar) Or Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            End If
        End Sub
        ''' <summary>
        ''' This handler also covers the folder-name box, so editing any of the three boxes
        ''' refreshes OK.
        ''' </summary>
        Private Sub VersionNo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVersionFolderName.TextChanged, txtVersionNoEnd.TextChanged, txtVersionNoStart.TextChanged
            InvalidateExportVersion()
        End Sub

        Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
            Dim valid As Boolean = True

            ' The range checks run only in Specific mode, the only mode that enables both boxes.
            If txtVersionNoStart.Enabled And txtVersionNoEnd.Enabled Then
                Dim Version As Integer
                ' StartingVersionID is 0 both for the text "0" and for text that cannot be parsed.
                ' Parsing the text again tells the two apart: "0" parses and shows the zero
                ' message, while "99999999999" overflows and shows the invalid-number message. In
                ' both cases Finally focuses the box and marks the input invalid.
                If StartingVersionID = 0 Then
                    Try
                        Version = Convert.ToInt32(txtVersionNoStart.Text)
                        MessageBox.Show("Version number cannot be zero", "Select file versions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Catch ex As Exception
                        MessageBox.Show("Specify valid version number", "Select file versions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Finally
                        txtVersionNoStart.Focus()
                        txtVersionNoStart.SelectAll()
                        valid = False
                    End Try
                ElseIf EndingVersionID = 0 Then
                    Try
                        Version = Convert.ToInt32(txtVersionNoEnd.Text)
                        MessageBox.Show("Version number cannot be zero", "Select file versions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Catch ex As Exception
                        MessageBox.Show("Specify valid version number", "Select file versions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Finally
                        txtVersionNoEnd.Focus()
                        txtVersionNoEnd.SelectAll()
                        valid = False
                    End Try
                ElseIf StartingVersionID < 0 Then
                    MessageBox.Show("Specify valid version number", "Select file versions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtVersionNoStart.Focus()
                    txtVersionNoStart.SelectAll()
                    valid = False
                ElseIf EndingVersionID < 0 Then
                    MessageBox.Show("Specify valid version number", "Select file versions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtVersionNoEnd.Focus()
                    txtVersionNoEnd.SelectAll()
                    valid = False
                ElseIf StartingVersionID > EndingVersionID Then
                    MessageBox.Show("End version range must be greater than Start version range", "Select file versions", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtVersionNoEnd.Focus()
                    txtVersionNoEnd.SelectAll()
                    valid = False
                End If
            End If

            ' The folder name is checked only after the range passed and only while its box is
            ' enabled. The length is measured after trimming, so surrounding spaces do not count
            ' toward the 50-character limit.
            If valid And txtVersionFolderName.Enabled Then
                If VersionFolderName.Trim.Length > 50 Then
                    MessageBox.Show("Version folder name cannot exceed 50 characters.", "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtVersionFolderName.Focus()
                    txtVersionFolderName.SelectAll()
                    valid = False
                ElseIf Not Common.IsValidFileName(VersionFolderName.Trim) Then
                    MessageBox.Show(String.Format("The {0} cannot contain any of the following characters:" + vbCrLf + vbTab + " \ / : * ? "" < > |", "version folder name"), "Export Task Wizard (To File System)", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    txtVersionFolderName.Focus()
                    txtVersionFolderName.SelectAll()
                    valid = False
                End If
            End If

            ' Leaving DialogResult unset keeps the form open so the user can correct the focused
            ' field. Setting it to OK closes a form shown with ShowDialog.
            If valid Then
                Me.DialogResult = DialogResult.OK
            End If
        End Sub


    End Class

End Namespace
