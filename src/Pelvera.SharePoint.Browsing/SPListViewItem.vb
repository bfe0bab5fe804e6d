' Mirrors a tree node as a list row: its text, its icon, a type-name column, and the node itself
' in Tag.
Imports System
Imports System.Windows.Forms

Public Class SPListViewItem
    Inherits ListViewItem

    Public Sub New(ByVal node As SPTreeNode)
        MyBase.New(node.Text)
        Me.ImageIndex = node.ImageIndex

        Me.Tag = node

        Me.SubItems.Add(node.GetTypeAsString())

    End Sub

End Class
