Imports System.Reflection
Imports Rendalor
Imports Rendalor.DatabaseLibrary

''' <summary>
''' The program's station manager keeps the station assets in StationData.mdb (an Access file served by the
''' OleDb/ADOX stand-in): its first use creates the file with the asset tables.
''' </summary>
Public Class StationManagerTests

    ''' <summary>The licence of a service (AACS) install, as the program holds it after its start.</summary>
    Private Class StationLicense
        Inherits License
        Public Sub New()
            installMode = InstallModeEnum.Service
        End Sub
    End Class

    <Fact>
    Public Sub GetInstance_CreatesStationDataMdbWithTheAssetTables()
        ' The program sets its licence during the start; the data folder follows its install mode.
        GetType(modGlobal).GetField("myLicense", BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, New StationLicense())
        Dim folder = modGlobal.GetATEDataFolder()
        Dim file = Path.Combine(folder, "StationData.mdb")
        ' The outermost folder this test creates, removed at the end.
        Dim made As String = Nothing
        Dim d = folder
        While d IsNot Nothing AndAlso Not Directory.Exists(d)
            made = d
            d = Path.GetDirectoryName(d)
        End While
        Dim kept = file & "." & Guid.NewGuid().ToString("N")
        If IO.File.Exists(file) Then IO.File.Move(file, kept)
        Directory.CreateDirectory(folder)
        Try
            StationManager.GetInstance()

            Dim trans As New Transaction(file)
            Dim names As New DataTable
            trans.GetTableNames(names)
            Assert.Equal({"Assets", "CharData", "CharDataInfo"}, names.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("TABLE_NAME"))).OrderBy(Function(n) n))
            Dim assets As New DataTable
            trans.QueryRecordFromTable(assets, "SELECT * FROM Assets WHERE NULL=NULL", CommandBehavior.KeyInfo)
            Assert.True(assets.Columns("AssetID").AutoIncrement)
            Assert.Equal(20, assets.Columns("CertificateType").MaxLength)
            ' The asset records the station manager writes go in as the asset utility adds them.
            Assert.Equal(1, trans.InsertRecordToTable("Assets", "AssetNumber,ModelNumber,IsCalRequired,IsCharacterized,RemoteInterfaceType,CertificateType", "'1001','MA2400',True,False,'GPIB','Required'"))
        Finally
            IO.File.Delete(file)
            If IO.File.Exists(kept) Then IO.File.Move(kept, file)
            If made IsNot Nothing Then Directory.Delete(made, True)
        End Try
    End Sub
End Class
