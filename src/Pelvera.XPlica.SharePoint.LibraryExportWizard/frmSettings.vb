' Declares an empty assembly-internal Windows Forms form class, with strict type checking off.
Option Strict Off
Option Explicit On

Imports Pelvera.SharePoint.Administration
Imports Pelvera.Application
Friend Class frmSettings
	Inherits System.Windows.Forms.Form
End Class
