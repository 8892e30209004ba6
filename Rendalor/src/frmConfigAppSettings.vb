' Lets the user choose where the database lives (SQL server, network MDB file or local MDB file),
' plus directories and feature flags, and writes those choices into the running application's
' config file. Load copies the current My.Settings values into the controls. The radio
' CheckedChanged handlers switch which fields are visible and keep the isSqlAdapter and useNetwork
' fields in step with the choice. OK gathers everything into a dictionary of name/value strings
' and passes it to ChangeAppSetting, which edits the config XML directly, then saves and reloads
' My.Settings. The Miscellaneous tab is removed at load, and in some install modes it is kept in
' adminTab so Ctrl+A can bring it back.
Imports System.Windows.Forms
Imports System.Xml

Friend Class frmConfigAppSettings

    ''' <summary>
    ''' These start from the stored settings when the form is created, are overwritten by the radio
    ''' handlers, and are read by OK to decide which database fields to save.
    ''' </summary>
    Private isSqlAdapter As Boolean = My.Settings.IsSQLAdapter
    Private useNetwork As Boolean = My.Settings.UseNetwork
    ''' <summary>
    ''' Holds the Miscellaneous tab only when Load runs outside Service and Open install modes; in
    ''' those modes it stays Nothing, so Ctrl+A never shows the tab.
    ''' </summary>
    Private adminTab As TabPage

    Private Sub frmConfigAppSettings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim currentInstallMode As modGlobal.InstallModeEnum

        'Set the local copy fo the settings based on the existing
        If My.Settings.UseNetwork = True Then
            If My.Settings.IsSQLAdapter = True Then
                ' Checking this raises rdoSQL_CheckedChanged, which fills the server from
                ' SQLServerName and the database from DefaultDatabaseName; the next two lines then
                ' overwrite the database with the current DatabaseName, so this order matters.
                rdoSQL.Checked = True
                txtServer.Text = My.Settings.SQLServerName
                txtDatabase.Text = My.Settings.DatabaseName
            Else
                rdoNetworkMDB.Checked = True
            End If
        Else
            rdoLocalMDB.Checked = True
        End If

        'Set the file brocse control based on the type of databas support
        If rdoSQL.Checked = False Then
            btnBrowse.Visible = True
        End If
        'Realign the file name textbox based on what db type
        Label7.Location = New Point(Label5.Location.X, Label5.Location.Y)
        ' The file label and textbox are moved onto the server label and textbox positions, so
        ' both layouts use the same spot; only one set is visible at a time.
        txtFilename.Location = New Point(txtServer.Location.X, txtServer.Location.Y)

        'Manually set the database filename as last item used on system
        If My.Settings.IsSQLAdapter = False Then
            Label5.Visible = False
            Label6.Visible = False
            txtServer.Visible = False
            txtDatabase.Visible = False
            Label7.Visible = True
            txtFilename.Visible = True

            ' DatabaseName holds the SQL database name in SQL mode and the MDB file path
            ' otherwise, so here it is shown as a file name.
            txtFilename.Text = My.Settings.DatabaseName
        End If
        txtTestLib.Text = My.Settings.DirTestLibrary
        txtAllAssets.Text = My.Settings.DirAllAssets
        txtFWInfo.Text = My.Settings.DirFirmwareInfo
        txtRptTemplate.Text = My.Settings.DirReportTemplate
        txtGlobal.Text = My.Settings.GlobalXML
        txtCommInterface.Text = My.Settings.CommInterface
        txtAppModes.Text = My.Settings.ValidAppModes

        chkDebugMode.Checked = My.Settings.DebugMode

        currentInstallMode = modGlobal.InstallMode()
        ' In Service or Open mode the tracking flags are forced to fixed values and the
        ' Directories and Flags tabs are dropped; OK still saves these forced values.
        If currentInstallMode = modGlobal.InstallModeEnum.Service Or currentInstallMode = modGlobal.InstallModeEnum.Open Then
            'Set to match basic applicaiton behavior
            chkAssetTracking.Checked = True
            chkMETrack.Checked = False
            chkLiveMon.Checked = False
            TabControl.TabPages.RemoveByKey("Directories")
            TabControl.TabPages.RemoveByKey("Flags")
        Else
            chkAssetTracking.Checked = My.Settings.AssetTracking
            chkMETrack.Checked = My.Settings.UseMETrack
            chkLiveMon.Checked = My.Settings.LiveMonitoring
            adminTab = TabControl.TabPages("Miscellaneous")
        End If

        ' Removed in every mode; only the non-Service, non-Open branch above kept a reference for
        ' Ctrl+A to restore.
        TabControl.TabPages.RemoveByKey("Miscellaneous")

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Dim newConfig As Dictionary(Of String, String)

        ' Exit without changes if no filename chosen.
        If Not isSqlAdapter And String.IsNullOrEmpty(txtFilename.Text) Then
            MsgBox("Select a file by clicking 'Browse...'.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Filename Required")
            Exit Sub
        End If

        ' Update global flag.
        isDebugMode = chkDebugMode.Checked
        ' Update global flag.
        flagContinueOnFailure = chkContinueOnFailure.Checked

        ' Save app.config setings in a dictionary.
        newConfig = New Dictionary(Of String, String)
        ' Booleans are converted to "True" or "False" strings because the dictionary holds
        ' strings; each key is added only once, since Add throws on a duplicate.
        newConfig.Add("UseNetwork", useNetwork)
        newConfig.Add("IsSQLAdapter", isSqlAdapter)
        ' DefaultDatabaseName is updated only when the current DatabaseName is not an .mdb path,
        ' e.g. "Assets" is copied but "C:\data\x.mdb" is not; rdoSQL_CheckedChanged reads it back
        ' as the database to suggest.
        If Not (My.Settings.DatabaseName.Contains(".mdb")) Then newConfig.Add("DefaultDatabaseName", My.Settings.DatabaseName) 'Update only the defaults
        If isSqlAdapter = True Then
            newConfig.Add("SQLServerName", txtServer.Text)
            newConfig.Add("DatabaseName", txtDatabase.Text)
        Else
            newConfig.Add("DatabaseName", txtFilename.Text)
        End If
        newConfig.Add("AssetTracking", chkAssetTracking.Checked)
        newConfig.Add("UseMETrack", chkMETrack.Checked)
        newConfig.Add("LiveMonitoring", chkLiveMon.Checked)
        newConfig.Add("DirTestLibrary", txtTestLib.Text)
        newConfig.Add("DirAllAssets", txtAllAssets.Text)
        newConfig.Add("DirFirmwareInfo", txtFWInfo.Text)
        newConfig.Add("DirReportTemplate", txtRptTemplate.Text)
        newConfig.Add("GlobalXML", txtGlobal.Text)
        newConfig.Add("CommInterface", txtCommInterface.Text)
        newConfig.Add("ValidAppModes", txtAppModes.Text)
        newConfig.Add("ContinueOnFailure", chkContinueOnFailure.Checked)
        newConfig.Add("DebugMode", chkDebugMode.Checked)

        ' Attempt to save settings, if succeed then exit Dlg.
        If Not ChangeAppSetting(newConfig) Then
            Exit Sub
        End If

        DialogResult = Windows.Forms.DialogResult.OK

        ' Save then Reload so My.Settings is read again after the config file was rewritten.
        My.Settings.Save()
        My.Settings.Reload()

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' One handler serves all four directory boxes; the sender is the box that was double-clicked,
    ''' and its current text is the folder the dialog starts from.
    ''' </summary>
    Private Sub folderTextBox_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTestLib.DoubleClick, txtAllAssets.DoubleClick, txtFWInfo.DoubleClick, txtRptTemplate.DoubleClick
        Dim newFolder As String = Nothing
        Dim tb As TextBox = CType(sender, TextBox)

        BrowseFolder(newFolder, tb.Text)

        ' BrowseFolder leaves newFolder as Nothing when the user cancels, so the box keeps its old
        ' text.
        If Not String.IsNullOrEmpty(newFolder) Then
            tb.Text = newFolder
        End If
    End Sub

    Private Sub btnBrowse_Click(sender As System.Object, e As System.EventArgs) Handles btnBrowse.Click
        Dim fileName As String = Nothing
        BrowseFile(fileName, "mdb", "Microsoft Access File|*.mdb")

        If Not String.IsNullOrEmpty(fileName) Then
            txtFilename.Text = fileName
        End If
    End Sub

    Private Sub txtGlobal_DoubleClick(sender As System.Object, e As System.EventArgs) Handles txtGlobal.DoubleClick
        Dim fileName As String = Nothing
        BrowseFile(fileName, "xml", "XML File|*.xml")

        If Not String.IsNullOrEmpty(fileName) Then
            txtGlobal.Text = fileName
        End If
    End Sub

    Private Sub frmConfigAppSettings_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.Modifiers = Keys.Control Then
            If e.KeyCode = Keys.A Then
                ' The ContainsKey check stops a second Ctrl+A from adding the tab twice; the
                ' modifier test uses equality, so Ctrl+Shift+A does not match.
                If adminTab IsNot Nothing AndAlso Not TabControl.TabPages.ContainsKey("Miscellaneous") Then
                    TabControl.TabPages.Add(adminTab)
                End If
            End If
        End If

    End Sub

    Private Sub rdoSQL_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoSQL.CheckedChanged

        ' CheckedChanged also fires on the button being unchecked, so work happens only for the
        ' one that becomes checked.
        If rdoSQL.Checked = True Then
            Label5.Visible = True
            Label6.Visible = True
            txtServer.Visible = True
            txtDatabase.Visible = True

            txtServer.Text = My.Settings.SQLServerName
            txtDatabase.Text = My.Settings.DefaultDatabaseName

            btnBrowse.Visible = False
            Label7.Visible = False
            txtFilename.Visible = False

            ' The flags match Load's mapping: SQL sets both True, network MDB sets (False, True),
            ' and local MDB sets both False.
            isSqlAdapter = True
            useNetwork = True
        End If
    End Sub

    Private Sub rdoNetworkMDB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoNetworkMDB.CheckedChanged
        If rdoNetworkMDB.Checked = True Then
            Label5.Visible = False
            Label6.Visible = False
            txtServer.Visible = False
            txtDatabase.Visible = False
            btnBrowse.Visible = True
            Label7.Visible = True
            txtFilename.Visible = True

            isSqlAdapter = False
            useNetwork = True
        End If
    End Sub

    Private Sub rdoLocalMDB_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoLocalMDB.CheckedChanged
        If rdoLocalMDB.Checked = True Then
            Label5.Visible = False
            Label6.Visible = False
            txtServer.Visible = False
            txtDatabase.Visible = False
            btnBrowse.Visible = True
            Label7.Visible = True
            txtFilename.Visible = True

            isSqlAdapter = False
            useNetwork = False

        End If
    End Sub

#Region "Private Functions..."

    Private Sub BrowseFolder(ByRef folderName As String, ByVal selectedPath As String)
        Dim openfile As New FolderBrowserDialog

        With openfile
            .RootFolder = Environment.SpecialFolder.Desktop
            ' The dialog opens at the box's current path; the description text is the same for all
            ' four directory boxes.
            .SelectedPath = selectedPath
            .Description = "Please navigate to the Test Library folder."
        End With

        ' Exit if user cancels
        If openfile.ShowDialog(Me) = DialogResult.Cancel Then
            Exit Sub
        End If

        ' A trailing backslash is appended, e.g. "D:\Lib" becomes "D:\Lib\", so stored directories
        ' end in a separator.
        folderName = openfile.SelectedPath & "\"
    End Sub

    Private Sub BrowseFile(ByRef fileName As String, ByVal [extension] As String, ByVal filter As String)
        Dim selectFile As New OpenFileDialog

        With selectFile
            ' Only an existing file can be picked; on cancel fileName stays Nothing and callers
            ' keep their text.
            .CheckFileExists = True
            .DefaultExt = [extension]
            .Filter = filter
            .InitialDirectory = "C:\"
        End With

        ' Exit if user cancels
        If selectFile.ShowDialog(Me) = DialogResult.Cancel Then
            Exit Sub
        End If

        fileName = selectFile.FileName
    End Sub

#End Region

#Region "App.Config XML"

    ''' <summary>
    ''' Shared, so it can be called without the form; returns True only when the whole dictionary
    ''' was applied and the file saved, and False after showing a message otherwise.
    ''' </summary>
    Friend Shared Function ChangeAppSetting(ByVal settings As Dictionary(Of String, String)) As Boolean

        Dim appSettingsNode As XmlNode
        Dim configDoc As New XmlDocument

        ' Change appSetting node if exists, else create new one.
        Try
            configDoc.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)

            ' Go to section that contains the app settings
            appSettingsNode = configDoc.SelectSingleNode("//applicationSettings")
            ' New settings are appended to the first child section under applicationSettings, so
            ' at least one child must exist.
            If appSettingsNode Is Nothing OrElse Not appSettingsNode.HasChildNodes Then
                MsgBox("Unrecognized configuration. 'applicationSettings' not found.", MsgBoxStyle.Exclamation, "Check Configuration File")
                Return False
            End If

            For Each pair As KeyValuePair(Of String, String) In settings
                ' Loop through the settings in the app.config
                Dim setting = DirectCast(appSettingsNode.ChildNodes(0).SelectSingleNode("//setting[@name='" & pair.Key & "']"), XmlElement)
                ' A missing setting, or one with no value child, gets a new setting element with
                ' serializeAs "String" and a value child, appended to the first section.
                If setting Is Nothing OrElse Not setting.HasChildNodes Then
                    ' Setting not found, make new node.
                    Dim newNode = configDoc.CreateElement("setting")
                    Dim attr = configDoc.CreateAttribute("name")
                    attr.Value = pair.Key
                    Dim attr2 = configDoc.CreateAttribute("serializeAs")
                    attr2.Value = "String"
                    newNode.Attributes.Append(attr)
                    newNode.Attributes.Append(attr2)
                    Dim valNode = configDoc.CreateElement("value")
                    valNode.InnerText = pair.Value
                    newNode.AppendChild(valNode)
                    appSettingsNode.ChildNodes(0).AppendChild(newNode)
                Else
                    ' Setting found, replace text.
                    Dim txt As String
                    ' An existing setting given an empty value is written as a single space, e.g.
                    ' "" becomes " "; newly created settings keep the empty text.
                    If pair.Value = "" Then
                        txt = " "
                    Else
                        txt = pair.Value
                    End If
                    setting.ChildNodes(0).InnerText = txt
                End If
            Next

            ' The file is written only after every pair is applied; an exception before this
            ' leaves the file on disk unchanged.
            configDoc.Save(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile)
        Catch ex As UnauthorizedAccessException
            ' Access denial, such as a config file in a protected folder, gets a hint to run as
            ' Administrator and is logged; other exceptions show their full text.
            MsgBox("Error occured while saving config file! Please run application as Administrator.", MsgBoxStyle.Critical, "Contact Support Group")
            WriteLog(ex.ToString, TraceEventType.Error)
            Return False
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Contact Support Group")
            Return False
        End Try

        Return True
    End Function

#End Region

    Private Sub btnTestConn_Click(sender As System.Object, e As System.EventArgs) Handles btnTestConn.Click

        'try to connect to specified datasource
        Try
            Dim connTester As DatabaseLibrary.Adapter
            ' SQL mode takes its credentials from GetSQLUserName and GetSQLUserPassword, both
            ' keyed on the database name typed in the box.
            If rdoSQL.Checked Then connTester = New DatabaseLibrary.Adapter(DatabaseLibrary.Transaction.TransactionType.SQL, Me.txtServer.Text, Me.txtDatabase.Text, GetSQLUserName(Me.txtDatabase.Text), GetSQLUserPassword(Me.txtDatabase.Text))
            If rdoLocalMDB.Checked Or rdoNetworkMDB.Checked Then connTester = New DatabaseLibrary.Adapter(DatabaseLibrary.Transaction.TransactionType.MSAccess, Me.txtFilename.Text)

            Dim dtTest As New DataTable
            ' Loading the product models into a throwaway DataTable serves as the probe; a False
            ' result or any exception in building the adapter or querying shows the same failure
            ' message.
            If (connTester.GetProductModels(dtTest)) Then
                'success!
                MsgBox("Successfully queried database!", MsgBoxStyle.Information, "Database Available")
            Else
                'failed to get product model from database
                MsgBox("Failed to query database. Please check the data source name.", MsgBoxStyle.Exclamation, "Database Unavailable")
            End If
        Catch ex As Exception
            MsgBox("Failed to query database. Please check the data source name.", MsgBoxStyle.Exclamation, "Database Unavailable")
        End Try

    End Sub
End Class
