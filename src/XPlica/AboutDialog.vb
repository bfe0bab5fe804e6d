Imports System.Security.Permissions
Imports Pelvera.XPlica

Public Class AboutDialog

    ''' <summary>
    ''' InitializeComponent must run before LoadDetails, because LoadDetails writes into labels and
    ''' buttons that the designer creates.
    ''' </summary>
    Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        LoadDetails()

    End Sub

    ''' <summary>
    ''' Chains to the default constructor, so the details are already loaded. It then shows the
    ''' close button as a bold "Start" when the evaluation has not expired and a license type is
    ''' present.
    ''' </summary>
    Sub New(ByVal loadAtStartup As Boolean)
        Me.New()
                ' And evaluates both operands. The OrElse inside the second operand stops Trim
                ' from being called on a Nothing license type.
                If Not Common.Product.IsEvalPeriodExpired And _
                Not (Common.Product.LicenseType Is Nothing OrElse Common.Product.LicenseType.Trim = "") Then
                    cmdClose.Text = "&Start"
                    cmdClose.Font = New Font(Me.Font, FontStyle.Bold)
                End If
    End Sub

#Region "Form functions"

    ''' <summary>
    ''' Public, so callers can refresh the whole dialog after the license state changes.
    ''' </summary>
    Public Sub LoadDetails()

        Me.Text = "About " & Common.Product.ShortName
        lblProductBanner.Text = Common.Product.FullName & vbNewLine & "Version: " & Common.Product.Version
        lblCopyRight.Text = Common.Product.CopyRight & vbNewLine & _
        "Email: support@vendor.example" & "   " & "Web: www.vendor.example"
        LoadEvalDetails()
    End Sub

    ''' <summary>
    ''' Each SelectedText assignment appends at the caret using the SelectionFont and SelectionColor
    ''' set just before it, so those must be set before the text they format. The expiry check comes
    ''' right after the blank-type check, so an expired product shows the expired message whatever
    ''' its license type.
    ''' </summary>
    Private Sub LoadEvalDetails()
        ' The button's font serves as the normal style, and a bold copy of it is used for
        ' headlines.
        Dim Normal As Font = cmdLicenseAgreement.Font
        Dim Bold As New Font(Normal, FontStyle.Bold)

        ' Clearing first keeps repeated calls, such as after Register, from stacking messages.
        txtLicenseInfo.Text = ""

        Dim strLicenseType As String
        Dim strText As String
        If Common.Product.LicenseType Is Nothing OrElse Common.Product.LicenseType.Trim = "" Then
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = "Unable to retrieve license information from the license files." & vbNewLine & vbNewLine
            txtLicenseInfo.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@vendor.example with the product name and version for more information."
        ElseIf Common.Product.IsEvalPeriodExpired Then

            txtLicenseInfo.Text = ""
            strLicenseType = "Your " & Common.Product.LicenseDisplayName & " has expired."

            ' The expiry notice is written in bold red, then normal black text follows.
            txtLicenseInfo.SelectionFont = Bold
            txtLicenseInfo.SelectionColor = Color.Red
            txtLicenseInfo.SelectedText = strLicenseType

            strLicenseType = vbNewLine & vbNewLine & "Please purchase the product to continue using the software" _
                      & " by clicking the 'Purchase' button." & vbNewLine & vbNewLine
            strLicenseType = strLicenseType & "Click 'Activate' button to activate the product if you have the valid license."

            txtLicenseInfo.SelectionFont = Normal
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = strLicenseType

        ElseIf Common.Product.LicenseType = "Multi License" Or Common.Product.LicenseType = "Single License" _
        Or Common.Product.LicenseType = "NFR License" Then

            ' Only NFR licenses get the day counter; Multi and Single go straight to the license
            ' details.
            If Common.Product.LicenseType = "NFR License" Then
                txtLicenseInfo.SelectionFont = Bold
                txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                txtLicenseInfo.SelectedText = "You are on day "
                txtLicenseInfo.SelectionColor = Color.Red
                ' With day 5 of 30, this builds "You are on day 5 of your 30 day evaluation
                ' period." with both numbers in red.
                txtLicenseInfo.SelectedText = Common.Product.EvalNthDay
                txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                txtLicenseInfo.SelectedText = " of your "
                txtLicenseInfo.SelectionColor = Color.Red
                txtLicenseInfo.SelectedText = Common.Product.EvalTotalPeriod
                txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
                txtLicenseInfo.SelectedText = " day evaluation period. " & vbNewLine & vbNewLine
            End If

            strText = "License Type: " & Common.Product.LicenseDisplayName & vbNewLine & vbNewLine & _
            "This product is licensed to: " & Common.Product.CustomerName & _
            vbNewLine & vbNewLine & Common.Product.LicenseDescription

            ' NFR licenses are offered "Purchase" and the other paid licenses "Upgrade". IIf
            ' returns Object, which is converted when it is assigned to Text.
            cmdUpgrade.Text = IIf(Common.Product.LicenseType = "NFR License", "&Purchase...", "&Upgrade...")
            ' The Tag holds the target that cmdUpgrade_Click opens.
            cmdUpgrade.Tag = "http://www.vendor.example"
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = strText
        ElseIf Common.Product.LicenseType = "Evaluation Copy" Then

            txtLicenseInfo.SelectionFont = Bold
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = "You are on day "
            txtLicenseInfo.SelectionColor = Color.Red
            txtLicenseInfo.SelectedText = Common.Product.EvalNthDay
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = " of your "
            txtLicenseInfo.SelectionColor = Color.Red
            txtLicenseInfo.SelectedText = Common.Product.EvalTotalPeriod
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = " day evaluation period. " & vbNewLine & vbNewLine

            ' The count comes from EvalRestrictor for the SharePoint task type, and this one
            ' number is quoted for both SharePoint and the file system.
            strText = "License Type: " & Common.Product.LicenseDisplayName & vbNewLine & vbNewLine & _
            Common.Product.LicenseDescription & " You can export " & EvalRestrictor.GetMaxAllowedFilesCount(Pelvera.XPlica.TaskType.SharePoint) & " items only to a SharePoint library and File System respectively during the evaluation period."
            txtLicenseInfo.SelectedText = strText

            cmdUpgrade.Text = "&Purchase..."
            cmdUpgrade.Tag = "http://www.vendor.example"
        Else
            ' Any license type not matched above gets the same message as a missing one.
            txtLicenseInfo.SelectionColor = Color.FromKnownColor(KnownColor.ControlText)
            txtLicenseInfo.SelectedText = "Unable to retrieve license information from the license files." & vbNewLine & vbNewLine
            txtLicenseInfo.SelectedText = "Please uninstall and reinstall the application or contact technical support at support@vendor.example with the product name and version for more information."
        End If

        ' The relative path resolves against the process's current directory, and it is rechecked
        ' on every rebuild.
        cmdLicenseAgreement.Enabled = System.IO.File.Exists("License.txt")
    End Sub
#End Region


    Private Sub cmdLicenseAgreement_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLicenseAgreement.Click

        ' The viewer is shown modally and disposed once it closes.
        Dim v As LicenseViewer
        v = New LicenseViewer
        v.LoadLicense()
        v.ShowDialog(Me)
        v.Dispose()

    End Sub


    Private Sub cmdRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRegister.Click

        ' Reruns the license check, then rebuilds the panel so any change to the license state
        ' shows at once.
        Common.CheckEval(True, True)
        LoadEvalDetails()

    End Sub

    Private Sub cmdUpgrade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUpgrade.Click
        ' Opens whatever the Tag holds through the shell. The Tag is set only in the paid and
        ' evaluation branches of LoadEvalDetails.
        Process.Start(cmdUpgrade.Tag)
    End Sub

End Class
