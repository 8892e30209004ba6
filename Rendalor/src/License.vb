Imports System.IO

''' <summary>
''' The program's licence: whether this installation is registered, its install mode, expiry and
''' the product models it may serve. The licence file is read through the licensing library
''' (SKCLNET.LFile); the licence model IDs it lists are mapped to model names by LicenseModelMap.
''' </summary>
Public MustInherit Class License
    Public Const LICENSE_FILE_NAME As String = "ATE.lf"

    Protected registered As Boolean = False
    Protected installMode As InstallModeEnum = InstallModeEnum.Customer
    Protected expiration As String = String.Empty
    ''' <summary>Licence model IDs (LicenseModelMap) the licence enables.</summary>
    Protected licensedModels As New List(Of Integer)
    ''' <summary>Database ModelIDs of the licensed models, set by UpdateServiceModelsList.</summary>
    Protected enabledModelIDs As New List(Of Long)
    Protected modelMap As New LicenseModelMap

    Public Overridable ReadOnly Property IsRegistered As Boolean
        Get
            Return registered
        End Get
    End Property

    Public Overridable Function GetInstallMode() As InstallModeEnum
        Return installMode
    End Function

    Public Overridable Function GetLicenseExpiration() As String
        Return expiration
    End Function

    ''' <summary>
    ''' Keeps the database ModelIDs of the product models (columns ModelID, ModelDescription) whose
    ''' model the licence enables. A model description with a revision counts as its model.
    ''' </summary>
    Public Overridable Sub UpdateServiceModelsList(ByVal productModels As DataTable)
        enabledModelIDs.Clear()
        If productModels Is Nothing Then Return
        For Each row As DataRow In productModels.Rows
            Dim model As String = String.Empty
            Dim revision As String = String.Empty
            GetRevisionFromModelDescription(CStr(row("ModelDescription")), model, revision)
            Try
                If licensedModels.Contains(modelMap.GetLicenseModelIDFromModelDesc(model)) Then
                    enabledModelIDs.Add(CLng(row("ModelID")))
                End If
            Catch ex As Exception
                ' A model the licence model table does not know is not enabled.
            End Try
        Next
    End Sub

    Public Overridable Function IsEnabledModelID(ByVal modelID As Long) As Boolean
        Return enabledModelIDs.Contains(modelID)
    End Function

    ''' <summary>
    ''' The licence file: DirLicense, or the program folder when DirLicense is not set.
    ''' </summary>
    Public Shared Function GetLicenseFilePath() As String
        Dim dir As String = My.Settings.DirLicense
        If String.IsNullOrEmpty(dir) Then dir = Application.StartupPath
        Return Path.Combine(ReplaceCommonAppDataFolder(dir), LICENSE_FILE_NAME)
    End Function
End Class

''' <summary>
''' The licence read from the licence file with the product key. If the licensing library does not
''' accept the file, the installation is not registered.
''' </summary>
Public Class OpenLicense
    Inherits License

    Private licFile As Object = New SKCLNET.LFile

    Public Sub New(ByVal productKey As String)
        Dim fileName As String = GetLicenseFilePath()
        Try
            Dim result As Integer = licFile.OpenLicense(fileName, productKey)
            If result <> 0 Then
                WriteLog("No valid licence in " & fileName & " (code " & result.ToString & ")", TraceEventType.Warning)
                Return
            End If
            installMode = CType(CInt(licFile.GetField("InstallMode")), InstallModeEnum)
            expiration = CStr(licFile.GetField("Expiration"))
            For Each id As String In CStr(licFile.GetField("Models")).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                licensedModels.Add(CInt(id.Trim))
            Next
            registered = True
        Catch ex As Exception
            WriteLog("Cannot read the licence " & fileName & ": " & ex.Message, TraceEventType.Warning)
            registered = False
        End Try
    End Sub
End Class
