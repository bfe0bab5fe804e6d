Option Strict Off
Option Explicit On

Public Class frmVersionSettings
	Inherits System.Windows.Forms.Form
	Public parentPage As VersionSettings
	Public ApplyToRows As Microsoft.VisualBasic.Collection
	Public mblnHasDataChanged As Boolean

    Public ReadOnly Property HasDataChanged() As Boolean
        Get
            HasDataChanged = mblnHasDataChanged
        End Get
    End Property

    Private Sub cmdApplyto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApplyto.Click
        Dim frmApplyTo1 As New frmApplyTo
        Dim itmX As ListViewItem
        Dim varnCount As Integer

        frmApplyTo1.lvwApplyTo.Items.Clear()

        ' Grid row 0 is the header, so list item n shows grid row n+1.
        For varnCount = 1 To parentPage.GrdDetails.Rows - 1
            itmX = frmApplyTo1.lvwApplyTo.Items.Add("")
            itmX.SubItems.Add(parentPage.GrdDetails.TextMatrix(varnCount, 0))
            itmX.SubItems.Add(parentPage.GrdDetails.TextMatrix(varnCount, 1))
        Next

        itmX = frmApplyTo1.lvwApplyTo.Items.Item(parentPage.GrdDetails.Row - 1)

        itmX.Font = New Font(itmX.Font, FontStyle.Bold)
        itmX.Checked = True

        For varnCount = 1 To ApplyToRows.Count()
            ' ApplyToRows holds 1-based grid row numbers, so subtract 1 for the list index.
            frmApplyTo1.lvwApplyTo.Items.Item(CInt(ApplyToRows.Item(varnCount) - 1)).Checked = True
        Next

        If frmApplyTo1.ShowDialog() = DialogResult.OK Then
            mblnHasDataChanged = True
            ' Rebuilt only on OK, so Cancel keeps the earlier selection.
            ApplyToRows = Nothing
            ApplyToRows = New Microsoft.VisualBasic.Collection
            For varnCount = 0 To frmApplyTo1.lvwApplyTo.Items.Count - 1
                If frmApplyTo1.lvwApplyTo.Items.Item(varnCount).Checked = True Then
                    ' Store n+1 to keep grid row numbering, e.g. item 0 becomes row 1.
                    ApplyToRows.Add(varnCount + 1)
                End If
            Next
        End If
    End Sub

    Private Sub pnlLabel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pnlLabel.Paint
        ' Drawn in the 24-pixel left padding of pnlLabel.
        e.Graphics.DrawIcon(System.Drawing.SystemIcons.Information, New Rectangle(4, 4, 16, 16))
    End Sub

    Private Sub optClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles optVersionAll.Click, optVersionCurrent.Click
        ' Any click counts as a change, even on the option already selected.
        mblnHasDataChanged = True
    End Sub

End Class
