' Drives the wizard page where each library gets a destination folder. Initialize builds a
' two-column grid, and GetExportSource turns cached list and item entries into tab-separated row
' text. OnEdit opens a destination dialog, and DoDataExchange moves its values to and from the
' cached _libSourceList. Apply then copies that destination path and parent-folder flag onto
' another list entry. The dialog exists only once OnEdit has run, so DoDataExchange depends on
' that order.
Imports AxVSFlex7U
Imports Microsoft.VisualC

Public Class DestinationInfoController
    Inherits GridViewControllerBase

    Private destinationDialog As Dialogs.DestinationEntryDialog

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overloads Overrides Function Initialize(ByVal contentGrid As AxVSFlex7U.AxVSFlexGrid) As Object
        ' The base call resets Rows to 0 first, so the header added below lands in row 0 and
        ' FixedRows = 1 freezes exactly that row.
        MyBase.Initialize(contentGrid)

        LoadStyle = LoadStyleType.LoadListLevel
        _contentGrid.Cols = 2

        _contentGrid.AddItem("Source URL" & vbTab & "Destination Path")

        _contentGrid.FixedRows = 1
    End Function

    Public Overloads Overrides Function GetExportSource(ByVal expSource As Object) As String
        If Not expSource Is Nothing Then
            If TypeOf expSource Is LibrarySourceList Then
                Dim srcList As LibrarySourceList = CType(expSource, LibrarySourceList)

                Return srcList.LibraryUrl & vbTab & srcList.DestinationPath
            ElseIf TypeOf expSource Is LibrarySourceListItem Then
                Dim srcListItem As LibrarySourceListItem = CType(expSource, LibrarySourceListItem)
                ' Keeps the part of SourceUrl past the library URL: a 10-character library URL and
                ' an 18-character source URL give the last 8 characters. SourceUrl must be at
                ' least as long as LibraryUrl or Substring throws.
                Dim itemName As String = srcListItem.SourceUrl.Substring(srcListItem.LibraryUrl.Length)

                Return itemName
            End If
        End If

        Return String.Empty
    End Function

    Public Overloads Overrides Sub Apply(ByRef expSource As Object)
        If Not expSource Is Nothing AndAlso TypeOf expSource Is LibrarySourceList Then
            ' The entry arrives boxed, so it is unboxed into a copy, changed, and assigned back
            ' through the ByRef parameter so the caller sees the new values.
            Dim tempSrcList As LibrarySourceList = CType(expSource, LibrarySourceList)
            tempSrcList.DestinationPath = _libSourceList.DestinationPath
            tempSrcList.CreateParentFolder = _libSourceList.CreateParentFolder

            expSource = tempSrcList
        End If
    End Sub

    Public Overloads Overrides Sub DoDataExchange(ByVal toDialog As Boolean)
        If toDialog Then
            destinationDialog.chkCreateParentFolder.Checked = _libSourceList.CreateParentFolder
            destinationDialog.DestinationPath = _libSourceList.DestinationPath
        Else
            _libSourceList.DestinationPath = destinationDialog.DestinationPath
            _libSourceList.CreateParentFolder = destinationDialog.chkCreateParentFolder.Checked
        End If
    End Sub

    Public Overloads Overrides Sub OnEdit(ByVal sender As Object, ByVal e As System.EventArgs)
        destinationDialog = New Dialogs.DestinationEntryDialog()
        destinationDialog.ShowParentFolderOption = _model.ExportPhysicalFile

        MyBase.OnEdit(destinationDialog, e)
    End Sub
End Class
