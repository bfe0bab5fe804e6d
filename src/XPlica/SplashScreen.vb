' Fills the splash screen from Common.Product and shows progress. LoadDetails sets the fixed
' labels once, and OnProcessStatusUpdate is then called with each status message.
Imports Pelvera.XPlica

Public Class SplashScreen

    Public Sub LoadDetails()
        lblProductName.Text = Common.Product.FullName
        lblVersion.Text = "Version: " & Common.Product.Version
        lblCopyRight.Text = Common.Product.CopyRight & vbNewLine & Common.Product.Contact

        Dim licenseInfo As String
        ' Any other license type leaves licenseInfo as Nothing, and the label then shows empty
        ' text.
        If Common.Product.LicenseType = "Multi License" Or Common.Product.LicenseType = "Single License" Or _
           Common.Product.LicenseType = "NFR License" Then
            licenseInfo = "This product is licensed to: " & vbNewLine & _
                          Common.Product.CustomerName & vbNewLine & _
                          "(" & Common.Product.LicenseDisplayName & ")" & vbNewLine & _
                          Common.Product.LicenseDescription
        ElseIf Common.Product.LicenseType = "Evaluation Copy" Then
            licenseInfo = Common.Product.LicenseDescription & vbNewLine & _
                          "(" & Common.Product.LicenseDisplayName & ")"
        End If
        lblLicenseInfo.Text = licenseInfo
    End Sub

    Public Sub OnProcessStatusUpdate(ByVal statusText As String)
        lblAction.Text = statusText
        ' Repaints at once so the message appears even while the caller keeps the UI thread busy.
        lblAction.Refresh()
    End Sub

End Class
