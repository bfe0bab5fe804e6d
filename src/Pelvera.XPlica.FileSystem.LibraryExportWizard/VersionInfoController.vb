' A GridViewControllerBase controller for viewing and editing per-item version export settings in
' a VSFlexGrid. Initialize sets up item-level loading and the same four-column header as the
' summary grid, and GetExportSource formats each row. OnEdit creates a new VersionEntryDialog and
' hands it to the base edit flow. DoDataExchange copies version settings between the dialog and
' the base's _libSource in either direction, and Apply copies them from _libSource onto a target
' item. DoDataExchange uses versionDialog, which only OnEdit assigns.
Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.XPlica.FileSystem.LibraryExportWizard.Dialogs
Imports System.Windows.Forms
Imports Pelvera.SharePoint.Browsing


Public Class VersionInfoController
    Inherits GridViewControllerBase

    Public Sub New()

    End Sub

#Region " Variables & Properties "
    ''' <summary>
    ''' Stays Nothing until OnEdit runs.
    ''' </summary>
    Private versionDialog As VersionEntryDialog
    Public Overrides Function Initialize(ByVal contentGrid As AxVSFlex7U.AxVSFlexGrid) As Object
        MyBase.Initialize(contentGrid)
        Me.LoadStyle = LoadStyleType.LoadListItemLevel
        _contentGrid.Cols = 4
        _contentGrid.AddItem("Source URL" & ControlChars.Tab & "Items to export" & ControlChars.Tab & "Version Settings" & ControlChars.Tab & "Version Folder Name")
        _contentGrid.FixedRows = 1
    End Function

    Public Overrides Function GetExportSource(ByVal expSource As Object) As String
        Dim exportVersionFolder As String
        If expSource Is Nothing = False Then
            If TypeOf expSource Is LibrarySourceList Then
                ' A library entry shows just its URL; only items get version columns.
                Return CType(expSource, LibrarySourceList).LibraryUrl
            ElseIf TypeOf expSource Is LibrarySourceListItem Then
                Dim exportVersionSetting As String
                Dim item As LibrarySourceListItem = CType(expSource, LibrarySourceListItem)
                ' This strips the library prefix, so SourceUrl must begin with LibraryUrl. An
                ' empty result is shown as "All files and folders".
                Dim itemPath As String = item.SourceUrl.Substring(item.LibraryUrl.Length)
                Select Case item.VersionType
                    Case ExportVersionType.AllVersions
                        exportVersionSetting = "All versions"
                        exportVersionFolder = item.VersionFolderName
                    Case ExportVersionType.LatestVersion
                        exportVersionSetting = "Latest version only"
                        exportVersionFolder = ""
                    Case ExportVersionType.SpecificVersions
                        exportVersionSetting = "Version Range " & "[" & item.StartingVersionID & " - " & item.EndingVersionID & "]"
                        exportVersionFolder = item.VersionFolderName
                End Select

                If itemPath.Length = 0 Then
                    Return "All files and folders" & ControlChars.Tab & exportVersionSetting & ControlChars.Tab & exportVersionFolder
                Else
                    Return itemPath & ControlChars.Tab & exportVersionSetting & ControlChars.Tab & exportVersionFolder
                End If
            End If
        End If
        Return String.Empty


    End Function

    Public Overrides Sub Apply(ByRef expSource As Object)
        If expSource Is Nothing = False Then
            If TypeOf expSource Is LibrarySourceListItem Then
                Dim ls As LibrarySourceListItem = CType(expSource, LibrarySourceListItem)
                ' The range IDs are copied only for SpecificVersions, so other version types leave
                ' the target's existing IDs unchanged. The folder name is always copied.
                ls.VersionType = _libSource.VersionType
                If ls.VersionType = ExportVersionType.SpecificVersions Then
                    ls.StartingVersionID = _libSource.StartingVersionID
                    ls.EndingVersionID = _libSource.EndingVersionID
                End If
                ls.VersionFolderName = _libSource.VersionFolderName
                expSource = ls
            End If
        End If
    End Sub

    Public Overrides Sub DoDataExchange(ByVal toDialog As Boolean)
        If toDialog = True Then

            ' When neither URL is set, the dialog gets a zeroed range and an empty folder name.
            ' Its VersionType is not set here and keeps the dialog's own value.
            If (_libSource.LibraryUrl Is Nothing And _libSource.SourceUrl Is Nothing) Then
                versionDialog.StartingVersionID = 0
                versionDialog.EndingVersionID = 0
                versionDialog.VersionFolderName = String.Empty
            Else
                versionDialog.VersionType = _libSource.VersionType
                If _libSource.VersionType = ExportVersionType.SpecificVersions Then
                    versionDialog.StartingVersionID = _libSource.StartingVersionID
                    versionDialog.EndingVersionID = _libSource.EndingVersionID
                End If
                versionDialog.VersionFolderName = _libSource.VersionFolderName
            End If
        Else
            ' When writing back, the range is taken from the dialog only for SpecificVersions;
            ' otherwise _libSource keeps its previous IDs.
            _libSource.VersionType = versionDialog.VersionType
            If versionDialog.VersionType = ExportVersionType.SpecificVersions Then
                _libSource.StartingVersionID = versionDialog.StartingVersionID
                _libSource.EndingVersionID = versionDialog.EndingVersionID
            End If
            _libSource.VersionFolderName = versionDialog.VersionFolderName
        End If
    End Sub

    Public Overrides Sub OnEdit(ByVal sender As Object, ByVal e As EventArgs)
        ' A new dialog is created on each edit, so nothing carries over from an earlier edit. It
        ' is passed to the base as the sender.
        versionDialog = New VersionEntryDialog()
        MyBase.OnEdit(versionDialog, e)
    End Sub

#End Region
End Class
