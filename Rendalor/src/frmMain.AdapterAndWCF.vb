Imports System.Data.OleDb
Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml.Serialization

Imports Rendalor.DatabaseLibrary
Imports Rendalor.Services


Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region "Private"

#Region "Constants"

#End Region 'Constants

#Region "Fields"

#End Region 'Fields

#Region "Control Properties"

#End Region 'Control Properties

#End Region 'Private

#Region "Methods"


	''' <summary>	Enable or disable the test and calibration control buttons.</summary>
	Private Sub SetTestControlButtons(ByVal enableRunTest As Boolean, ByVal enableAbortTest As Boolean, ByVal checkSelectedTabIsActive As Boolean)
		' 
		'  PURPOSE: Set the state of the test control buttons.
		'   INPUTS: Enable run test button
		'           Enable abort test button
		'           Use the selected tab's thread state instead
		'  OUTPUTS: None
		' ========================================================
		If TestControlToolStrip.InvokeRequired Then
			' Invoke runs this method again on the UI thread with the same three arguments in
			' parameter order. In that call InvokeRequired is False, so one of the other branches
			' sets the buttons.
			Dim params(2) As Object
			params(0) = enableRunTest
			params(1) = enableAbortTest
			params(2) = checkSelectedTabIsActive
			TestControlToolStrip.Invoke(New TestControlButtonDelegate(AddressOf SetTestControlButtons), params)

		ElseIf checkSelectedTabIsActive Then
			' In this branch the two enable flags are ignored. Button state follows only whether
			' the selected tab's worker thread is running, looked up by the tab page name.
			Dim selectedTabName As String = Me.tabDevices.SelectedTab.Name
			Dim isActive As Boolean
			isActive = Me.IsThreadActive(workerLookup(selectedTabName).Task)

			btnRunTest.Enabled = Not isActive
			btnAbortTest.Enabled = isActive
			btnNextCalStep.Enabled = Not isActive
			btnEditCalInfo.Enabled = Not isActive
			btnAbortCal.Enabled = Not isActive
			' The step text must equal the constants exactly. Post Cal allows stepping back but no
			' tool or verification mode. Repair and Adjustment turns tool mode on and checked. Any
			' other step disables both modes and the previous-step button.
			If txtCalStep.Text = STR_POSTCAL Then
				btnPrevCalStep.Enabled = Not isActive
				btnToolMode.Enabled = False
				btnToolMode.Checked = False
				btnVerifMode.Enabled = False
				btnVerifMode.Checked = False
			ElseIf txtCalStep.Text = STR_MIDCAL Then
				btnToolMode.Enabled = Not isActive
				btnToolMode.Checked = Not isActive
				btnVerifMode.Enabled = Not isActive
				btnVerifMode.Checked = False
				btnPrevCalStep.Enabled = False
			Else
				btnToolMode.Enabled = False
				btnToolMode.Checked = False
				btnVerifMode.Enabled = False
				btnVerifMode.Checked = False
				btnPrevCalStep.Enabled = False
			End If

		Else
			btnRunTest.Enabled = enableRunTest
			btnAbortTest.Enabled = enableAbortTest
			' Next step, edit and abort calibration follow the run-test flag, not the abort flag.
			btnNextCalStep.Enabled = enableRunTest
			btnEditCalInfo.Enabled = enableRunTest
			btnAbortCal.Enabled = enableRunTest
			If txtCalStep.Text = STR_POSTCAL Then
				btnPrevCalStep.Enabled = enableRunTest
				btnToolMode.Enabled = False
				btnToolMode.Checked = False
				btnVerifMode.Enabled = False
				btnVerifMode.Checked = False
			ElseIf txtCalStep.Text = STR_MIDCAL Then
				btnToolMode.Enabled = enableRunTest
				btnToolMode.Checked = enableRunTest
				btnVerifMode.Enabled = enableRunTest
				btnVerifMode.Checked = False
				btnPrevCalStep.Enabled = False
			Else
				btnToolMode.Enabled = False
				btnToolMode.Checked = False
				btnVerifMode.Enabled = False
				btnVerifMode.Checked = False
				btnPrevCalStep.Enabled = False
			End If
		End If

	End Sub


	''' <summary>	Close all current popup forms, stop all tasks, and reset the window for a new connection.</summary>
	Private Sub CloseAllCalibrations()
		' 
		'  PURPOSE: Close calibration, remove tab(s) from list, 
		'           reset menu.
		'   INPUTS: None
		'  OUTPUTS: None
		' ========================================================
		' Get selected device's form
		Dim selectedTabName As String = Me.tabDevices.SelectedTab.Name
		' The placeholder tab name means no device is loaded, so there is nothing to close.
		If String.IsNullOrEmpty(selectedTabName) Or selectedTabName = DEFAULT_TAB_PAGE_NAME Then
			' No tab selected, return
			Return
		End If

		' Make sure both threads are told to abort first
		For Each activeExec As ExecutiveWorker In workerLookup.Values
			If IsThreadActive(activeExec.Task) Then
				activeExec.Task.Abort()
			End If
		Next activeExec

		Dim selectedTabPage As TabPage
		Dim devStatus As DeviceStatus
		Dim exec As ExecutiveWorker
		' Each pass handles whichever tab is selected. Removing a tab selects another one, so
		' deviceCount must match the number of device tabs or the loop ends early or overruns.
		While deviceCount > 0

			selectedTabName = Me.tabDevices.SelectedTab.Name
			selectedTabPage = Me.tabDevices.TabPages(selectedTabName)
			devStatus = DirectCast(selectedTabPage.Controls(selectedTabName), DeviceStatus)

			' Block until thread has exited
			exec = workerLookup(selectedTabName)
			If Not (exec.Task Is Nothing) Then
				' DoEvents keeps the message loop running while waiting, so a worker that calls
				' back onto the UI thread can still reach Stopped.
				While (exec.Task.ThreadState <> System.Threading.ThreadState.Stopped)
					Application.DoEvents()
				End While
			End If

			' The last tab page is never removed. It is reset to the placeholder names so the
			' TabControl keeps one page and the check at the top treats it as empty.
			If deviceCount <= 1 Then
				' Unload the last of the device forms
				selectedTabPage.Text = ""
				selectedTabPage.Name = DEFAULT_TAB_PAGE_NAME
				selectedTabPage.Tag = ""
				devStatus.Clear()
				devStatus.Name = DEFAULT_DEVSTATUS_NAME
				UpdateCalibrationStep()
				SetTestControlButtons(False, False, False)

			Else
				' Remove the tab page associated with the device
				Me.tabDevices.TabPages.Remove(selectedTabPage)

			End If

			' Remove worker from lookup table
			workerLookup.Remove(selectedTabName)

			' Decrement deviceCount
			deviceCount -= 1
		End While

		' Show Message box
		MsgBox("There is no connection to the database.  All calibrations have been closed.  Re-establish connection to the database before continuing.", MsgBoxStyle.Critical, "No address")

	End Sub


	''' <summary>
	''' Returns True only when the network database was reached and the backup date file is missing,
	''' unreadable or more than 5 days old. For example, a backup from 6 days ago gives 6 &gt; 5, so
	''' True, while one from 5 days ago gives False. Local use always returns False.
	''' </summary>
	Private Function InitializeAdapter() As Boolean
		' 
		'  PURPOSE: Initializes the database adapter using the preferences
		'           stored in user settings (for local use of the DB).
		'   INPUTS: None
		'  OUTPUTS: True if the backup database should be updated
		' ========================================================
		WriteLog("Initializing database adapter", TraceEventType.Information)

		Dim updateBackup As Boolean = False
		' Default to using the production DB
		Dim currentSQLType As Transaction.TransactionType = Transaction.TransactionType.Access
		If My.Settings.IsSQLAdapter Then
			currentSQLType = Transaction.TransactionType.SqlServer
		End If
		Try
			If My.Settings.UseNetwork Then
				updateBackup = True
				' Check to see if we should use the backup database
				Dim useBackupDatabase As Boolean = False
				Dim dateFileName As String = GetBackupDatePath()
				Dim backupFileName As String = GetBackupMDBPath()

				' For Access, network availability is tested by file existence. For SQL Server it
				' is tested by running a product-model query.
				If currentSQLType = Transaction.TransactionType.Access Then
					WriteLog("Using network, MS-Access DB (" & GetDatabaseNameFromSettings() & ")", TraceEventType.Information)
					' Connecting to network production database
					If IO.File.Exists(GetDatabaseNameFromSettings()) Then
						' Network data is available
						dbAdapter = New Adapter(currentSQLType, _
												GetDatabaseNameFromSettings(), _
												String.Empty, _
												String.Empty, _
												String.Empty, _
												String.Empty, _
												False)
					Else
						updateBackup = False
						useBackupDatabase = True
					End If

				ElseIf currentSQLType = Transaction.TransactionType.SqlServer Then

					' Connect to remote SQL Server
					Dim dbName As String = GetDatabaseNameFromSettings()
					WriteLog("Using network, SQL Server (Server: " & My.Settings.SQLServerName & ", DB: " & dbName & ")", TraceEventType.Information)
					dbAdapter = New Adapter(currentSQLType, _
											My.Settings.SQLServerName, _
											dbName, _
											GetSQLUserName(dbName), _
											GetSQLUserPassword(dbName), _
											String.Empty, _
											False)

					' Run a query to see if server is available
					Dim networkProductModelTable As New DataTable
					If Not dbAdapter.GetProductModels(networkProductModelTable) Then
						updateBackup = False
						useBackupDatabase = True
					End If
				Else
					Dim errMsg As String = "Failed to connect to test specifications database!"
					WriteLog(errMsg, TraceEventType.Error)
					MsgBox(errMsg, MsgBoxStyle.Critical, "Invalid Database Type")
					Application.Exit()
				End If
				Application.DoEvents()

				' In backup mode the settings are rewritten to local Access and reloaded before
				' the adapter is built. GetDatabaseNameFromSettings only returns the backup file
				' after the reload.
				If useBackupDatabase Then
					' DB is unreachable
					StatusLabelDatabase.ForeColor = Color.Red

					' Check to see if user wants to set database name
					Dim localDatabaseName As String = ""
					If IO.File.Exists(backupFileName) Then
						' use backup database
						localDatabaseName = backupFileName
					Else
						' Ask user where database is located
						Dim browseForDB As New OpenFileDialog
						With browseForDB
							.CheckFileExists = True
							.DefaultExt = "mdb"
							.Filter = "Microsoft Access File|*.mdb"
							.InitialDirectory = "C:\"
						End With
						If browseForDB.ShowDialog(Me) = DialogResult.OK Then
							localDatabaseName = browseForDB.FileName
						Else
							Application.Exit()
							Return False
						End If
					End If
					' Always use MS-Access when using a local backup database
					currentSQLType = Transaction.TransactionType.Access
					Dim appSettingsToChangeDB As New Dictionary(Of String, String)
					appSettingsToChangeDB.Add("UseNetwork", "False")
					appSettingsToChangeDB.Add("IsSQLAdapter", "False")
					appSettingsToChangeDB.Add("DatabaseName", localDatabaseName)
					frmConfigAppSettings.ChangeAppSetting(appSettingsToChangeDB)
					My.Settings.Reload()

					' Update the database
					dbAdapter = New Adapter(currentSQLType, GetDatabaseNameFromSettings(), String.Empty, String.Empty, String.Empty, String.Empty, False)

				Else
					StatusLabelDatabase.ForeColor = Color.Black
					'db is reachable
					If IO.File.Exists(dateFileName) Then
						' Backup data available
						If updateBackup Then
							' Check whether the last backup is out of date
							Dim backupfile As IO.StreamReader = Nothing
							Try
								backupfile = IO.File.OpenText(dateFileName)
								' The whole file content is parsed against the format. On any read
								' or parse error the message is shown and updateBackup stays True,
								' so the backup gets refreshed.
								Dim dateOfBackup As Date = Date.ParseExact(backupfile.ReadToEnd, GetBackupDateFormat, System.Globalization.DateTimeFormatInfo.InvariantInfo)
								updateBackup = (DateDiff(DateInterval.Day, dateOfBackup, Today) > 5)
							Catch ex As Exception
								' Error reading date
								MsgBox("Error occurred when verifying last backup date!" & vbNewLine & vbNewLine & ex.Message, MsgBoxStyle.Exclamation, "Contact Support Group")
							Finally
								If Not backupfile Is Nothing Then
									backupfile.Close()
									backupfile = Nothing
								End If
							End Try
						End If
					End If

					' ====================================================
					' Create Adapter
					If currentSQLType = Transaction.TransactionType.Access Then
						' Connect to local DB
						dbAdapter = New Adapter(currentSQLType, _
												GetDatabaseNameFromSettings(), _
												String.Empty, _
												String.Empty, _
												String.Empty, _
												backupFileName, _
												False)

					ElseIf currentSQLType = Transaction.TransactionType.SqlServer Then
						' Connect to remote SQL Server
						Dim dbName As String = GetDatabaseNameFromSettings()
						dbAdapter = New Adapter(currentSQLType, _
												My.Settings.SQLServerName, _
												dbName, _
												GetSQLUserName(dbName), _
												GetSQLUserPassword(dbName), _
												backupFileName, _
												False)
					End If
				End If
			Else
				' Connecting to local production database
				If currentSQLType = Transaction.TransactionType.Access Then
					WriteLog("Using local, MS-Access DB (" & GetDatabaseNameFromSettings() & ")", TraceEventType.Information)
					dbAdapter = New Adapter(currentSQLType, _
											GetDatabaseNameFromSettings(), _
											String.Empty, _
											String.Empty, _
											String.Empty, _
											String.Empty, _
											False)

				Else
					WriteLog("Using local, SQL Server", TraceEventType.Information)
					Dim dbName As String = GetDatabaseNameFromSettings()
					dbAdapter = New Adapter(currentSQLType, _
											My.Settings.SQLServerName, _
											dbName, _
											GetSQLUserName(dbName), _
											GetSQLUserPassword(dbName), _
											String.Empty, _
											False)
				End If
			End If

			' ====================================================
			' Load licensing information
			Dim productModels As DataTable = Nothing
			' This runs for every branch and relies on dbAdapter having been assigned above.
			dbAdapter.GetServiceProductModels(productModels)
			myLicense.UpdateServiceModelsList(productModels)
		Finally
			' Set network information
			If My.Settings.IsSQLAdapter Then
				StatusLabelServer.Text = "Server: " & My.Settings.SQLServerName
			Else
				StatusLabelServer.Text = "Server: MS-Access"
			End If

			StatusLabelDatabase.Text = "Database: " & GetDatabaseNameFromSettings()

			' Set up station specific database information
			If dbAdapter IsNot Nothing Then dbAdapter.stationAssetsMDBPath = GeStationDataMdbPath()
		End Try
		Return updateBackup

	End Function

	Private Sub UpdateSplashScreen(ByVal message As String)
		' The splash status is only written once its handle exists. DoEvents lets the new text
		' paint.
		If My.Forms.SplashScreen.IsHandleCreated Then
			My.Forms.SplashScreen.Status.Text = message
			Application.DoEvents()
		End If
	End Sub


	''' <summary>	Set up the window when a connection is made.</summary>
	Private Sub SetupUserInterface()
		' 
		'  PURPOSE: Initialize form items after a connection is made.
		'   INPUTS: None
		'  OUTPUTS: None
		' ========================================================
		WriteLog("Setting up user interface", TraceEventType.Information)

		StatusModeCombo.DropDownItems.Clear()

		StatusModeCombo.Text = "Mode:  " & appMode.ToString
		StatusLabelStation.Text = "Station: " & stationName

		' Fill the interface list
		StatusLabelVersion.Text = "Version: " & frmAbout.getServicePackageVersion(My.Settings.ProductName)
		Me.cmbInterface.Items.Clear()
		' CommInterface is comma separated and empty entries are dropped. For example, "Gpib,,Usb"
		' gives two items.
		Me.cmbInterface.Items.AddRange(My.Settings.CommInterface.Split(New String() {","}, StringSplitOptions.RemoveEmptyEntries))
		Me.cmbInterface.Text = My.Settings.ConnType

		' Set up test library label
		SetTestLibraryStatusLabel()

		' Set up standard and production items
		InitializeTestHistory()
		' Initialize all toolbars, toolstrips, and menu items
		InitializeToolBars()
		InitializeMenuBar()

		' Set up the styling for the status strip
		SetStatusStripColor()

		Application.DoEvents()

	End Sub


	Private Sub SetTestLibraryStatusLabel()
		Me.StatusLabelTestLibrary.Visible = False


	End Sub

	Public Sub ToolStripTestLibraryClick(sender As Object, e As EventArgs)
		' 
		'  PURPOSE: Called when a new test library is clicked to 
		'           change the test library directory option.
		'   INPUTS: toolstrip item which called
		'           event params
		'  OUTPUTS: None
		' ========================================================
		Dim selectedToolStripButt As ToolStripItem = DirectCast(sender, ToolStripItem)

		'' Update the TL in the settings and set the status label
		Dim appSettingsToChangeTestLib As New Dictionary(Of String, String)
		appSettingsToChangeTestLib.Add("DirTestLibrary", selectedToolStripButt.ToolTipText)
		frmConfigAppSettings.ChangeAppSetting(appSettingsToChangeTestLib)
		My.Settings.Reload()

		SetTestLibraryStatusLabel()


	End Sub


	Private Function GetTestLibNameWithVersion(ByVal tlPath As String, _
																										Optional ByRef tlGPRGNumber As String = "", _
																					Optional ByRef tlPackageVer As String = "") As String
		' 
		'  PURPOSE: Reads the version info of the test library, extracts 
		'           the package and gprg str  
		'   INPUTS: path to the test library being read
		'           ByRef of the gprg number (outputted from function)
		'           ByRef of the package version (outputted from function)
		'  OUTPUTS: Test library name with version
		' ========================================================

		Dim tlVersion As String = "Test Library Version Unknown"
		' Each TLVersionInfo entry is separated by commas, and the part before ';' is a file name
		' under tlPath. Missing files are skipped, and the last file found sets the result.
		Dim appVersionInfoString As String = My.Settings.TLVersionInfo
		For Each versionInfoItem As String In appVersionInfoString.Split(",")
			Try
				Dim myFileVersionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.IO.Path.Combine(tlPath, versionInfoItem.Split(";")(0)))
				' The trailing separator is removed so GetFileName returns the folder name. For
				' example, "C:\Lib\Foo\" gives "Foo".
				If tlPath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString) Then
					tlPath = tlPath.Remove(tlPath.Length - 1)
				End If
				Dim tlName As String = System.IO.Path.GetFileName(tlPath)
				Dim installInfo As New InstallerInfo
				If FindInstallerInfo(installInfo, tlName) Then
					' If neither installer lookup matches, tlGPRGNumber keeps the value passed in.
					tlGPRGNumber = installInfo.Comments
				ElseIf FindInstallerInfo(installInfo, "Rendalor " & myFileVersionInfo.FileDescription) Then
					tlGPRGNumber = installInfo.Comments
				End If

				If myFileVersionInfo.FilePrivatePart = "0" Then
					tlPackageVer = "D" & myFileVersionInfo.FileMajorPart.ToString & "." & _
														myFileVersionInfo.FileMinorPart.ToString & "." & _
														myFileVersionInfo.FileBuildPart.ToString
				ElseIf myFileVersionInfo.FilePrivatePart = "1" Or myFileVersionInfo.FilePrivatePart = "2" Then
					tlPackageVer = "V" & myFileVersionInfo.FileMajorPart.ToString & "." & _
														myFileVersionInfo.FileMinorPart.ToString

				Else
					tlPackageVer = "T" & myFileVersionInfo.FileMajorPart.ToString & "." & _
														myFileVersionInfo.FileMinorPart.ToString & "." & _
														myFileVersionInfo.FileBuildPart.ToString
				End If

				tlVersion = tlGPRGNumber & ": " & tlName & " " & tlPackageVer
			Catch ex As FileNotFoundException
				' Do nothing and proceed to the next in the list
			End Try

		Next 'versionInfoItem In appVersionInfoString.Split(",")

		Return tlVersion

	End Function

	Private Function StartWCF() As Boolean
		' 
		'  PURPOSE: Initialize listener to communicate with executive
		'   INPUTS: None
		'  OUTPUTS: None
		' ========================================================
		Try
			'
			' Step 1 Create a URI to serve as the base address.
			Dim ipc_name As String = My.Settings.PIPE_NAME
			WriteLog("IPC Name = " & ipc_name, TraceEventType.Information)
			Dim baseAddress As New Uri(ipc_name)

			' Step 2 Create a ServiceHost instance
			host = New ServiceHost(GetType(ExecutiveInteraction), baseAddress)

			' Step 3 Add a service endpoint.
			' Step 4 Enable metadata exchange.
			WriteLog("Adding service end point @ address '" & ipc_name & "'", TraceEventType.Information)
			' Timeouts are set to the maximum so long executive calls and idle sessions are not
			' dropped by the binding. Message size is limited only by Integer.MaxValue.
			Dim binding1 As New NetTcpBinding(SecurityMode.None)
			binding1.MaxReceivedMessageSize = Integer.MaxValue
			binding1.OpenTimeout = TimeSpan.MaxValue
			binding1.CloseTimeout = TimeSpan.MaxValue
			binding1.SendTimeout = TimeSpan.MaxValue
			binding1.ReceiveTimeout = TimeSpan.MaxValue
			host.AddServiceEndpoint(GetType(IAppInteraction), binding1, ipc_name)
			' A metadata behavior must be present before the MEX endpoint can be added. "MEX" is
			' resolved relative to the base address.
			Dim smb As ServiceMetadataBehavior = host.Description.Behaviors.Find(Of ServiceMetadataBehavior)()
			If smb Is Nothing Then
				smb = New ServiceMetadataBehavior
				host.Description.Behaviors.Add(smb)
			End If
			host.AddServiceEndpoint(GetType(IMetadataExchange), binding1, "MEX")

			' Step 5 :Start this service.
			WriteLog("Starting service", TraceEventType.Information)
			host.Open()
			' Under Mono, Open leaves an ambient transaction on this (UI) thread; every database
			' connection opened here afterwards would enlist in it and fail for want of a DTC.
			System.Transactions.Transaction.Current = Nothing
			WriteLog("Service started successfully", TraceEventType.Information)
		Catch ex As CommunicationException
			WriteLog(ex.Message, TraceEventType.Error)
			Return False
		End Try
		Return True
	End Function
	Private Function IsThreadActive(ByRef thr As Thread) As Boolean
		If thr Is Nothing OrElse (thr.IsAlive = False) Then Return False
		' Only Running or WaitSleepJoin count as active. A thread that is alive but in any other
		' state, including combined flags such as a pending abort, counts as inactive.
		If (thr.ThreadState = System.Threading.ThreadState.Running Or thr.ThreadState = System.Threading.ThreadState.WaitSleepJoin) Then
			Return True
		Else
			Return False
		End If
	End Function

	Private Sub InitializeMenuBar()
		TestToolStripMenuItem.Visible = False
		ReportsToolStripMenuItem.Visible = False
		ShipUtilityToolStripMenuItem.Visible = False
		OptionsToolStripMenuItem.Visible = False
		ToolStripSeparator16.Visible = False
	End Sub

	Private Sub InitializeToolBars()
		CalibrationControlToolStrip.Visible = False
		ServiceToolStrip.Visible = True
		ProductionToolStrip.Visible = False
	End Sub

	''' <summary>
	''' Check in each device's thread is still alive.  Used to disable
	''' object changes during Runtime/Calibration.
	''' Consider moving code into a timer or tying into Executive
	''' </summary>
	''' <param name="state">Dummy variable for Threading</param>
	Private Sub CheckIfThreadsRunning(ByVal state As Object)
		' 
		'  PURPOSE: Check in each device's thread is still alive.
		'           Consider moving code into a timer or tying into Executive
		'   INPUTS: Object (dummy parameter for Threading)
		'  OUTPUTS: None
		' ========================================================
		If Not Me.Created Then Exit Sub
		' Check for threads
		' Each tabpage is associated with a specific device
		' The tabpage.name = device.name = executive worker . identifier
		' Uses a timer to check the thread status
		If workerLookup IsNot Nothing Then
			' Backup results are synced only when no worker is active, so nothing is merged while
			' a test is running.
			For Each exec As ExecutiveWorker In workerLookup.Values
				If IsThreadActive(exec.Task) Then
					areWorkersActive = True
					Exit Sub
				End If
			Next exec
		End If

		' Lost connection to database
		areWorkersActive = False
		If adapterDisconnected Then
			If Not dbAdapter Is Nothing Then
				If dbAdapter.IsInBackupMode Then

					' Synch the Backup database results to network
					WriteLog("Synchronizing backup results with network database", TraceEventType.Information)
					Try
						' On failure the method returns with adapterDisconnected still True, so
						' the next check retries the sync.
						If Not dbAdapter.SyncBackupWithNetworkDatabase(stnType, "") Then
							WriteLog("Failed to synchronize backup database with network database", TraceEventType.Error)
							Return
						End If
					Catch ex As NotSupportedException
						' After this message the flag is still cleared below, so an unsupported
						' sync is not retried.
						MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Backup Unsupported")
					End Try
					' Database back online
					adapterDisconnected = False

					' Set the tool strip text
					If (Not dbAdapter.IsInBackupMode) Then
						If My.Settings.IsSQLAdapter Then
							StatusLabelServer.Text = "Server: " & My.Settings.SQLServerName
						Else
							StatusLabelServer.Text = "Server: MS-Access"
						End If
						StatusLabelDatabase.Text = "Database: " & GetDatabaseNameFromSettings()
						StatusLabelDatabase.ForeColor = Color.Black
					End If
				End If
			End If
		End If
	End Sub

	' Picture relating to the test setup available for the test setup ID
	Friend Function IsPictureAvailable(ByRef picture As PictureBox, ByVal setupID As Long) As Boolean

		' Only a positive setup ID that matches exactly one setup row can have a picture.
		If setupID <= 0 Then
			Return False
		End If


		Dim setup As New DataTable
		If Not dbAdapter.GetTestSetupFromSetupID(setup, setupID) Then
			Return False
		End If

		If setup.Rows.Count <> 1 Then
			Return False
		End If

		' DirTestLibrary is concatenated directly, so it must end with a separator.
		Dim picFilepath As String = My.Settings.DirTestLibrary & "Pictures\\" & setup.Rows(0).Item("Picture")
		If Not File.Exists(picFilepath) Then
			Return False
		End If

		picture = New PictureBox
		' Image.FromFile keeps the file open until the image is disposed.
		picture.Image = Image.FromFile(picFilepath)
		picture.SizeMode = PictureBoxSizeMode.Normal


		Return True 'found Picture

	End Function


#Region "Executive Interaction"


	' Display error information from the executive
	Private Sub ShowExecutiveError(ByVal source As String, ByVal methodName As String, ByVal description As String)
		' 
		'  PURPOSE: Show error information from the executive
		'   INPUTS: Source name
		'           Name of offending method
		'           Error occurred
		'  OUTPUTS: None
		' ========================================================
		Dim errDescription As String = "An exception occurred: " & vbNewLine & _
																		"Source: " & source & vbNewLine & _
																		"Method Name: " & methodName & vbNewLine & _
																		"Description: " & description

		WriteLog(errDescription, TraceEventType.Error)
		ExecMsgBox(source & vbNewLine & vbNewLine & description, MsgBoxStyle.Critical, methodName)
	End Sub

#End Region 'Executive Interaction

	''' <summary>	Change the user-settable name for this computer.</summary>
	Private Sub SetStationName()
		' 
		'  PURPOSE: Change the user-settable name for this computer.
		'   INPUTS: None
		'  OUTPUTS: None
		' ========================================================

		Dim stationNameInput As String = InputBox("Please type in a name for the station", "Set Station Name", Environment.MachineName)
		' A cancelled InputBox returns an empty string, which leaves the station name unchanged.
		If String.IsNullOrEmpty(stationNameInput) Then
			Exit Sub
		End If
		stationName = stationNameInput
		WriteStationNameToFile(Me.stationNameFile, stationName)

		' change the status label
		StatusLabelStation.Text = "Station: " & stationName

	End Sub

	Friend Function ExecMsgBox(ByVal message As String, ByVal style As MsgBoxStyle, ByVal title As String) As MsgBoxResult
		' 
		'  PURPOSE: Call msgbox
		'   INPUTS: message string
		'           style of msgbox
		'           title for window
		'  OUTPUTS: Result of msgbox
		' ========================================================

		If Me.InvokeRequired Then
			Dim params(2) As Object
			params(0) = message
			params(1) = style
			params(2) = title
			' The same Invoke pattern as the button setter. The message box is shown on the UI
			' thread and its result is returned to the calling thread.
			Return CType(Me.Invoke(New MsgBoxDelegate(AddressOf ExecMsgBox), params), Integer)
		Else
			Return MsgBox(message, style, title)
		End If
	End Function

	Private Sub GetDisconnectedEquipment(ByRef unusableEquipment As IList(Of StationManager.AssetInfo))
		' The caller always gets a new list. It is empty when the equipment query fails or returns
		' nothing.
		unusableEquipment = New List(Of StationManager.AssetInfo)
		Dim equipmentList As List(Of StationManager.AssetInfo) = Nothing
		If Not stationMgr.GetRemoteStationEquipment(equipmentList) Then
			Return
		End If
		If equipmentList IsNot Nothing Then

			If equipmentList.Count = 0 Then
				' Nothing to check
				Exit Sub
			End If

			' Get available GPIB instruments
			Dim availableInstrumentsList(0) As String
			InstrumentAdapter.FindInstrument(GetInterfaceType("Gpib"), availableInstrumentsList)

			For Each asset As StationManager.AssetInfo In equipmentList

				Dim addressError As String = ""

				' check if instrument at given address is connected to this port
				If IsAddressValid(asset.InterfaceType, asset.Address, addressError) Then
					' Check if the asset is connected
					Dim deviceInfo As Object = Nothing
					' Continue For skips the Add below, so every asset that reaches the end of
					' this body counts as unusable. That covers a failed read, an address not
					' listed on GPIB, an empty GPIB list or an invalid address.
					If IsUSBPowerSensor(asset.ModelNumber) Then
						If ReadUSBPowerSensorInfo(asset.InterfaceType, asset.Address, deviceInfo) Then Continue For

					ElseIf asset.InterfaceType.Equals(GetInterfaceType("Gpib")) Then
						' Check to see if the asset is in the list of instruments
						If Not (IsNothing(availableInstrumentsList) Or String.IsNullOrEmpty(availableInstrumentsList(0))) Then
							' Can't check DUT on GPIB when using Assist to see if the instrument is available
							' Check to see if the GPIB address is listed
							Dim isAddressPresent As Boolean = False
							For Each equipment As String In availableInstrumentsList
								' Look for visa address
								Dim visaAddress As String = Regex.Match(equipment, "::(\d+)::").Groups(1).Value
								If String.Compare(visaAddress, asset.Address, True) = 0 Then
									isAddressPresent = True
								End If
							Next equipment

							If isAddressPresent Then
								If ReadDUTInfo(asset.InterfaceType, asset.Address, deviceInfo) Then
									Continue For
								End If
							End If
						End If

					Else
						' Not GPIB and should be able to check the VISA driver
						If ReadDUTInfo(asset.InterfaceType, asset.Address, deviceInfo) Then
							Continue For
						End If
					End If
				Else
					' Invalid address

					' Disregard issues when checking health
					MsgBox(addressError, MsgBoxStyle.Exclamation, "Invalid Address (" & asset.Manufacturer & " " & asset.ModelNumber & ")")

				End If

				unusableEquipment.Add(asset)
				Application.DoEvents()
			Next asset
		End If

	End Sub


#End Region 'Methods

End Class
