Partial Public Class FormView
    Inherits System.Windows.Forms.UserControl

    Private Sub InitializeComponent()
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FormView"
        Me.Size = New System.Drawing.Size(544, 224)
    End Sub

End Class
