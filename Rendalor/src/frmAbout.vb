''' <summary>
''' Help / About: product, version, company and licence of this installation.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "About " & My.Settings.ProductName
        lblProductName.Text = My.Settings.ProductName
        lblVersion.Text = "Version " & getServicePackageVersion(My.Settings.ProductName)
        lblCopyright.Text = My.Application.Info.Copyright
        lblCompanyName.Text = My.Application.Info.CompanyName
        Dim licenceText As String = "Not registered"
        ' The licence lines replace "Not registered" only when a licence object exists and reports
        ' itself registered, so a missing licence and an unregistered one show the same text.
        If myLicense IsNot Nothing AndAlso myLicense.IsRegistered Then
            licenceText = "Install mode: " & myLicense.GetInstallMode().ToString & vbCrLf & "Licence expires: " & myLicense.GetLicenseExpiration()
        End If
        txtDescription.Text = My.Application.Info.Description & vbCrLf & vbCrLf & licenceText & vbCrLf & vbCrLf & _
                              "Program folder: " & Application.StartupPath
    End Sub

    ''' <summary>
    ''' Version of the installed package named productName, e.g. "V3.05 (Build 417)". Without an
    ''' installed package of that name, the program's own version.
    ''' </summary>
    Public Shared Function getServicePackageVersion(ByVal productName As String) As String
        Dim installInfo As New InstallerInfo
        ' An installer entry whose DisplayVersion is empty counts as no entry, so the assembly
        ' version below is used instead.
        If FindInstallerInfo(installInfo, productName) AndAlso installInfo.DisplayVersion <> "" Then
            ' For example, "3.5.417" splits into 3, 5 and 417 and gives the prefix, "3.05", the
            ' suffix, then " (Build 417)". A single field gives only the prefix, major part and
            ' suffix.
            Dim fields() As String = installInfo.DisplayVersion.Split("."c)
            Dim version As String = testExecutive.GetInstallerVersionPrefix(installInfo.DisplayVersion) & fields(0)
            ' The minor part is padded to two digits, so 5 becomes 05 while 12 stays 12.
            If fields.Length > 1 Then version &= "." & fields(1).PadLeft(2, "0"c)
            version &= testExecutive.GetInstallerVersionSuffix(installInfo.DisplayVersion)
            If fields.Length > 2 Then version &= " (Build " & fields(2) & ")"
            Return version
        End If
        Return testExecutive.FormatAssemblyDisplayVersion(My.Application.Info.Version)
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
