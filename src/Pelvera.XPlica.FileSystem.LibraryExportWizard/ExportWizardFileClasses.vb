Imports Pelvera.XPlica.FileSystem.Exporting
Imports Pelvera.XPlica.FileSystem.LibraryExportWizard.Dialogs
Imports AxVSFlex7U
Imports Microsoft.VisualC

''' <summary>
''' This structure caches the Metadata File information for each list.
''' </summary>  
Public Structure LibrarySourceList

    ''' <summary>
    ''' LibrarySourceList is a structure, so every assignment copies it. Code that changes a
    ''' stored entry must write the copy back, as Apply does through its ByRef argument.
    ''' </summary>
    Public LibraryUrl As String
    Public LibraryIndex As Integer

    ' Extended information for file export

    Public MetadataFileType As MetadataFileType
    Public MetadataColumnType As MetadataColumnType
    ''' <summary>
    ''' Filled in only when MetadataColumnType is UserSelectedColumns. For any other column type
    ''' the table is left as it was.
    ''' </summary>
    Public SelectedMetadataColumns As Hashtable

    Public DestinationPath As String
    Public CreateParentFolder As Boolean
    Public FlatStructure As Boolean

    ''' <summary>
    ''' Derived in MetadataInfoController.DoDataExchange as SynchronizeCreatedDate Or
    ''' SynchronizeModifiedDate.
    ''' </summary>
    Public EnableSynchronize As Boolean
    Public SynchronizeCreatedDate As Boolean
    Public SynchronizeModifiedDate As Boolean
End Structure

''' <summary>
''' This structure caches the Versioning information for each selected object.
''' </summary>  
Public Structure LibrarySourceListItem

    Public LibraryUrl As String
    Public SourceUrl As String

    Public LibraryIndex As Integer
    Public SourceIndex As Integer

    ' Extended information for file export
    Public VersionType As ExportVersionType
    Public StartingVersionID As Integer
    Public EndingVersionID As Integer
    Public VersionFolderName As String

End Structure
