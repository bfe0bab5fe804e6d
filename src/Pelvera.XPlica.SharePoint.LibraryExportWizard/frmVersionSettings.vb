' Edits version settings for the selected row of the parent page's grid and lets the user pick
' further grid rows to apply them to. The apply-to list starts at grid row 1, so list index is
' grid row minus one.
Option Strict Off
Option Explicit On

Public Class frmVersionSettings
	Inherits System.Windows.Forms.Form
	Public parentPage As VersionSettings
	Public ApplyToRows As Microsoft.VisualBasic.Collection
	''' <summary>
	''' Set by an accepted apply-to dialog or a version option click, and never cleared here.
	''' </summary>
	Public mblnHasDataChanged As Boolean

    Public ReadOnly Property HasDataChanged() As Boolean
        Get
            HasDataChanged = mblnHasDataChanged
        End Get
    End Property

    Private Sub cmdApplyto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyto.Click
        Dim applyToDialog As New frmApplyTo
        Dim item As ListViewItem
        Dim row As Integer

        applyToDialog.lvwApplyTo.Items.Clear()

        For row = 1 To parentPage.GrdDetails.Rows - 1
            item = applyToDialog.lvwApplyTo.Items.Add("")
            item.SubItems.Add(parentPage.GrdDetails.TextMatrix(row, 0))
            item.SubItems.Add(parentPage.GrdDetails.TextMatrix(row, 1))
        Next

        ' The grid's current row is bolded and pre-checked; grid row 3 maps to list item 2.
        item = applyToDialog.lvwApplyTo.Items.Item(parentPage.GrdDetails.Row - 1)

        item.Font = New Font(item.Font, FontStyle.Bold)
        item.Checked = True

        For row = 1 To ApplyToRows.Count()
            ' Saved grid row numbers become list indices by subtracting one.
            applyToDialog.lvwApplyTo.Items.Item(CInt(ApplyToRows.Item(row) - 1)).Checked = True
        Next

        If applyToDialog.ShowDialog() = DialogResult.OK Then
            mblnHasDataChanged = True
            ' The selection is rebuilt from checked items, so unchecked rows drop out.
            ApplyToRows = Nothing
            ApplyToRows = New Microsoft.VisualBasic.Collection
            For row = 0 To applyToDialog.lvwApplyTo.Items.Count - 1
                If applyToDialog.lvwApplyTo.Items.Item(row).Checked = True Then
                    ' Stores grid row numbers, so list item 0 is saved as 1.
                    ApplyToRows.Add(row + 1)
                End If
            Next
        End If
    End Sub

    Private Sub pnlLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlLabel.Paint
        e.Graphics.DrawIcon(System.Drawing.SystemIcons.Information, New Rectangle(4, 4, 16, 16))
    End Sub

    Private Sub optClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles optVersionAll.Click, optVersionCurrent.Click
        mblnHasDataChanged = True
    End Sub

End Class
