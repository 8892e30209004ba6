Imports Microsoft.Win32

''' <summary>
''' What the installer recorded about an installed package (its Uninstall registry entry).
''' </summary>
Public Class InstallerInfo
    ''' <summary>
    ''' Every field defaults to an empty string, so a fresh InstallerInfo never holds Nothing, and a
    ''' lookup that fills it puts "" wherever the registry entry lacks that value.
    ''' </summary>
    Public DisplayName As String = ""
    Public DisplayVersion As String = ""
    Public Publisher As String = ""
    Public Comments As String = ""
    Public InstallLocation As String = ""
End Class

Public Module InstallerInfoLookup
    ''' <summary>
    ''' Both views are searched in this order, and the first matching entry wins.
    ''' </summary>
    Private ReadOnly UNINSTALL_KEYS() As String = {"SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall", _
                                                   "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"}

    ''' <summary>
    ''' Finds the installed package whose display name is displayName (case ignored) and fills info.
    ''' Returns False when no such package is installed.
    ''' </summary>
    Public Function FindInstallerInfo(ByRef info As InstallerInfo, ByVal displayName As String) As Boolean
        For Each keyName As String In UNINSTALL_KEYS
            Try
                ' A missing key opens as Nothing and is skipped; an exception while reading one
                ' key is logged and the search moves on to the next key.
                Using uninstall As RegistryKey = Registry.LocalMachine.OpenSubKey(keyName)
                    If uninstall Is Nothing Then Continue For
                    For Each subKeyName As String In uninstall.GetSubKeyNames()
                        Using package As RegistryKey = uninstall.OpenSubKey(subKeyName)
                            If package Is Nothing Then Continue For
                            ' Entries without a DisplayName compare as "", so an empty displayName
                            ' matches the first such entry.
                            If String.Equals(CStr(package.GetValue("DisplayName", "")), displayName, StringComparison.OrdinalIgnoreCase) Then
                                ' The registry's own casing is stored, so a search for "acme tool"
                                ' records "Acme Tool".
                                info.DisplayName = CStr(package.GetValue("DisplayName", ""))
                                info.DisplayVersion = CStr(package.GetValue("DisplayVersion", ""))
                                info.Publisher = CStr(package.GetValue("Publisher", ""))
                                info.Comments = CStr(package.GetValue("Comments", ""))
                                info.InstallLocation = CStr(package.GetValue("InstallLocation", ""))
                                ' Both Using blocks close their keys on this early return.
                                Return True
                            End If
                        End Using
                    Next
                End Using
            Catch ex As Exception
                WriteLog("Cannot read installer information: " & ex.Message, TraceEventType.Warning)
            End Try
        Next
        ' On False, info is left exactly as the caller passed it.
        Return False
    End Function
End Module
