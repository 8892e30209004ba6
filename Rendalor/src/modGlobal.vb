' Holds the program's global state and helpers: the executive workers, instruments, station name
' and mode, one shared application log, checks on instrument addresses, and paths to the data
' files. Interface names become values of an enum that is looked up by name at run time, so
' address checks depend on the instrument driver assembly being loadable. InstallMode reads
' myLicense, and GetATEDataFolder and every data-file path built on it call InstallMode, so
' myLicense must be assigned before any of them is used. Every WriteLog overload ends in the
' one-message overload, which stamps and flushes each entry.
Imports Rendalor.Instrument
Imports System.IO
Imports System.Windows.Forms
Imports Rendalor.DatabaseLibrary
Imports Rendalor.DatabaseLibrary.Adapter
Imports System.Diagnostics
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.ComponentModel
Imports System.Threading.Tasks

#Region "Namespace Statement"
#End Region

Public Module modGlobal

#Region "Type definitions"
  ''' <summary>
  ''' Per-worker record kept in workerLookup; it is a value type, so a copy taken from the
  ''' dictionary must be stored back for changes to persist.
  ''' </summary>
  Friend Structure ExecutiveWorker
    Dim Task As Thread
    Dim DUT As Object
    Dim DUTName As String
    Dim PriorSetupID As Int64
    Dim ReloadTestList As Boolean
    Dim TestingMode As Rendalor.Services.ProductionTestModeEnum
    Dim MidCalVerificationMode As Boolean
  End Structure

  ''' <summary>
  ''' The explicit values are the ones InstallMode returns from the license, so they must not be
  ''' renumbered.
  ''' </summary>
  Enum InstallModeEnum
    Customer = 0
    Service = 42
    Production = 314
    Open = 356
  End Enum

  ''' <summary>
  ''' Numbering starts at 1, so UNKNOWN is the lowest member and a default of zero matches no
  ''' member.
  ''' </summary>
  Enum ProductName
    UNKNOWN = 1
    ATE
    AACS
    VNA_AACS
    PVS
  End Enum

#End Region

#Region "Dimension Statement"
  Friend testExecutive As frmMain
  Friend stationName As String
  ''' <summary>
  ''' Keyed by a string; the entries are value copies of ExecutiveWorker.
  ''' </summary>
  Friend workerLookup As Dictionary(Of String, ExecutiveWorker)
  Friend flagContinueOnFailure As Boolean
  Friend Instruments As New ArrayList
  Friend appMode As Rendalor.Services.ApplicationModeEnum    ' Indicates Application Mode - Customer, Service or Engineering
  Friend stnType As StationType
  Friend testLibPackageVersion As String
  Friend testLibGPRGNumber As String    ' grab GPRG number from csv file control item - to be used in AACS software only

  'Only for debugging purpose. Always set to false.
  Friend isDebugMode As Boolean = False

#End Region

#Region " Constants "
  ''' <summary>
  ''' GetCertificateType compares a row's CertificateType with this exact text to choose the
  ''' accredited certificate name.
  ''' </summary>
  Public Const MET_TEAM_ACCREDITED_CERT_TYPE As String = "17025 Accredited"
  Private Const MAX_WORKERS As Integer = 3
  ''' <summary>
  ''' Literal prefix in settings paths that ReplaceCommonAppDataFolder swaps for the machine's
  ''' common application data folder.
  ''' </summary>
  Friend Const COMMONAPPDATAFOLDER As String = "CommonAppDataFolder"

#End Region

#Region "Methods that write to application logs"

  ''' <summary>
  ''' My.Application, and so its Log, is one per thread, and under Mono a second Log's file writer
  ''' cannot open the log file the first holds. Every thread writes through the Log of the thread
  ''' that first uses this module (the UI thread, which creates frmMain).
  ''' </summary>
  Private ReadOnly applicationLog As Microsoft.VisualBasic.Logging.Log = My.Application.Log

  Friend Sub WriteLog(ByVal ex As Exception, ByVal severity As TraceEventType)
    ' Uses a generic lead-in so that callers with only an exception still get the whole
    ' inner-exception chain logged.
    WriteLog("An exception occured: ", ex, severity)
  End Sub

  Friend Sub WriteLog(ByVal msg As String, ByVal ex As Exception, ByVal severity As TraceEventType)
    ' Walks the chain from the outer exception inward, one indented "Type:Message" line each; for
    ' example an outer error wrapping an I/O error gives the lead-in line followed by two indented
    ' lines.
    Dim msgBuilder As System.Text.StringBuilder = New System.Text.StringBuilder(msg, 500)
    Dim e As Exception = ex
    Do While e IsNot Nothing
      msgBuilder.AppendLine().Append("  ").Append(e.GetType).Append(":").Append(e.Message)
      e = e.InnerException
    Loop
    WriteLog(msgBuilder.ToString(), severity)
  End Sub

  Friend Sub WriteLog(ByVal message As String, Optional ByVal severity As TraceEventType = TraceEventType.Information)
    ' Every entry is prefixed with the local time in the current culture's default format, in
    ' square brackets.
    applicationLog.WriteEntry("[" & System.DateTime.Now.ToString() & "] " & message, severity)

    'Instead of relying on the auto flushing mechanism which flushes every 3 seconds as specified 
    'by the My.Settings.AutoFlushTime parameter in the App.config file, explicitly flush the log
    'file when 'WriteLog' is executed.
    applicationLog.DefaultFileLogWriter.Flush()

  End Sub

  ''' <summary>
  ''' Writes a debug message to application log.  Called only when compiled in DEBUG configuration.
  ''' </summary>
  ''' <param name="message"></param>
  ''' <param name="severity"></param>
  ''' <remarks></remarks>
  <Conditional("DEBUG")> _
    Friend Sub WriteDebugLog(ByVal message As String, ByVal severity As TraceEventType)
    applicationLog.WriteEntry("[" & System.DateTime.Now.ToString() & "] " & message, severity)
    'Explicitly flush the log file when 'WriteLog' is executed.
    applicationLog.DefaultFileLogWriter.Flush()
  End Sub

#End Region

#Region "TestStationProperties"

  ''' <summary>
  ''' Inspect address for compatibility with specified Hardware Interface.
  ''' </summary>
  ''' <param name="interfaceType">The Hardware Interface Named typed Enumeration</param>
  ''' <param name="address">Address of the device (e.g., 5, 172.26.200.1, etc.)</param>
  ''' <param name="failReason">If inspection fails, this string will return the reason.</param>
  ''' <returns>Returns True if the address passes inspection, otherwise returns False.</returns>
  ''' <remarks></remarks>
  Friend Function IsAddressValid(ByVal interfaceType As [Enum], ByVal address As String, ByRef failReason As String) As Boolean
    ' Cleared first so a True result always comes with an empty reason.
    failReason = [String].Empty

    ' Checked before any Equals call, which would otherwise throw on Nothing.
    If (interfaceType Is Nothing) Then
      failReason = "Invalid Interface ('Nothing') specified in 'IsAddressValid' method"
      WriteLog(failReason, TraceEventType.[Error])
      Return False
    End If

    ' USB, raw USB and Other accept any address, including an empty one; None is rejected
    ' outright. If the driver assembly cannot be found, GetInterfaceType returns Nothing, so no
    ' branch matches and the check falls through to the empty-address or unsupported-type reason.
    If (interfaceType.Equals(GetInterfaceType("Usb"))) Then
      Return True
    ElseIf interfaceType.Equals(GetInterfaceType("UsbRaw")) Then
      Return True
    ElseIf interfaceType.Equals(GetInterfaceType("Other")) Then
      Return True
    ElseIf (interfaceType.Equals(GetInterfaceType("None"))) Then
      failReason = "Invalid Interface ('None') specified in 'IsAddressValid' method"
      WriteLog(failReason, TraceEventType.[Error])
      Return False
    End If

    If [String].IsNullOrEmpty(address) Then
      failReason = "Address must be specified."
    ElseIf (interfaceType.Equals(GetInterfaceType("Gpib"))) Then
      ' Val parses the leading number, so "5" passes, "31" fails the range and "abc" fails
      ' IsNumeric.
      If IsNumeric(address) Then
        If Val(address) >= 0 And Val(address) <= 30 Then
          Return True
        End If
        failReason = "GPIB address must be a numeric value between 0-30."
      Else
        failReason = "GPIB address must be a numeric value."
      End If
    ElseIf (interfaceType.Equals(GetInterfaceType("Serial"))) Then
      If IsNumeric(address) Then
        If Val(address) >= 0 And Val(address) <= 30 Then
          Return True
        End If
        failReason = "Please enter a valid Serial Port number."
      Else
        failReason = "Please enter a valid Serial Port number."
      End If
    ElseIf (interfaceType.Equals(GetInterfaceType("Tcpip"))) Then
      If InStr(address, ".") >= 0 Then
        Dim byteBlocks As String()
        byteBlocks = Split(address, ".")
        If byteBlocks.Length = 4 Then
          Dim goodOctets As Integer = 0
          For i As Integer = 0 To byteBlocks.GetUpperBound(0)
            If IsNumeric(byteBlocks(i)) Then
              Dim octet As Integer = CInt(byteBlocks(i))
              If octet >= 0 And octet < 256 Then
                goodOctets = goodOctets + 1
              End If
            End If
          Next
          If goodOctets = 4 Then Return True
        End If
      End If
      failReason = "Please specify a valid IP address." + vbCrLf + vbCrLf + _
                   "Note:  IP address consists of four numeric values, " + vbCrLf + _
                   "           each ranging between 0-255, separated by dots " + vbCrLf + _
                   "           (e.g. 172.26.200.222)."
    ElseIf (interfaceType.Equals(GetInterfaceType("TcpipSocket"))) Then
      ' The "::" separator is checked first so that a missing port gets its own message before the
      ' full pattern is tried.
      If InStr(address, "::") = 0 Then
        failReason = "Please specify a valid port number." + vbCrLf + vbCrLf + _
                     "For example: enter '172.26.200.1::9001' for unit at IP Address 172.26.200.1, port 9001."
        Return False
      End If
      Dim rgx As New Regex("^(25[0-5]|2[0-4]\d|[01]?\d?\d)\.(25[0-5]|2[0-4]\d|[01]?\d?\d)\.(25[0-5]|2[0-4]\d|[01]?\d?\d)\.(25[0-5]|2[0-4]\d|[01]?\d?\d)::(6553[0-5]|655[0-2]\d|65[0-4]\d\d|6[0-4]\d{3}|[0-5]?\d{1,4})$")
      Dim found As Boolean = rgx.IsMatch(address)
      If Not found Then
        failReason = "Please enter a valid IP Address followed by a valid port number." + vbCrLf + vbCrLf + _
                     "For example: enter '172.26.200.1::9001' for unit at IP Address 172.26.200.1, port 9001."
      End If
      Return found
    Else
      failReason = "Unsupported Hardware Interface type ('" & interfaceType.ToString() & "')"
    End If
    Return False
  End Function ' IsAddressValid

  ''' <summary>
  ''' Converts Hardware Interface type (Text string) to named Type enumeration.
  ''' </summary>
  ''' <param name="interfaceText">Hardware Interface type (Text string) (e.g., Gpib, None, Usb, etc.) into its named type enumeration.</param>
  ''' <returns>Hardware Interface type (Named Type Enumeration)</returns>
  ''' <remarks>Returns Nothing on failure.  Returns HWInterfaceType.[None] if unknown text string.</remarks>
  Friend Function GetInterfaceType(ByVal interfaceText As String) As [Enum]
    Dim iface As [Enum]
    Dim ifaceType As Type
    ' Resolves the nested enum type by name, so this module does not need a compile-time reference
    ' to the instrument assembly.
    ifaceType = InstrumentAdapter.GetTypeFromString("Rendalor.Instrument.InstrumentObject+HWInterfaceType")
    If (ifaceType Is Nothing) Then
      WriteLog("Instrument driver assembly not found. Please check Test Library path. ", TraceEventType.Error)
      Return Nothing
    End If
    ' None is the fallback result for empty text and for text that fails to parse.
    iface = DirectCast([Enum].Parse(ifaceType, "None", True), [Enum])
    If [String].IsNullOrEmpty(interfaceText) Then
      Return iface
    End If
    Try
      ' The parse ignores case, so "gpib" and "GPIB" give the same value; text that matches no
      ' member is logged and None is returned.
      iface = DirectCast([Enum].Parse(InstrumentAdapter.GetTypeFromString("Rendalor.Instrument.InstrumentObject+HWInterfaceType"), interfaceText, True), [Enum])
    Catch ex As Exception
      WriteLog("Configuration file contains unknown hardware interface type (" & interfaceText & ")", TraceEventType.Error)
    End Try
    Return iface
  End Function ' GetInterfaceType

  ''' <summary>
  ''' Troubleshooting, Engineering and Service each map to the station type of the same name; every
  ''' other application mode yields Production.
  ''' </summary>
  Friend Function GetStationTypeFromAppMode(ByVal applMode As Rendalor.Services.ApplicationModeEnum) As Rendalor.DatabaseLibrary.Adapter.StationType
    If (applMode = Rendalor.Services.ApplicationModeEnum.Troubleshooting) Then
      Return Rendalor.DatabaseLibrary.Adapter.StationType.Troubleshooting
    ElseIf (applMode = Rendalor.Services.ApplicationModeEnum.Engineering) Then
      Return Rendalor.DatabaseLibrary.Adapter.StationType.Engineering
    ElseIf (applMode = Rendalor.Services.ApplicationModeEnum.Service) Then
      Return Rendalor.DatabaseLibrary.Adapter.StationType.Service
    End If
    Return Rendalor.DatabaseLibrary.Adapter.StationType.Production
  End Function

  ''' <summary>
  ''' Unlike the mode mapping, any status not listed here throws instead of falling back to a
  ''' default.
  ''' </summary>
  Friend Function GetStationTypeFromProductStatus(ByVal prodStatus As Rendalor.DatabaseLibrary.Adapter.ProductStatus) As Rendalor.DatabaseLibrary.Adapter.StationType
    Select Case prodStatus
      Case Rendalor.DatabaseLibrary.Adapter.ProductStatus.Engineering
        Return Rendalor.DatabaseLibrary.Adapter.StationType.Engineering
      Case Rendalor.DatabaseLibrary.Adapter.ProductStatus.Prototype, _
           Rendalor.DatabaseLibrary.Adapter.ProductStatus.Production, _
           Rendalor.DatabaseLibrary.Adapter.ProductStatus.Modified, _
           Rendalor.DatabaseLibrary.Adapter.ProductStatus.Released
        Return Rendalor.DatabaseLibrary.Adapter.StationType.Production
      Case Rendalor.DatabaseLibrary.Adapter.ProductStatus.Recalled, _
          Rendalor.DatabaseLibrary.Adapter.ProductStatus.Trade_In, _
          Rendalor.DatabaseLibrary.Adapter.ProductStatus.Obsolete, _
          Rendalor.DatabaseLibrary.Adapter.ProductStatus.OnRepair, _
          Rendalor.DatabaseLibrary.Adapter.ProductStatus.OnHold
        Return Rendalor.DatabaseLibrary.Adapter.StationType.Service
      Case Else
        Throw New Exception("Invalid product status!  Please contact your support engineer.")
    End Select
  End Function

  Friend Function IsUSBPowerSensor(ByVal modelNumber As String) As Boolean
    ' Upper-casing makes the match case-insensitive against the upper-case list; a Nothing model
    ' number throws here.
    modelNumber = modelNumber.ToUpper()
    Select Case modelNumber
      Case "PSN50"
        Return True
      Case "MA24104A"
        Return True
      Case "MA24105A"
        Return True
      Case "MA24106A"
        Return True
      Case "MA24108A"
        Return True
      Case "MA24126A"
        Return True
      Case "MA24118A"
        Return True
      Case "SC8268"
        Return True
      Case "NI USB-5680"
        Return True
      Case "NI USB-5681"
        Return True
      Case Else
        Return False
    End Select
  End Function

#End Region

#Region "RegistryLicense implementation"

  Friend myLicense As License

  ''' <summary>
  ''' Reads myLicense directly, so it throws a NullReferenceException until the license object has
  ''' been assigned.
  ''' </summary>
  Public Function InstallMode() As InstallModeEnum
    Return myLicense.GetInstallMode()
  End Function

  Public Function GetLicenseExpiration() As String
    Return myLicense.GetLicenseExpiration()
  End Function

#End Region

#Region "String operations"

  ''' <summary>
  ''' The parameter has no type, so StartsWith and Replace are late-bound calls; a string is
  ''' expected. Only the first match is replaced, which is the prefix because StartsWith was
  ''' checked, so "CommonAppDataFolder\X\a.mdb" becomes "&lt;common app data&gt;\X\a.mdb".
  ''' </summary>
  Friend Function ReplaceCommonAppDataFolder(ByVal path) As String
    Dim commonAppData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Dim pathPerm As String = CStr(path)
    If (path.StartsWith(COMMONAPPDATAFOLDER)) Then
      Dim folderRegex As New Regex(COMMONAPPDATAFOLDER)
      pathPerm = folderRegex.Replace(path, commonAppData, 1)
    End If
    Return pathPerm
  End Function

  Friend Function GeStationDataMdbPath() As String
    Return Path.Combine(GetATEDataFolder(), "StationData.mdb")
  End Function

  Friend Function GetDatabaseNameFromSettings() As String
    Dim dbPath As String = My.Settings.DatabaseName
    ' The setting is expanded only when it has the prefix and names an .mdb file,
    ' case-insensitively; any other value is returned unchanged.
    If (dbPath.StartsWith(COMMONAPPDATAFOLDER) And dbPath.ToUpper.Contains(".MDB")) Then
      dbPath = ReplaceCommonAppDataFolder(dbPath)
    End If
    Return dbPath
  End Function

  Friend Function GetDirAllAssetsFromSettings() As String
    Dim assetsDir As String = My.Settings.DirAllAssets
    ' Unlike the database name, the assets directory is expanded whenever it carries the prefix.
    If (assetsDir.StartsWith(COMMONAPPDATAFOLDER)) Then
      assetsDir = ReplaceCommonAppDataFolder(assetsDir)
    End If
    Return assetsDir
  End Function


  Friend Function GetAllAssetsMdbPath() As String
    Dim assetsPath As String = GetDirAllAssetsFromSettings()
    assetsPath = Path.Combine(assetsPath, "AllAssets.mdb")
    Return assetsPath
  End Function

  Public Function GetBackupDatePath() As String
    Dim bakDatePath As String = Path.Combine(GetATEDataFolder(), "BackupDate.txt")
    Return bakDatePath
  End Function

  Public Function GetBackupDateFormat() As String
    Return "MM-dd-yyyy"
  End Function


  Public Function GetBackupMDBPath() As String
    Dim bakMdbPath As String = Path.Combine(GetATEDataFolder(), "Backup.mdb")
    Return bakMdbPath
  End Function

  ''' <summary>
  ''' Service installs use the AACS folder; all others use
  ''' CommonApplicationData\CompanyName\ProductName from the assembly info. The ProductName here is
  ''' the assembly's, not the setting read by GetProductName.
  ''' </summary>
  Public Function GetATEDataFolder() As String
    Dim commonAppData As String = String.Empty

    Dim currentProduct As ProductName = GetProductName()

    'Return GetATEDataFolder for AACS Mode
    If InstallMode() = InstallModeEnum.Service Then
      commonAppData = GetATEDataFolderForAACS()
    Else
      commonAppData = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
      Dim comai As String = Path.Combine(commonAppData, My.Application.Info.CompanyName)
      commonAppData = Path.Combine(comai, My.Application.Info.ProductName)
    End If

    Return commonAppData
  End Function

  Public Function GetATEDataFolderForAACS() As String
    Dim commonAppData As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
    Dim comai As String = Path.Combine(commonAppData, "Rendalor Company")
    Dim commonApp As String = Path.Combine(comai, "AACS")
    Return commonApp
  End Function

  ''' <summary>
  ''' Produces "model_Revrevision" only when the revision holds a non-blank character, so Nothing,
  ''' "" and "  " all return the model alone; GetRevisionFromModelDescription splits this format
  ''' back apart.
  ''' </summary>
  Public Function ModelDescriptionFromModelAndRevision(ByVal model As String, ByVal revision As String) As String
    Dim modelDesc As String = model
    If Not revision Is Nothing Then
      If revision.Trim.Length > 0 Then
        modelDesc = model & "_Rev" & revision
      End If
    End If
    Return modelDesc
  End Function

  ''' <summary>
  ''' The search for "_REV" ignores case and splits at the first match: "X100_Rev2" gives model
  ''' "X100" and revision "2", and a name without the marker gives the whole name and an empty
  ''' revision. A Nothing description throws inside the Try and returns False.
  ''' </summary>
  Public Function GetRevisionFromModelDescription(ByVal modelDescription As String, ByRef model As String, ByRef revision As String) As Boolean
    Dim intRevIndex As Int32

    Try
      intRevIndex = modelDescription.ToUpper.IndexOf("_REV")
      If intRevIndex = -1 Then
        model = modelDescription
        revision = String.Empty
      Else
        model = modelDescription.Substring(0, intRevIndex)
        revision = modelDescription.Substring(intRevIndex + 4)
      End If
    Catch ex As Exception
      Return False
    End Try
    Return True
  End Function

  Private Const USERID_PROD_DB As String = "AppRW"
  Private Const PW_PROD_DB As String = "<PROD_DB_PASSWORD>"

  Private Const USERID_TEST_DB As String = "Test_AppRW"
  Private Const PW_TEST_DB As String = "<TEST_DB_PASSWORD>"
  

  ''' <summary>
  ''' The account is chosen by a case-sensitive substring test, so a name containing "TEST" gets the
  ''' test account and "test" gets the production one; a Nothing name throws.
  ''' </summary>
  Public Function GetSQLUserName(ByVal databaseName As String) As String
    If databaseName.Contains("TEST") Then
      Return USERID_TEST_DB
    Else
      Return USERID_PROD_DB
    End If
  End Function

  ''' <summary>
  ''' Uses the same "TEST" test as GetSQLUserName, so the user name and the password always come
  ''' from the same pair.
  ''' </summary>
  Public Function GetSQLUserPassword(ByVal databaseName As String) As String
    If databaseName.Contains("TEST") Then
      Return PW_TEST_DB
    Else
      Return PW_PROD_DB
    End If
  End Function


#End Region

#Region "Get Properties"

  ''' <summary>
  ''' Reads a public instance property by case-sensitive name through reflection; if the property
  ''' does not exist, GetProperty returns Nothing and the GetValue call throws.
  ''' </summary>
  Friend Function GetPropertyValue(ByVal obj As Object, ByVal PropName As String) As Object
    Dim objType As Type = obj.GetType()
    Dim objProp As System.Reflection.PropertyInfo = objType.GetProperty(PropName)
    Dim objPropVal = objProp.GetValue(obj, Reflection.BindingFlags.GetProperty, Nothing, Nothing, Nothing)
    Return objPropVal
  End Function

#End Region

#Region "Address File R/W"

#Region "File Read-Write Functions"

  Public Function GetAddressFilePath() As String
    Return Path.Combine(GetATEDataFolder(), "Facility.txt")
  End Function

  Public Function GetAddress() As String
    Dim tmpStr As String = String.Empty
    ' Three slots hold the first three lines of the facility file.
    Dim address(2) As String

    'If Address file is missing, then Use Default Text
    tmpStr = CStr(GetDefaultAddress())

    Dim reader As StreamReader = Nothing
    Try
      reader = File.OpenText(GetAddressFilePath())
      address(0) = reader.ReadLine
      address(1) = reader.ReadLine
      address(2) = reader.ReadLine

      'Remove extra spaces and line returns left in
      address(0) = address(0).Trim()
      ' A file with fewer than three lines makes ReadLine return Nothing, so Trim throws and the
      ' default text is kept rather than a partial address.
      address(1) = address(1).Trim()
      address(2) = address(2).Trim()

      ' Assigned only after all three lines have been read and trimmed, so the result is either
      ' the whole file address or the default.
      tmpStr = String.Join(vbCrLf, address)
    Catch ex As Exception
    Finally
      'Prepare for premature exit before EndOfStream reached
      If (reader IsNot Nothing) Then
        reader.Close()
        reader = Nothing
      End If
    End Try
    Return tmpStr
  End Function

  Public Function GetDefaultAddress()
    'Give this address as the default address. Satisfies requirement red34 in Software_RDD doc
    Dim DefaultAddressText As String = "Sample Instruments Inc." & vbCrLf & "100 Example Road" & vbCrLf & "Springfield, ST 00000-0000"
    Return DefaultAddressText
  End Function
#End Region

#End Region

#Region "Helper functions"

  Public Function GetProductName() As ProductName
    ' The setting is compared case-sensitively with exact text, and anything unmatched is UNKNOWN.
    If My.Settings.ProductName.Equals("Rendalor Test Executive") Then
      Return ProductName.ATE
    End If
    If My.Settings.ProductName.Equals("AACS") Then
      Return ProductName.AACS
    End If
    If My.Settings.ProductName.Equals("VNA AACS") Then
      Return ProductName.VNA_AACS
    End If
    If My.Settings.ProductName.Equals("Rendalor VNA Performance Verification Software") Then
      Return ProductName.PVS
    End If
    Return ProductName.UNKNOWN
  End Function

  Public Function CertNameNone() As String
    ' These three helpers return the entries at indices 0, 1 and 2 of CertificateName, which
    ' GetCertificateType picks among.
    Return Rendalor.DatabaseLibrary.Adapter.CertificateName(0)
  End Function

  Public Function CertNameRequired() As String
    Return Rendalor.DatabaseLibrary.Adapter.CertificateName(1)
  End Function

  Public Function CertNameAccredited() As String
    Return Rendalor.DatabaseLibrary.Adapter.CertificateName(2)
  End Function

  ''' <summary>
  ''' Returns the certificate type string 
  ''' </summary>
  ''' <param name="metTeamDataRow">DataRow object with the CalRequirement and CertificateType columns of an asset</param>
  ''' <returns>A string value that identifies the certificate type string
  ''' required or accredited, none required</returns>
  ''' <remarks></remarks>
  Public Function GetCertificateType(ByVal metTeamDataRow As DataRow) As String
    Dim certificateType As String
    ' Only the exact text "1: REQUIRED" counts as required; any other value gives the
    ' none-required name.
    If metTeamDataRow.Item("CalRequirement") = "1: REQUIRED" Then

      ' And evaluates both sides, but calling Equals on a DBNull value just returns False, so a
      ' null CertificateType falls to the plain required name.
      If Not IsDBNull(metTeamDataRow.Item("CertificateType")) And metTeamDataRow.Item("CertificateType").Equals(MET_TEAM_ACCREDITED_CERT_TYPE) Then ' Accredited
        certificateType = CertNameAccredited()
      Else
        certificateType = CertNameRequired() ' Regular required
      End If

    Else  ' calreqmt is No  
      certificateType = CertNameNone() ' None required
    End If
    Return certificateType
  End Function

#End Region

  ''' <summary>Escapes a value for a DataView LIKE filter: [ ] * % are bracketed, quotes doubled.</summary>
  Friend Function EscapeLikeValue(ByVal value As String) As String
    Dim sb As New System.Text.StringBuilder()
    ' Bracketing makes each wildcard or bracket literal and doubling closes no quote, so "50%_a'b"
    ' becomes "50[%]_a''b".
    For Each c As Char In value
      Select Case c
        Case "["c, "]"c, "*"c, "%"c
          sb.Append("[").Append(c).Append("]")
        Case "'"c
          sb.Append("''")
        Case Else
          sb.Append(c)
      End Select
    Next
    Return sb.ToString()
  End Function

End Module
