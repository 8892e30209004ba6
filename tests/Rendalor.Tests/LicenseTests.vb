Imports Rendalor

''' <summary>
''' The licence check: the licensing library's refusal leaves the program unregistered, and a
''' granted licence enables exactly the database models of its licence model IDs.
''' </summary>
Public Class LicenseTests

    Private Class GrantedLicense
        Inherits License
        Public Sub New(ParamArray licenceModelIDs() As Integer)
            registered = True
            installMode = InstallModeEnum.Open
            licensedModels.AddRange(licenceModelIDs)
        End Sub
    End Class

    <Fact>
    Public Sub OpenLicense_RefusedByTheLicensingLibrary_IsNotRegistered()
        Assert.False(New OpenLicense("key").IsRegistered)
    End Sub

    <Fact>
    Public Sub UpdateServiceModelsList_EnablesLicensedModelsWhateverTheirRevision()
        Dim models As New DataTable
        models.Columns.Add("ModelID", GetType(Long))
        models.Columns.Add("ModelDescription", GetType(String))
        models.Rows.Add(10L, "MS2726C_Rev2")   ' licence model ID 1
        models.Rows.Add(11L, "MS2725C")        ' licence model ID 6
        models.Rows.Add(12L, "UNKNOWN-MODEL")

        Dim licence As New GrantedLicense(1)
        licence.UpdateServiceModelsList(models)

        Assert.True(licence.IsEnabledModelID(10))
        Assert.False(licence.IsEnabledModelID(11))
        Assert.False(licence.IsEnabledModelID(12))
    End Sub

End Class
