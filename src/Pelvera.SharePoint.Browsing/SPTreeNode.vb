Imports System
Imports System.Windows.Forms
Imports Microsoft.SharePoint

Partial Public Class SPTreeNode
    Inherits System.Windows.Forms.TreeNode

#Region " Variables and Properties "

    Public Type As SPTreeNodeType
    Public Url As String
    Public Guid As Guid
    Public ToolTipText As String

#End Region

#Region " Constructor "

    ''' <summary>
    ''' The icon comes from the type alone here. Callers that know the web template call
    ''' SetImageInfo afterwards to refine it for Site, Web and Area nodes.
    ''' </summary>
    Public Sub New(ByVal type As SPTreeNodeType, ByVal text As String, ByVal guid As Guid, Optional ByVal url As String = "")
        MyBase.New(text)
        Dim imageIndex As Integer = GetImageIndex(type)
        Me.ImageIndex = imageIndex
        Me.SelectedImageIndex = imageIndex
        Me.Type = type
        Me.Url = url
        Me.Guid = guid

        ' Only one trailing backslash is removed, so "a\b\" becomes "a\b". Forward slashes are
        ' left as they are, and the tooltip shows the trimmed value.
        If Me.Url.EndsWith("\") Then
            Me.Url = Me.Url.Substring(0, Me.Url.LastIndexOf("\"c))
        End If

        Me.ToolTipText = Me.Url

    End Sub

    ''' <summary>
    ''' For nodes that have no Guid and no Url of their own: the machine root and the
    ''' Search placeholders.
    ''' </summary>
    Public Sub New(ByVal type As SPTreeNodeType, ByVal text As String)
        Me.New(type, text, System.Guid.Empty)
    End Sub

    ''' <summary>
    ''' For folders and files, which are known by their Url alone; Guid stays empty.
    ''' </summary>
    Public Sub New(ByVal type As SPTreeNodeType, ByVal text As String, ByVal url As String)
        Me.New(type, text, System.Guid.Empty, url)
    End Sub

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' This label fills the type column of SPListViewItem. VirtualServer and PortalSite share one
    ''' label, and a type not listed here returns Nothing.
    ''' </summary>
    Public Function GetTypeAsString() As String

        Select Case Me.Type
            Case SPTreeNodeType.None
                Return ""
            Case SPTreeNodeType.Root
                Return "Machine"
            Case SPTreeNodeType.Search
                Return "Processing"
            Case SPTreeNodeType.VirtualServer
                Return "Virtual Server"
            Case SPTreeNodeType.PortalSite
                Return "Virtual Server"
            Case SPTreeNodeType.Area
                Return "Area"
            Case SPTreeNodeType.Site
                Return "Site"
            Case SPTreeNodeType.Web
                Return "Web"
            Case SPTreeNodeType.Library
                Return "Library"
            Case SPTreeNodeType.Folder
                Return "Folder"
            Case SPTreeNodeType.File
                Return "File"
        End Select

    End Function

    Public Sub SetImageInfo(ByVal type As SPTreeNodeType)
        Dim imageIndex As Integer = GetImageIndex(type)
        Me.ImageIndex = imageIndex
        Me.SelectedImageIndex = imageIndex
    End Sub

    ''' <summary>
    ''' The icon is worked out again for the node's current Type. Only Site, Web and Area nodes use
    ''' these arguments; every other type gets the same image as before.
    ''' </summary>
    Public Sub SetImageInfo(ByVal webTemplateId As Integer, Optional ByVal webConfiguration As Integer = -1)

        Dim imageIndex As Integer = GetImageIndex(Me.Type, webTemplateId, webConfiguration)
        Me.ImageIndex = imageIndex
        Me.SelectedImageIndex = imageIndex
    End Sub

    ' Default argument webTemplateId could be use to identify the non collaboration site and site templates which are not based on collaboration templates
    ' In site level it is a site template and in the virtual server level it is a collaboration site template
    Private Function GetImageIndex(ByVal type As SPTreeNodeType, Optional ByVal webTemplateId As Integer = -1, Optional ByVal webConfiguration As Integer = -1) As Integer

        Select Case type
            Case SPTreeNodeType.Root
                Return 17
            Case SPTreeNodeType.VirtualServer, SPTreeNodeType.PortalSite
                Return 18
            Case SPTreeNodeType.Site, SPTreeNodeType.Web

                ' The template id is checked before the configuration, so a matching template
                ' wins. For example, template 2 with configuration 2 gives image 2, not 0.
                Select Case webTemplateId
                    Case 2      ' Meeting workspace
                        Return 2
                    Case 20     ' Site directory
                        Return 4
                    Case 21     ' Page library
                        Return 9
                End Select

                Select Case webConfiguration
                    Case 2      ' Blank Site
                        Return 0
                    Case Else
                        Return 3
                End Select

            Case SPTreeNodeType.Library
                Return 10
            Case SPTreeNodeType.Area
                ' Areas look only at the template id and ignore webConfiguration.
                Select Case webTemplateId
                    Case 20     ' Site directory
                        Return 4
                    Case Else
                        Return 8
                End Select
            Case SPTreeNodeType.Folder
                Return 13
            Case SPTreeNodeType.File
                Return 22
            Case SPTreeNodeType.Search
                Return 12
            Case Else
                Return 5        ' Designate one icon for all kind of sites.

        End Select

    End Function

    Public Shared Function SearchNode(ByVal searchText As String) As SPTreeNode
        Return New SPTreeNode(SPTreeNodeType.Search, searchText)
    End Function

#End Region

End Class
