''' <summary>
''' Lists the grid's source and destination library pairs with check boxes; the callers fill
''' lvwApplyTo and read back the checked items after OK.
''' </summary>
Public Class frmApplyTo
    Inherits System.Windows.Forms.Form

End Class
