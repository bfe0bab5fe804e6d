' Shows a text file's contents in a dialog, either the license agreement or the readme. A caller
' first calls LoadLicense or LoadReadme, which set the title and remember which file to show. The
' read itself waits for the first activation, where OnActivated calls LoadFile. A missing file or
' a read error shows a warning and sets DialogResult to OK, which closes the form when it was
' opened with ShowDialog.
Imports System.IO
Imports Pelvera.XPlica

Public Class LicenseViewer

    Private fileName As String

    Friend Sub LoadLicense()
        Text = "License Agreement"
        txtContent.BackColor = Color.White
        ' A relative name, so it is looked up against the current working directory.
        fileName = "License.txt"
    End Sub

    Friend Sub LoadReadme()
        Text = Common.Product.ShortName & " v" & Common.Product.Version & " Readme"
        fileName = "Readme.txt"
    End Sub

    Private Sub LoadFile(ByVal fileName As String)
        If System.IO.File.Exists(fileName) Then
            Dim fileStream As FileStream = File.OpenRead(fileName)
            Dim streamReader As New StreamReader(fileStream)

            Dim content As String = streamReader.ReadToEnd
            txtContent.Text = content
            txtContent.SelectionStart = 0

            streamReader.Close()
            fileStream.Close()
        Else
            MessageBox.Show("Unable to show license agreement as license file '" & fileName & _
                            "' is not found in the specified location.", _
                            Common.Product.ShortName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            DialogResult = DialogResult.OK
        End If
    End Sub

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        ' Static keeps its value across activations of this instance, so the file loads only once
        ' and later activations just repaint.
        Static done As Boolean

        Try
            Refresh()
            Me.Select()

            If Not done Then
                done = True
                LoadFile(fileName)
            End If
        Catch exp As Exception
            MessageBox.Show("Unable to show license agreement file '" & fileName & "'." & vbNewLine & _
                            vbNewLine & "The following error occurred while loading license file:" & _
                            vbNewLine & exp.Message, _
                            Common.Product.ShortName, _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
            DialogResult = DialogResult.OK
        Finally
            MyBase.OnActivated(e)
        End Try
    End Sub

End Class
