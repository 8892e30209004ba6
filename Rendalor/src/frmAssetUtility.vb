' Maintains the station's list of test assets in a dialog. The constructor loads the local station
' database into the shared assets DataTable, and Load binds that table to dgvAssets. Users then
' edit rows, add them, remove them or import them from a kit file, and on accept the table's
' pending changes are written back. When tracking is enabled, the network asset database is
' written before the local one, because the network step can reject an added row and so drop it
' from the local change set. A custom button cell checks each row's instrument connection by
' querying the device at its interface and address, and paints the result as a status glyph. The
' nested transaction class holds the SQL, and the location helpers keep the network database's
' asset-to-location links.
Imports System.IO

Public Class frmAssetUtility
    ''' <summary>
    ''' Field initializers run before this body, so localAssetsFilePath is already set when the
    ''' local database is opened here, and assets is filled before Load binds it to the grid.
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim utility As New AssetUtilityTransaction(localAssetsFilePath)
        ' Fills assets with every row of the local Assets table; this one table is what the grid
        ' edits and what GetChanges later compares to decide what to save.
        utility.GetLocalAssets(assets)

        ' Widens InterfaceAddress in the database itself when the loaded column reports a limit
        ' under 50 characters. A DataColumn with no loaded limit reports MaxLength -1, which also
        ' passes this test.
        If assets.Columns("InterfaceAddress").MaxLength < 50 Then ' resolve legacy database configuration
            utility.AlterColumn("Assets", "InterfaceAddress", "text(50)")
        End If

        ' Brings interface names that differ only in letter case to the exact spellings used by
        ' the Interface combo box, so a stored value matches one of its items.
        For Each row As DataRow In assets.Rows
            ' The first group matches TCPIP, GPIB or USB ignoring case, and the second excludes
            ' exact matches. For example, "tcpip" is rewritten to "TCPIP", "TCPIP" is left alone,
            ' and "Serial" or "serial" never qualifies. Writing the cell changes the row, so it
            ' can appear in GetChanges and be saved back.
            If (String.Compare(CType(row(10), String), INTFTCPIP, True) = 0 Or String.Compare(CType(row(10), String), INTFGPIB, True) = 0 Or String.Compare(CType(row(10), String), INTFUSB, True) = 0) And Not (String.Compare(CType(row(10), String), INTFTCPIP, False) = 0 Or String.Compare(CType(row(10), String), INTFGPIB, False) = 0 Or String.Compare(CType(row(10), String), INTFUSB, False) = 0) Then
                row(10) = (CType(row(10), String)).ToUpper
            End If
        Next

        ' Refreshing from the tracking system is not offered in these install modes;
        ' UpdateAssetInformation also returns early in the same two modes.
        If modGlobal.InstallMode = modGlobal.InstallModeEnum.Service OrElse modGlobal.InstallMode = modGlobal.InstallModeEnum.Open Then
            btnRefresh.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by every handler. Grid edits, adds, removes and kit imports all change this table,
    ''' and both update routines read its pending changes.
    ''' </summary>
    Dim assets As DataTable = New DataTable
    ''' <summary>
    ''' Station database path, opened in the constructor and by UpdateLocalAssets.
    ''' </summary>
    Dim localAssetsFilePath As String = modGlobal.GeStationDataMdbPath
    ''' <summary>
    ''' Network database path, used for asset groups and by UpdateNetworkAssets when tracking is
    ''' enabled.
    ''' </summary>
    Dim networkAssetsFilePath As String = modGlobal.GetAllAssetsMdbPath

    ''' <summary>
    ''' These spellings are the Interface combo items (via GetInterfaceTypes) and the values
    ''' compared during validation and verification.
    ''' </summary>
    Const INTFNONE As String = "None"
    Const INTFGPIB As String = "GPIB"
    Const INTFTCPIP As String = "TCPIP"
    Const INTFSERIAL As String = "Serial"
    Const INTFUSB As String = "USB"
    Const INTFOTHER As String = "Other"

    ''' <summary>
    ''' Connection verification results. VerifyInterfaceCell.Paint tests the literal numbers 1 to 4,
    ''' so those must stay equal to these constants.
    ''' </summary>
    Const INTFVER_NONE = 0
    Const INTFVER_SUCC = 1
    Const INTFVER_FAILED = 2
    Const INTFVER_WRONG = 3
    Const INTFVER_UNKNOWN = 4

    ' Doubles single quotes so a value can be placed inside a quoted SQL literal
    Private Shared Function EscapeSql(ByVal value As Object) As String
        ' Nothing and DBNull both become an empty string, so a null column is written as ''. A
        ' value such as ab'c becomes ab''c.
        If value Is Nothing OrElse IsDBNull(value) Then
            Return String.Empty
        End If
        Return CStr(value).Replace("'", "''")
    End Function

    Private Sub frmAssetUtility_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bsAssetsTable As New BindingSource
        bsAssetsTable.DataSource = assets
        ' Sorting here orders the initial view; later sorting is done by hand in the header click
        ' handler, because SetupAssetsDGV makes every column NotSortable.
        bsAssetsTable.Sort = "AssetNumber ASC"
        dgvAssets.DataSource = bsAssetsTable

        ' Set column names
        SetupAssetsDGV()
        ' Clearing the selection and focusing txtAsset means Remove uses typed text rather than a
        ' default first-row selection.
        dgvAssets.ClearSelection()
        txtAsset.Select()

        ' Display import verification kit data button
        If modGlobal.GetProductName = modGlobal.ProductName.VNA_AACS Or _
            modGlobal.GetProductName = modGlobal.ProductName.PVS Then
            btnImportKit.Visible = True
        Else
            btnImportKit.Visible = False
        End If

        ' Modify column item to indicate expected date format
        ' Let users edit this information if we're not using MetTeam
        If Not My.Settings.UseMETrack Then
            Dim col As DataGridViewColumn
            For Each col In dgvAssets.Columns
                ' This runs after SetupAssetsDGV, so it overrides that method's ReadOnly flags for
                ' every column still visible, except AssetNumber. Columns hidden there keep their
                ' flags.
                If col.Visible And Not col.Name.Equals("AssetNumber") Then
                    col.ReadOnly = False
                    If col.Name.Equals("CalDueDate") Then
                        ' Appends the current culture's short date pattern to the header, for
                        ' example "Cal Due Date (M/d/yyyy)" under a US culture; CellValidating
                        ' checks input against the same culture.
                        col.HeaderCell.Value = col.HeaderCell.Value & " (" & System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & ")"

                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Select-all after adding lets the next typed asset number replace the previous one.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        AddAsset()
        txtAsset.SelectAll()
        txtAsset.Focus()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        RemoveSelectedAssets()
    End Sub

    ''' <summary>
    ''' Closes with OK whether or not anything changed; saving runs only when the DataTable holds
    ''' pending changes.
    ''' </summary>
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        ' Check if user made any changes to assets list via this dialog
        dgvAssets.EndEdit()
        ' Commits the cell edit in progress and the BindingSource's current row into assets;
        ' without this, the last edit would be missing from GetChanges.
        CType(dgvAssets.DataSource, BindingSource).EndEdit()
        ' GetChanges returns Nothing when there are no added, modified or deleted rows.
        Dim tmp As DataTable = assets.GetChanges
        If tmp Is Nothing Then
            ' nothing changed
            Me.DialogResult = DialogResult.OK
            Me.Close()
            Exit Sub
        End If

        ' something changed
        saveAssetListChanges()
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' The network database is updated first: UpdateNetworkAssets may call RejectChanges on an
    ''' added row, removing it from assets, so the later local update no longer inserts it. Any
    ''' failure shows a message and stops before the later steps.
    ''' </summary>
    Private Sub saveAssetListChanges()
        ' Update local and/or network databases
        If My.Settings.AssetTracking = True Then
            ' Network writes happen only when both asset tracking and the tracking system are
            ' enabled; otherwise only the local database is written.
            If My.Settings.UseMETrack = True Then
                If Not File.Exists(networkAssetsFilePath) Then
                    MsgBox(networkAssetsFilePath, MsgBoxStyle.Critical, "Missing Network Assets File")
                    Exit Sub
                End If
                ' A missing network file or a failed network update returns before the local
                ' database is touched.
                If Not UpdateNetworkAssets(networkAssetsFilePath) Then
                    MsgBox("Failed to update network assets.", MsgBoxStyle.Exclamation, "Network Assets Database Error")
                    Exit Sub
                End If
            End If
        End If

        ' Local changes are saved after the network step. Cached station equipment is cleared only
        ' when this succeeds.
        If Not UpdateLocalAssets() Then
            MsgBox("Failed to update local assets.", MsgBoxStyle.Exclamation, "Local Assets Database Error")
            Exit Sub
        End If

        ' clear the asset information stored in memory
        StationManager.ClearNonIDNEquipment()
    End Sub

    Private Sub dgvAssets_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAssets.CellContentClick
        ' Row index -1 is the header row, which has no verify cell.
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        ' Determine if user is clicking on a Verify Interface Cell
        Dim cell As DataGridViewCell = dgvAssets.Rows(e.RowIndex).Cells(e.ColumnIndex)
        ' Only cells of the custom verification button type respond; clicks on other columns do
        ' nothing here.
        If cell.GetType Is GetType(VerifyInterfaceCell) Then
            Dim verifyCell As VerifyInterfaceCell = DirectCast(cell, VerifyInterfaceCell)
            ' Queries the device at the row's stored interface and address. Through ByRef, the
            ' cell's model and sn receive what the device reported, for the tooltip.
            verifyCell.ConnectionVerifState = GetAssetInterfaceVerificationState(e.RowIndex, verifyCell.model, verifyCell.sn)
            verifyCell.connInterface = CStr(dgvAssets.Rows(e.RowIndex).Cells("RemoteInterfaceType").Value)
            If (Not IsDBNull(dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value)) Then
                verifyCell.address = CStr(dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value)
            Else
                verifyCell.address = String.Empty
            End If
            ' When the stored address does not reach the expected device, searches USB and GPIB
            ' for the same model and serial elsewhere and offers to store the address where it was
            ' found.
            If verifyCell.ConnectionVerifState <> INTFVER_SUCC Then
                If String.Compare(CStr(dgvAssets.Rows(e.RowIndex).Cells("RemoteInterfaceType").Value), INTFUSB, True) = 0 Then
                    ' Check if we connect to another under the same USB devices
                    Dim tmpAddresses(0) As String
                    Dim option2Index As Integer
                    ' Fills tmpAddresses with the USB instrument addresses that were found; unused
                    ' slots may be Nothing, which the loop skips.
                    InstrumentAdapter.FindInstrument(GetInterfaceType("Usb"), tmpAddresses)
                    For option2Index = 0 To tmpAddresses.Length - 1
                        ' An address is a candidate when it contains the row's serial number
                        ' without leading zeros; a serial of "00123" is searched as "123".
                        If Not tmpAddresses(option2Index) Is Nothing AndAlso tmpAddresses(option2Index).Contains(dgvAssets.Rows(e.RowIndex).Cells("SerialNumber").Value.ToString.TrimStart("0"c)) Then
                            ' Verifies the candidate address with the row's own interface, model
                            ' and serial. The cell's model and sn are overwritten with what that
                            ' device reported.
                            Dim ver2nd As Integer = GetAssetInterfaceVerificationState(CType(dgvAssets.Rows(e.RowIndex).Cells("RemoteInterfaceType").Value, String), tmpAddresses(option2Index), CType(dgvAssets.Rows(e.RowIndex).Cells("ModelNumber").Value, String), CType(dgvAssets.Rows(e.RowIndex).Cells("SerialNumber").Value, String), verifyCell.model, verifyCell.sn)
                            If ver2nd = INTFVER_SUCC Then
                                ' only asks whether user wants to connect to the device listed in option 2
                                If MsgBox("Asset " + dgvAssets.Rows(e.RowIndex).Cells("AssetNumber").Value + " (" + dgvAssets.Rows(e.RowIndex).Cells("ModelNumber").Value + " S/N: " + dgvAssets.Rows(e.RowIndex).Cells("SerialNumber").Value + ") is found at " + dgvAssets.Rows(e.RowIndex).Cells("Interface").Value + " " + tmpAddresses(option2Index) + "." + vbCrLf + vbCrLf + "Would you like to update Asset database with this address?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    ' Assigning the address raises CellValueChanged, whose handler
                                    ' resets the row's verification state to none. The state is
                                    ' set after the assignment so that the success result
                                    ' survives. The loop does not stop, so several matching
                                    ' addresses can each prompt the user.
                                    dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value = tmpAddresses(option2Index)
                                    verifyCell.ConnectionVerifState = ver2nd
                                End If
                            End If

                        End If
                    Next
                ElseIf String.Compare(CStr(dgvAssets.Rows(e.RowIndex).Cells("RemoteInterfaceType").Value), INTFGPIB, True) = 0 Then
                    ' Find out the GPIB devices connected to the system
                    Dim AddrTable As DataTable = Nothing
                    ' ScanGPIBBus fills AddrTable with the devices found on the bus, with Model,
                    ' SN and Address columns.
                    frmMain.ScanGPIBBus(AddrTable)

                    For Each addrRow As DataRow In AddrTable.Rows
                        ' A bus entry matches when both model and serial are present and equal to
                        ' the row's, ignoring case and leading zeros in the serial, so "0456"
                        ' matches "456".
                        If Not IsDBNull(addrRow("Model")) AndAlso Not IsDBNull(addrRow("SN")) AndAlso String.Compare(CType(addrRow("Model"), String), CType(dgvAssets.Rows(e.RowIndex).Cells("ModelNumber").Value, String), True) = 0 AndAlso String.Compare(addrRow("SN").ToString.TrimStart("0"c), dgvAssets.Rows(e.RowIndex).Cells("SerialNumber").Value.ToString.TrimStart("0"c), True) = 0 Then
                            If MsgBox("Asset " + dgvAssets.Rows(e.RowIndex).Cells("AssetNumber").Value + " (" + dgvAssets.Rows(e.RowIndex).Cells("ModelNumber").Value + " S/N: " + dgvAssets.Rows(e.RowIndex).Cells("SerialNumber").Value + ") is found at " + dgvAssets.Rows(e.RowIndex).Cells("Interface").Value + " " + addrRow("Address") + "." + vbCrLf + vbCrLf + "Would you like to update Asset database with this address?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value = addrRow("Address")
                                ' A bus match is taken as proof of the right device, so success is
                                ' set without querying the address again.
                                verifyCell.ConnectionVerifState = INTFVER_SUCC
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the row's interface, model, serial and address cells, with a DBNull address becoming
    ''' empty, and hands them to the overload that talks to the device.
    ''' </summary>
    Private Function GetAssetInterfaceVerificationState(ByVal rowIndex As Integer, ByRef devModel As String, ByRef devSN As String) As Integer
        Dim assetInterface As String = dgvAssets.Rows(rowIndex).Cells("RemoteInterfaceType").Value
        Dim assetModel As String = dgvAssets.Rows(rowIndex).Cells("ModelNumber").Value
        Dim assetAddr As String = String.Empty
        If (Not IsDBNull(dgvAssets.Rows(rowIndex).Cells("InterfaceAddress").Value)) Then
            assetAddr = dgvAssets.Rows(rowIndex).Cells("InterfaceAddress").Value
        End If
        Dim assetSN As String = dgvAssets.Rows(rowIndex).Cells("SerialNumber").Value

        Return GetAssetInterfaceVerificationState(assetInterface, assetAddr, assetModel, assetSN, devModel, devSN)
    End Function

    ''' <summary>
    ''' Returns one of the INTFVER values. devModel and devSN are cleared first, so every early
    ''' return leaves them empty; only a device that identified itself fills them.
    ''' </summary>
    Private Function GetAssetInterfaceVerificationState(ByVal assetInterface As String, ByVal assetAddr As String, _
                                                        ByVal assetModel As String, ByVal assetSN As String, _
                                                        ByRef devModel As String, ByRef devSN As String) As Integer
        Dim DUTInfo As Object = Nothing
        Dim verifState As Integer
        devModel = String.Empty
        devSN = String.Empty

        ' An asset with interface None has nothing to connect to and counts as verified without
        ' any device access.
        If String.Compare(assetInterface, INTFNONE, True) = 0 Then
            Return INTFVER_SUCC
        End If

        ' USB power sensors are read through their own routine; all other models use the generic
        ' device information read. A failed read means nothing answered at that address.
        If IsUSBPowerSensor(assetModel) Then
            If Not frmMain.ReadUSBPowerSensorInfo(GetInterfaceType(assetInterface), assetAddr, DUTInfo) Then
                Return INTFVER_FAILED
            End If
        Else
            If Not frmMain.ReadDUTInfo(GetInterfaceType(assetInterface), assetAddr, DUTInfo) Then
                Return INTFVER_FAILED
            End If
        End If

        ' The device answered but gave no model number, so the state is unknown rather than wrong.
        ' The cell shows this as OK with no identification response.
        If IsNothing(DUTInfo.ModelNumber) Then
            Return INTFVER_UNKNOWN
        End If

        Dim VART_MODEL As Boolean = (String.Compare(DUTInfo.ModelNumber, assetModel, True) = 0)
        ' Serials are compared ignoring case and leading zeros on both sides; "000456" and "456"
        ' are equal, while "456" and "4560" are not.
        Dim VART_SN As Boolean = (String.Compare(DUTInfo.SerialNumber.TrimStart("0"c), assetSN.TrimStart("0"c), True) = 0)

        ' Both model and serial must match; a device at the address with any other identity is
        ' reported as the wrong device.
        If VART_MODEL And VART_SN Then
            verifState = INTFVER_SUCC
        Else
            verifState = INTFVER_WRONG
        End If
        ' These ByRef outputs carry the identity actually found, which the verify cell shows in
        ' its tooltip.
        devModel = DUTInfo.ModelNumber
        devSN = DUTInfo.SerialNumber
        Return verifState
    End Function

    ''' <summary>
    ''' Paints the whole row red when calibration is required and the due date has passed; the
    ''' verification column is excluded so its status colors are not overwritten. Rows without a due
    ''' date keep the grid's default background.
    ''' </summary>
    Private Sub dgvAssets_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgvAssets.CellFormatting
        Dim row As DataGridViewRow = dgvAssets.Rows(e.RowIndex)
        ' Flag cal date that is past today
        If CType(row.Cells("IsCalRequired").Value, Boolean) AndAlso _
           Not (TypeOf row.Cells("CalDueDate").Value Is DBNull) AndAlso _
           (CDate(row.Cells("CalDueDate").Value) < Now) AndAlso _
           (dgvAssets.Columns(e.ColumnIndex).GetType IsNot GetType(VerifyInterfaceColumn)) Then
            ' Color Cal Due Date column with RED if past today
            e.CellStyle.BackColor = Color.Red
        Else
            e.CellStyle.BackColor = dgvAssets.DefaultCellStyle.BackColor
        End If
    End Sub

    ''' <summary>
    ''' Columns are NotSortable, so sorting is driven here. Clicking the sorted column again
    ''' reverses its direction, a different column sorts ascending, and the verification column
    ''' header instead re-verifies every row.
    ''' </summary>
    Private Sub dgvAssets_ColumnHeaderMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvAssets.ColumnHeaderMouseClick
        Dim previousColumn As DataGridViewColumn = dgvAssets.SortedColumn
        Dim newColumn As DataGridViewColumn = dgvAssets.Columns(e.ColumnIndex)
        If newColumn.GetType Is GetType(VerifyInterfaceColumn) Then
            Me.Cursor = Cursors.WaitCursor
            UpdateConnectionVerificationColumn()
            Me.Cursor = Me.DefaultCursor
        ElseIf previousColumn IsNot Nothing AndAlso previousColumn.Name.Equals(newColumn.Name) Then
            ' Same column as the current sort: ascending becomes descending, and any other order
            ' becomes ascending.
            If dgvAssets.SortOrder = SortOrder.Ascending Then
                dgvAssets.Sort(newColumn, System.ComponentModel.ListSortDirection.Descending)
            Else
                dgvAssets.Sort(newColumn, System.ComponentModel.ListSortDirection.Ascending)
            End If
        Else
            dgvAssets.Sort(newColumn, System.ComponentModel.ListSortDirection.Ascending)
        End If
    End Sub

    ''' <summary>
    ''' Verifies every row's connection and stores the state, the found model and serial, the
    ''' interface and the address in that row's verify cell. These are cell fields, not bound
    ''' values, so the grid is refreshed at the end to repaint them. Each device query runs in turn,
    ''' so the time grows with the number of rows.
    ''' </summary>
    Private Sub UpdateConnectionVerificationColumn()
        Dim devModel As String = String.Empty
        Dim devSN As String = String.Empty

        ' devModel and devSN are reused across rows; the called function clears them before each
        ' query, so no row inherits another row's identity.
        For row As Integer = 0 To dgvAssets.Rows.Count - 1
            For Each cell As DataGridViewCell In dgvAssets.Rows(row).Cells
                If cell.GetType Is GetType(VerifyInterfaceCell) Then
                    Dim verifyCell As VerifyInterfaceCell = DirectCast(cell, VerifyInterfaceCell)
                    verifyCell.ConnectionVerifState = GetAssetInterfaceVerificationState(row, devModel, devSN)
                    verifyCell.model = devModel
                    verifyCell.sn = devSN
                    verifyCell.connInterface = CStr(dgvAssets.Rows(row).Cells("RemoteInterfaceType").Value)
                    If (Not IsDBNull(dgvAssets.Rows(row).Cells("InterfaceAddress").Value)) Then
                        verifyCell.address = CStr(dgvAssets.Rows(row).Cells("InterfaceAddress").Value)
                    Else
                        verifyCell.address = String.Empty
                    End If
                End If
            Next
        Next

        ' Ensure all cells in column are redrawn
        dgvAssets.Refresh()
    End Sub

    ''' <summary>
    ''' Changing a row's interface or address makes any earlier verification result stale, so the
    ''' row's verify cell returns to the unverified state.
    ''' </summary>
    Private Sub dgvAssets_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvAssets.CellValueChanged
        If e.RowIndex < 0 Then
            Exit Sub
        End If

        ' Matches on header text, not column name, so this relies on the "Address" header set in
        ' SetupAssetsDGV.
        If dgvAssets.Columns(e.ColumnIndex).HeaderText.Equals("Interface") Or _
           dgvAssets.Columns(e.ColumnIndex).HeaderText.Equals("Address") Then
            ' Reset the connection verification state
            Dim cell As DataGridViewCell
            For Each cell In dgvAssets.Rows(e.RowIndex).Cells
                If cell.GetType Is GetType(VerifyInterfaceCell) Then
                    Dim verifyCell As VerifyInterfaceCell = DirectCast(cell, VerifyInterfaceCell)
                    verifyCell.ConnectionVerifState = INTFVER_NONE
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Blocks leaving a row whose interface and address disagree. Setting e.Cancel keeps focus on
    ''' the row until the user corrects it.
    ''' </summary>
    Private Sub dgvAssets_RowValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvAssets.RowValidating
        Dim errMsg As String = String.Empty

        ' A row whose second cell holds Nothing has no data yet and is not checked.
        If dgvAssets.Rows(e.RowIndex).Cells(1).Value Is Nothing Then
            Exit Sub
        End If

        ' Interface None must have a blank address, any other interface needs a non-blank address,
        ' and a non-blank address must pass IsAddressValid for its interface type.
        If dgvAssets.Columns.Contains("RemoteInterfaceType") And dgvAssets.Columns.Contains("InterfaceAddress") Then
            ' Validate the address value
            Dim assetSN As String = dgvAssets.Rows(e.RowIndex).Cells("AssetNumber").Value

            ' An address made only of spaces counts as blank for interface None.
            If dgvAssets.Rows(e.RowIndex).Cells("RemoteInterfaceType").Value = INTFNONE Then
                If Not (TypeOf (dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value) Is DBNull) Then
                    Dim error_tmp As String = dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value

                    ' Interface is None but an address is provided
                    If Len(error_tmp.Trim) > 0 Then
                        MsgBox("Selected 'Interface' is None, but 'Address' is provided.  Please select a valid 'Interface' or clear the 'Address'.", _
                               MsgBoxStyle.Information, "Missing Interface (Asset " + assetSN + ")")
                        ' The user must choose an interface or clear the address before leaving
                        ' the row.
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            ElseIf TypeOf (dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value) Is DBNull OrElse String.IsNullOrEmpty(dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value) Then
                ' Address is empty for an interface other than None
                Dim error_tmp As String = dgvAssets.Rows(e.RowIndex).Cells("RemoteInterfaceType").Value
                ' Reached for any interface other than None when the address is DBNull or empty.
                MsgBox("'Address' cannot be blank.  Please provide a valid 'Address' for the " + error_tmp + " interface.", _
                        MsgBoxStyle.Information, "Missing Address (Asset " + assetSN + ")")
                e.Cancel = True
                Exit Sub
            Else
                ' Check the address format
                If Not IsAddressValid(GetInterfaceType(CType(dgvAssets.Rows(e.RowIndex).Cells("RemoteInterfaceType").Value, String)), dgvAssets.Rows(e.RowIndex).Cells("InterfaceAddress").Value, errMsg) Then
                    ' Address has an invalid format
                    MsgBox(errMsg, MsgBoxStyle.Information, "Invalid Address (Asset " + assetSN + ")")
                    ' IsAddressValid supplies the message text through errMsg, which is shown as
                    ' is.
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        End If
    End Sub

   
    ''' <summary>
    ''' An empty due date is allowed; any other text must parse as a date in the current culture,
    ''' otherwise the edit is cancelled and focus stays in the cell.
    ''' </summary>
    Private Sub dgvAssets_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvAssets.CellValidating
        If dgvAssets.Columns(e.ColumnIndex).Name.Equals("CalDueDate") Then
            ' Whitespace-only input is treated as empty and accepted.
            If Not e.FormattedValue.trim.Equals(String.Empty) Then
                If Not IsDate(e.FormattedValue) Then
                    MessageBox.Show("The value must be in valid date format: (" + System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern + ")")
                    e.Cancel = True
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the typed asset number when rows are selected makes RemoveSelectedAssets act on the
    ''' selection, since that method checks the text box first.
    ''' </summary>
    Private Sub dgvAssets_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvAssets.SelectionChanged
        If dgvAssets.SelectedRows.Count > 0 Then
            txtAsset.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Cancels the grid's own delete so Delete-key removals go through the same confirmation as the
    ''' Remove button.
    ''' </summary>
    Private Sub dgvAssets_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles dgvAssets.UserDeletingRow
        e.Cancel = True
        RemoveSelectedAssets()
    End Sub

    ''' <summary>
    ''' Typing clears the grid selection so the typed number takes priority. Enter adds the asset
    ''' and empties the box; e.Handled stops the Enter key from reaching the text box.
    ''' </summary>
    Private Sub txtAsset_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAsset.KeyPress
        dgvAssets.ClearSelection()

        If e.KeyChar = Microsoft.VisualBasic.ChrW(Keys.Return) Then
            ' when press enter key directly, just add the asset for now.
            AddAsset()
            txtAsset.Clear()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Splits calibration-required assets into those already past due and those due within the next
    ''' seven days, by comparing now with each row's CalDueDate. Returns False, and logs the error,
    ''' if any row cannot be read or parsed. In that case the lists keep whatever was added before
    ''' the failure.
    ''' </summary>
    Friend Function GetAssetsByDueDate(ByRef expiredAssets As List(Of StationManager.AssetInfo), ByRef expiringAssets As List(Of StationManager.AssetInfo)) As Boolean
        expiredAssets = New List(Of StationManager.AssetInfo)
        expiringAssets = New List(Of StationManager.AssetInfo)

        Try
            For Each row As DataRow In assets.Rows
                ' Now minus due date is positive once the due date has passed; an asset due
                ' yesterday gives about +1 day and is expired.
                If CType(row.Item("IsCalRequired"), Boolean) AndAlso Now.Subtract(DateTime.Parse(CStr(row.Item("CalDueDate")))).TotalDays > 0 Then
                    ' already expired
                    Dim asset As New StationManager.AssetInfo
                    asset.AssetNumber = row.Item("AssetNumber")
                    asset.Manufacturer = row.Item("Manufacturer")
                    asset.ModelNumber = row.Item("ModelNumber")
                    expiredAssets.Add(asset)
                    Continue For
                End If

                ' Due within seven days: an asset due in three days gives about -3 days, which is
                ' greater than -7, so it is expiring. One due in ten days gives -10 and is in
                ' neither list.
                If CType(row.Item("IsCalRequired"), Boolean) AndAlso Now.Subtract(DateTime.Parse(CStr(row.Item("CalDueDate")))).TotalDays > -7 Then
                    ' future 7 days due to expire
                    Dim asset As New StationManager.AssetInfo
                    asset.AssetNumber = row.Item("AssetNumber")
                    asset.Manufacturer = row.Item("Manufacturer")
                    asset.ModelNumber = row.Item("ModelNumber")
                    expiringAssets.Add(asset)
                End If
            Next
            Return True
        Catch ex As Exception
            WriteLog(ex.Message, TraceEventType.Error)
            Return False
        End Try
    End Function

    Private Sub SetupAssetsDGV()
        ' Set the not display columns
        dgvAssets.Columns("AssetID").Visible = False
        dgvAssets.Columns("AssetGroup").Visible = False
        dgvAssets.Columns("RemoteInterfaceType").Visible = False

        ' Cannot add combobox column thru designer, need to do programmatically
        Dim [Interface] As New DataGridViewComboBoxColumn
        ' The combo column edits the hidden RemoteInterfaceType field. A stored value must equal
        ' one of these items exactly, which is why the constructor normalizes letter case.
        With [Interface]
            .AutoComplete = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .DataPropertyName = "RemoteInterfaceType"
            For Each i As String In GetInterfaceTypes()
                .Items.Add(i)
            Next
            .Name = "Interface"
        End With
        dgvAssets.Columns.Add([Interface])
        ' Placing Interface one position before InterfaceAddress puts the pair side by side.
        dgvAssets.Columns("Interface").DisplayIndex = dgvAssets.Columns("InterfaceAddress").DisplayIndex - 1

        Dim assetGroups As IList(Of String) = GetAssetGroups()
        Dim Group As New DataGridViewComboBoxColumn
        ' The group list comes from the network database; when that cannot be read, only the blank
        ' item is offered.
        With Group
            .AutoComplete = True
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            .DataPropertyName = "AssetGroup"
            ' add a space here so group items are not displayed when combo box is inactive
            .Items.Add(" ")
            For Each i As String In assetGroups
                .Items.Add(i)
            Next
            .Name = "Group"
        End With
        dgvAssets.Columns.Add(Group)
        ' Group is placed just after the address column.
        dgvAssets.Columns("Group").DisplayIndex = dgvAssets.Columns("InterfaceAddress").DisplayIndex + 1

        ' Set column width
        dgvAssets.Columns("AssetNumber").Width = 50
        dgvAssets.Columns("ModelNumber").Width = 70
        dgvAssets.Columns("Group").Width = 70
        dgvAssets.Columns("Description").Width = 100
        ' Most detail columns start hidden. Load then makes only the columns still visible
        ' editable, so these stay read-only.
        dgvAssets.Columns("IsCalRequired").Visible = False
        dgvAssets.Columns("IsCharacterized").Visible = False
        dgvAssets.Columns("CalDueDate").Visible = False
        dgvAssets.Columns("RemoteInterfaceType").Visible = False
        dgvAssets.Columns("InterfaceAddress").Visible = False
        dgvAssets.Columns("Interface").Visible = False
        dgvAssets.Columns("Group").Visible = False
        dgvAssets.Columns("CertificateType").Visible = False


        ' Set columns not editable
        For Each item As String In {"AssetNumber", "ModelNumber", "Manufacturer", "Description", "SerialNumber", "Description", "IsCalRequired", "CalDueDate"}
            dgvAssets.Columns(item).ReadOnly = True
        Next

        ' set all column sorting as not sortable
        Dim col As DataGridViewColumn
        ' Sorting is handled in the header click handler, so automatic sorting is off for every
        ' column, including the two combo columns added above.
        For Each col In dgvAssets.Columns
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' Set header label
        dgvAssets.Columns("AssetNumber").HeaderText = "Asset S/N"
        dgvAssets.Columns("ModelNumber").HeaderText = "Model"
        dgvAssets.Columns("InterfaceAddress").HeaderText = "Address"
        dgvAssets.Columns("SerialNumber").HeaderText = "Serial Number"
        dgvAssets.Columns("IsCalRequired").HeaderText = "Cal Required"
        dgvAssets.Columns("IsCharacterized").HeaderText = "Characterization Required"
        dgvAssets.Columns("CalDueDate").HeaderText = "Cal Due Date"
    End Sub

    ''' <summary>
    ''' Adds the asset number typed in txtAsset as a new row. Details come from the tracking system
    ''' when it is enabled, or from a dialog otherwise. Blank input, a number already in the table,
    ''' a failed lookup or a cancelled dialog adds nothing.
    ''' </summary>
    Private Sub AddAsset()
        Dim row As DataRow

        Try
            Dim SerialNum As String
            Dim existingRows() As DataRow

            ' Trim the entered asset number
            SerialNum = txtAsset.Text.Trim
            ' Text made only of spaces counts as empty and adds nothing.
            If String.IsNullOrEmpty(SerialNum) Then
                Exit Sub
            End If

            ' Check whether the asset has already been added
            existingRows = assets.Select("AssetNumber = '" & SerialNum & "'")
            If existingRows.Length > 0 Then
                MsgBox("Asset has been added already." & vbCrLf & existingRows(0)("AssetNumber") & ": " & existingRows(0)("ModelNumber") & ", " & existingRows(0)("Description"), MsgBoxStyle.Information, "Asset Available")
                Exit Sub
            End If

            ' Create a new row
            row = assets.NewRow
            ' With the tracking system, the lookup must return exactly one record. Zero records
            ' and more than one record are both refused with a message.
            If My.Settings.UseMETrack Then
                ' Query the MetTeam database
                Dim trans As New MTrackAdapter
                Dim tmp_DataTable As New DataTable
                ' A failed query leaves the table unchanged and asks the user to retry later.
                If Not trans.GetLatestAssetInformation(tmp_DataTable, SerialNum) Then
                    MsgBox("Failed to query MetTeam database." & vbCrLf & vbCrLf & "Please try again later.", MsgBoxStyle.Information, "Database Unavailable")
                    Exit Sub
                End If
                If tmp_DataTable.Rows.Count = 0 Then
                    MsgBox("Asset '" & SerialNum & "' not found in MetTeam database.", MsgBoxStyle.Information, "Unknown Asset")
                    Exit Sub
                ElseIf tmp_DataTable.Rows.Count > 1 Then
                    MsgBox("Duplicate assets found in MetTeam database for Asset Number: " & SerialNum & "." & vbCrLf & vbCrLf & "Please contact your Test Engineer.", MsgBoxStyle.Critical, "Database Error")
                    Exit Sub
                End If
                ' Copy the data returned from MetTeam into the row
                row("AssetNumber") = tmp_DataTable.Rows(0)("AssetNumber")
                row("Manufacturer") = tmp_DataTable.Rows(0)("Manufacturer")
                row("ModelNumber") = tmp_DataTable.Rows(0)("Model")
                row("Description") = tmp_DataTable.Rows(0)("Description")
                row("SerialNumber") = tmp_DataTable.Rows(0)("SerialNumber")
                ' Calibration is required only when CalRequirement is exactly "1: REQUIRED"; any
                ' other text stores False.
                row("IsCalRequired") = tmp_DataTable.Rows(0)("CalRequirement") = "1: REQUIRED"
                row("CalDueDate") = tmp_DataTable.Rows(0)("DueDate")
                ' New assets start with interface None, which needs no address and passes row
                ' validation.
                row("RemoteInterfaceType") = GetInterfaceType(INTFNONE)
            Else
                ' prompt input
                Dim assetinfoDia As New frmAssetInformation
                ' The dialog is pre-filled with the typed number as the serial; the user may
                ' change it, while AssetNumber keeps the typed value.
                assetinfoDia.txtSerialNum.Text = txtAsset.Text.Trim
                If assetinfoDia.ShowDialog() <> DialogResult.OK Then
                    Exit Sub
                Else
                    row("AssetNumber") = SerialNum
                    row("Manufacturer") = assetinfoDia.txtManufacturer.Text
                    row("ModelNumber") = assetinfoDia.txtModelNum.Text
                    row("Description") = assetinfoDia.txtDescription.Text
                    row("SerialNumber") = assetinfoDia.txtSerialNum.Text
                    row("IsCalRequired") = False
                    row("RemoteInterfaceType") = GetInterfaceType(INTFNONE)
                End If
            End If

            ' The Assets table requires these two columns (StationManager.CreateStationDB); the
            ' certificate follows the cal requirement as in StationManager's backfill.
            row("IsCharacterized") = False
            ' Both columns are set for every new row; CertificateType is the required certificate
            ' name when calibration is required, and the none name otherwise.
            row("CertificateType") = If(CBool(row("IsCalRequired")), CertNameRequired(), CertNameNone())
            ' Add the new asset to the datatable and bring focus to newly added asset
            assets.Rows.Add(row)
            ' Moves the BindingSource position to the new row so the grid scrolls to and selects
            ' it; DataSource is accessed late-bound as the BindingSource set in Load.
            dgvAssets.DataSource.Position = dgvAssets.DataSource.Find("AssetNumber", row("AssetNumber"))
        Catch ex As Exception
            ' Any exception in the steps above is reported with this one generic message, and no
            ' row is added.
            MsgBox("Please verify Asset number.", MsgBoxStyle.Information, "Add Asset Error")
        End Try
    End Sub

    ''' <summary>
    ''' Removes assets after confirmation. A typed asset number takes priority and is matched
    ''' ignoring case, stopping at the first match. Otherwise every selected row is removed. Removed
    ''' rows are only marked in assets and reach the databases when changes are saved.
    ''' </summary>
    Private Sub RemoveSelectedAssets()
        ' Get asset number in text input
        Dim asset As String = txtAsset.Text.Trim.ToLower
        ' Trimmed and lowered once here, so "  ab12 " matches an asset number of "AB12".
        If asset.Length > 0 Then
            ' Check if asset in text input is part of asset list
            For Each row As DataGridViewRow In dgvAssets.Rows
                ' The grid's blank new-row placeholder is skipped because it has no bound data.
                If Not row.IsNewRow AndAlso row.Cells("AssetNumber").Value.ToLower.Equals(asset) Then
                    Dim msg As String = "Are you sure you want to remove the asset?" + vbCrLf + vbCrLf + _
                                        "Asset Number: " + row.Cells("AssetNumber").Value + _
                                        ", Model Number: " + row.Cells("ModelNumber").Value
                    If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirm Removing Assets") = MsgBoxResult.No Then
                        ' do nothing
                        Exit Sub
                    Else
                        ' Deleting through the DataRowView marks a loaded row Deleted for the save
                        ' step, while a row added in this session is removed outright and never
                        ' reaches the databases.
                        CType(row.DataBoundItem, DataRowView).Delete()
                        Exit Sub
                    End If
                End If
            Next
            MsgBox("Asset Number " & asset & " is not found!", MsgBoxStyle.OkOnly, "Removing Assets")

        ElseIf dgvAssets.SelectedRows.Count > 0 Then
            ' Get asset number from selected row
            Dim msg As String = "Are you sure you want to remove selected assets?" & vbCrLf
            ' The confirmation lists every selected asset before anything is deleted.
            For Each row As DataGridViewRow In dgvAssets.SelectedRows
                msg = msg + vbCrLf + _
                      "Asset Number: " + row.Cells("AssetNumber").Value + _
                      ", Model Number: " + row.Cells("ModelNumber").Value
            Next

            If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirm Removing Assets") = MsgBoxResult.No Then
                ' do nothing
                Exit Sub
            Else
                For Each row As DataGridViewRow In dgvAssets.SelectedRows
                    ' Each selected row is deleted the same way as a single typed asset.
                    CType(row.DataBoundItem, DataRowView).Delete()
                Next
            End If

        Else
            ' Reached when the text box is empty and nothing is selected.
            MsgBox("Select at least one asset to remove", MsgBoxStyle.OkOnly, "Removing Assets")
        End If
    End Sub


    ''' <summary>
    ''' Returns the distinct GroupName values from the network Groups table, in the order read. A
    ''' failed query or any exception gives the list collected so far, which can be empty.
    ''' </summary>
    Private Function GetAssetGroups() As IList(Of String)
        Dim assetGroups As IList(Of String) = New List(Of String)
        Dim T_AssetGroups As New DataTable

        Try
            Dim utility As New AssetUtilityTransaction(networkAssetsFilePath)
            ' A result of -1 means the query failed.
            If utility.QueryRecordFromTable(T_AssetGroups, "SELECT * FROM Groups") = -1 Then
                Return assetGroups
            End If

            For Each row As DataRow In T_AssetGroups.Rows
                ' Duplicate group names are kept only once, so the combo box shows each name a
                ' single time.
                If Not assetGroups.Contains(row("GroupName")) Then
                    assetGroups.Add(row("GroupName"))
                End If
            Next
        Catch ex As Exception
            ' Any exception, such as an unreachable network file, leaves the group combo with only
            ' its blank item.
            Return assetGroups
        End Try

        Return assetGroups
    End Function

    ' Building list of interface type
    Private Function GetInterfaceTypes() As IList(Of String)
        ' The order here is the order shown in the Interface combo box.
        Return New String() {INTFNONE, INTFGPIB, INTFTCPIP, INTFSERIAL, INTFUSB, INTFOTHER}
    End Function

    ''' <summary>
    ''' Writes the pending changes in assets to the local Assets table. Added rows are inserted
    ''' unless their AssetNumber already exists there, modified rows are updated by AssetNumber, and
    ''' deleted rows are removed by their original AssetNumber. Returns False on the first failure,
    ''' which can leave earlier statements already applied.
    ''' </summary>
    Private Function UpdateLocalAssets() As Boolean
        Dim assetUtility As AssetUtilityTransaction = New AssetUtilityTransaction(localAssetsFilePath)
        ' A null result means nothing changed, which counts as success.
        Dim tmp As DataTable = assets.GetChanges
        If tmp Is Nothing Then
            Return True
        End If

        Try
            Dim newRows As New DataTable
            ' The condition matches no row, so newRows gets the Assets table's columns with no
            ' data; added rows are imported into it for a single insert.
            If assetUtility.QueryRecordFromTable(newRows, "SELECT * FROM Assets WHERE NULL=NULL") = -1 Then
                Return False
            End If

            ' Check new assets to avoid duplication since assets are stored on separate databases
            For Each row As DataRow In tmp.Rows
                ' Added rows are checked and collected, Modified rows are updated one by one, and
                ' any other state here is a deletion, keyed by the Original version because a
                ' deleted row's current values can no longer be read.
                If row.RowState = DataRowState.Added Then
                    Dim result As New DataTable
                    Dim sql As String = "SELECT AssetID FROM Assets WHERE AssetNumber='" & EscapeSql(row("AssetNumber")) & "'"
                    If assetUtility.QueryRecordFromTable(result, sql) = -1 Then
                        Return False
                    End If

                    If result.Rows.Count = 0 Then
                        ' An asset number already present in the local database is skipped rather
                        ' than inserted again.
                        newRows.ImportRow(row)
                    End If

                ElseIf row.RowState = DataRowState.Modified Then
                    ' Text fields pass through EscapeSql and booleans are written as True or False
                    ' literals. AssetNumber is only used in the WHERE clause, so it is never
                    ' changed by this update.
                    Dim sN As String = "RemoteInterfaceType='" & EscapeSql(row("RemoteInterfaceType")) & "'," & _
                                                               "InterfaceAddress='" & EscapeSql(row("InterfaceAddress")) & "'," & _
                                                               "IsCalRequired=" & CType(row("IsCalRequired"), Boolean).ToString & "," & _
                                                               "IsCharacterized=" & CType(row("IsCharacterized"), Boolean).ToString & "," & _
                                                               "Manufacturer='" & EscapeSql(row("Manufacturer")) & "'," & _
                                                               "ModelNumber='" & EscapeSql(row("ModelNumber")) & "'," & _
                                                               "Description='" & EscapeSql(row("Description")) & "'," & _
                                                               "SerialNumber='" & EscapeSql(row("SerialNumber")) & "'"

                    ' Due date and group are included only when not null, so clearing either one
                    ' in the grid leaves the stored database value as it was; the date is written
                    ' in current-culture format.
                    If Not IsDBNull(row("CalDueDate")) Then
                        sN &= ",CalDueDate='" & CDate(row("CalDueDate")).ToString & "'"
                    End If

                    If Not row.IsNull("AssetGroup") Then
                        sN &= ",AssetGroup='" & EscapeSql(row("AssetGroup")) & "'"
                    End If

                    Dim sW As String = "AssetNumber='" & EscapeSql(row("AssetNumber")) & "'"

                    If assetUtility.UpdateRecordInTable("Assets", sN, sW) = -1 Then
                        Return False
                    End If
                Else
                    ' user removed the asset
                    If assetUtility.DeleteLocalAsset(row("AssetNumber", DataRowVersion.Original)) = -1 Then
                        Return False
                    End If
                End If
            Next

            ' Inserting all new rows at once gives a count to check: if 3 rows are sent and only 2
            ' are inserted, the user is told 2 of 3 were saved and False is returned.
            If newRows.Rows.Count > 0 Then
                Dim result As Integer = assetUtility.InsertRecordToTable(newRows, "Assets")
                If result = -1 Then
                    Return False
                ElseIf result <> newRows.Rows.Count Then
                    MsgBox("Only " & result & " out of " & newRows.Rows.Count & " were saved." & vbCrLf & vbCrLf & "Please try saving again.", MsgBoxStyle.Critical, "Assets Not Saved")
                    Return False
                End If
            End If
        Catch ex As OleDb.OleDbException
            ' Only OleDb exceptions are caught and shown in full here; other exception types reach
            ' the caller.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Local Assets Database Exception")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sends only added and deleted assets to the network database; edits to existing rows are not
    ''' sent. An added asset is linked to this station's location, by reclaiming an unlinked record,
    ''' moving it from other locations or sharing it with them. A deleted asset is unlinked from
    ''' this station, or set to location 0 with this station recorded as its previous location when
    ''' it has a single link.
    ''' </summary>
    Private Function UpdateNetworkAssets(ByVal filename As String) As Boolean
        Dim assetUtility As AssetUtilityTransaction = New AssetUtilityTransaction(filename)
        ' Modified rows are excluded by the filter, so only inserts and deletions are compared
        ' with the network database.
        Dim tmp As DataTable = assets.GetChanges(DataRowState.Added Or DataRowState.Deleted)
        If tmp Is Nothing Then
            Return True
        End If

        Try
            Dim newRows As New DataTable
            ' An empty table with the Assets columns serves as the template for the row sent to
            ' SaveAssetAtLocation.
            If assetUtility.QueryRecordFromTable(newRows, "SELECT * FROM Assets WHERE NULL=NULL") = -1 Then
                Return False
            End If

            For Each row As DataRow In tmp.Rows
                Dim results As New DataTable
                ' query the asset in network database to see if the asset existed on other stations
                Dim sql As String = "SELECT Assets.AssetID AS AssetID,AssetNumber,Location,PrevLocation " & _
                                    "FROM Assets INNER JOIN AssetLocation ON Assets.AssetID=AssetLocation.AssetID " & _
                                    "WHERE AssetNumber='"
                ' An added row is searched by its current AssetNumber; a deleted row only has its
                ' Original version readable.
                If row.RowState = DataRowState.Added Then
                    sql &= EscapeSql(row("AssetNumber", DataRowVersion.Current)) & "'"
                Else
                    sql &= EscapeSql(row("AssetNumber", DataRowVersion.Original)) & "'"
                End If
                If assetUtility.QueryRecordFromTable(results, sql) = -1 Then
                    Return False
                End If

                If row.RowState = DataRowState.Added Then
                    ' Exactly one link row with Location 0 is an asset that was set aside when
                    ' removed from its last station; that link is reassigned to this station
                    ' instead of inserting a new asset.
                    If results.Rows.Count = 1 AndAlso results.Rows(0)("Location") = 0 Then
                        Dim locationID As Long = 0
                        ' Finds or creates this station's Locations record and returns its ID.
                        If Not SaveLocation(assetUtility, stationName, locationID) Then
                            Return False
                        End If
                        Dim sN As String = "Location=" & CStr(locationID)
                        ' Only the link still at location 0 is changed, which leaves links to
                        ' other locations untouched.
                        Dim sW As String = "AssetID=" & results.Rows(0)("AssetID") & " AND Location=0"
                        If assetUtility.UpdateRecordInTable("AssetLocation", sN, sW) = -1 Then
                            Return False
                        End If
                    Else
                        ' asset is in network database which existed on other stations
                        ' need to figure out if assets is on the same location with other station
                        Dim prevLocationID As Long = 0
                        ' Any other existing links mean the asset is held by other locations; with
                        ' no links at all, the branch is skipped and the asset is simply saved
                        ' here.
                        If results.Rows.Count > 0 Then
                            ' Create tmp table for asset and its location
                            ' ONLY WORK when asset only exists at its home station
                            Dim assetLocations As New DataTable
                            ' Lists every location linked to the asset so the user sees where it
                            ' currently belongs.
                            sql = "SELECT Locations.LocationID AS LocationID,LocationDescription " & _
                                  "FROM Locations INNER JOIN AssetLocation ON Locations.LocationID=AssetLocation.Location " & _
                                  "WHERE AssetID=" & results.Rows(0)("AssetID")
                            If assetUtility.QueryRecordFromTable(assetLocations, sql) = -1 Then
                                Return False
                            End If

                            ' Tell user the modification will apply to all station in the location
                            ' May not be what the user need.
                            Dim msgtmp As String = ""
                            For Each msgrow As DataRow In assetLocations.Rows
                                msgtmp &= msgrow("LocationDescription") & vbCrLf
                            Next
                            ' Yes moves the asset, deleting its other links. No followed by OK
                            ' shares it, keeping those links. No followed by Cancel abandons the
                            ' addition.
                            If MsgBox("Asset '" & row("AssetNumber") & "' belongs at the following locations:" & vbCrLf & msgtmp & vbCrLf & "Would you like to remove this asset from the above locations?" & vbCrLf & vbCrLf & "NOTE: You can click 'No' and in the next dialog box, click 'OK' to share the asset.", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Move Asset") = MsgBoxResult.No Then
                                If MsgBox("Would you like to share the asset '" & row("AssetNumber") & "'?", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Share Asset") = MsgBoxResult.Cancel Then
                                    ' remove the asset row from the export table
                                    assets.Select("AssetNumber='" & row("AssetNumber") & "'")(0).RejectChanges()
                                    ' Cancelling calls RejectChanges on the added row in assets,
                                    ' which removes it from the table, so UpdateLocalAssets will
                                    ' not insert it. tmp is a separate copy from GetChanges, so
                                    ' this loop is not disturbed.
                                    Continue For
                                End If
                            Else
                                ' remove the asset in the location (asset may still exist in other location)
                                ' the asset status in this location will be treated as Confiscated
                                For Each msgrow As DataRow In assetLocations.Rows
                                    ' The first location removed is remembered as the asset's
                                    ' previous location.
                                    If prevLocationID = 0 Then
                                        prevLocationID = msgrow("LocationID")
                                    End If

                                    ' Each link from the other locations is deleted before the
                                    ' asset is linked to this station.
                                    If assetUtility.DeleteNetworkAssetLocation(results.Rows(0)("AssetID"), msgrow("LocationID")) = -1 Then
                                        Return False
                                    End If
                                Next
                            End If
                        End If

                        ' initialize asset table to be exported
                        Dim importDataTable As DataTable
                        ' Clone copies only the columns, so the single imported row is the whole
                        ' payload for SaveAssetAtLocation.
                        importDataTable = newRows.Clone
                        importDataTable.ImportRow(row)

                        ' Inserts the asset record if it is missing, then adds its link to this
                        ' station with PrevLocation 0.
                        If Not SaveAssetAtLocation(assetUtility, importDataTable, stationName) Then
                            Return False
                        End If

                        ' After a move, PrevLocation is set to the first removed location on every
                        ' link row of this asset.
                        If prevLocationID <> 0 Then
                            ' if asset used to be in any other location, link it as previous location
                            If assetUtility.UpdateRecordInTable("AssetLocation", _
                                                                "PrevLocation=" & CStr(prevLocationID), _
                                                                "AssetID=" & results.Rows(0)("AssetID")) = -1 Then
                                Return False
                            End If
                        End If
                    End If
                ElseIf results.Rows.Count > 0 Then
                    ' results has one row per location link of the deleted asset; with no links,
                    ' nothing is changed in the network database.
                    Dim assetID As Long = results.Rows(0)("AssetID")
                    Dim locationID As Long = 0
                    ' remove or confiscate asset from this location
                    If Not SaveLocation(assetUtility, stationName, locationID) Then
                        ' This station's location ID is needed to find its own link.
                        Return False
                    End If

                    If results.Rows.Count > 1 Then        ' found in more than one location
                        ' just remove this station location
                        If assetUtility.DeleteNetworkAssetLocation(assetID, locationID) = -1 Then
                            Return False
                        End If
                    ElseIf results.Rows.Count = 1 Then    ' found in only one location
                        ' confiscated
                        Dim sN As String = "Location=0,PrevLocation=" & CStr(locationID)
                        ' The link is set aside only if it belongs to this station; a single link
                        ' to some other location matches no row and stays unchanged.
                        Dim sW As String = "AssetID=" & results.Rows(0)("AssetID") & " AND Location=" & locationID
                        If assetUtility.UpdateRecordInTable("AssetLocation", sN, sW) = -1 Then
                            Return False
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception, not only database errors, shows the full exception text and reports
            ' failure.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation, "Failed to Query Network Asset Table")
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Save asset and its current location to the network asset database
    ''' </summary>
    ''' <param name="trans">Transaction object</param>
    ''' <param name="assetTable">Datatable containing assets information</param>
    ''' <param name="location">Station name (location)</param>
    ''' <returns></returns>
    Private Function SaveAssetAtLocation(ByRef trans As AssetUtilityTransaction, ByVal assetTable As DataTable, ByVal location As String) As Boolean
        ' Uses only the first row of assetTable. The asset ID is looked up by AssetNumber and the
        ' record is inserted when absent, then queried again to read the ID the database assigned.
        ' A link row with PrevLocation 0 then ties the asset to the location named by location.
        Dim assetID As Long = 0
        Dim locationID As Long = 0

        ' Save the assets into the database
        Dim result As New DataTable
        ' The same query is used before and after the insert, so the second run returns the new
        ' record's ID.
        Dim sql As String = "SELECT AssetID FROM Assets WHERE AssetNumber='" & EscapeSql(assetTable.Rows(0)("AssetNumber")) & "'"
        Try
            If trans.QueryRecordFromTable(result, sql) = -1 Then
                Return False
            ElseIf result.Rows.Count = 0 Then
                ' Exactly one inserted row is accepted; any other count is a failure.
                If trans.InsertRecordToTable(assetTable, "Assets") <> 1 Then
                    Return False
                End If

                result = New DataTable
                ' A record still missing after the insert is treated as a failure.
                If trans.QueryRecordFromTable(result, sql) = -1 Then
                    Return False
                ElseIf result.Rows.Count = 0 Then
                    Return False
                End If
            End If

            assetID = result.Rows(0)("AssetID")
        Catch ex As OleDb.OleDbException
            Return False
        End Try

        ' Save the location into the database
        If Not SaveLocation(trans, location, locationID) Then
            Return False
        End If

        ' Add location of the asset
        result = New DataTable
        Dim strFields As String = "AssetID,Location,PrevLocation"
        ' Example: asset ID 12 at location ID 3 inserts the values 12,3,0 into AssetID, Location
        ' and PrevLocation.
        Dim strValues As String = assetID & "," & locationID & ",0"
        Try
            ' OleDb errors during this insert are reported as failure; the asset record inserted
            ' above stays in place.
            If trans.InsertRecordToTable("AssetLocation", strFields, strValues) <> 1 Then
                Return False
            End If
        Catch ex As OleDb.OleDbException
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Finds the Locations record whose description equals location, creating it when absent, and
    ''' returns its ID through locationID. locationID is changed only when the lookup succeeds.
    ''' </summary>
    Private Function SaveLocation(ByRef trans As AssetUtilityTransaction, ByVal location As String, ByRef locationID As Long) As Boolean
        Dim result As New DataTable
        ' The description is escaped, so a station name containing a single quote still forms a
        ' valid literal.
        Dim sql As String = "SELECT LocationID FROM Locations WHERE LocationDescription='" & EscapeSql(location) & "'"
        Try
            If trans.QueryRecordFromTable(result, sql) = -1 Then
                Return False
            ElseIf result.Rows.Count = 0 Then
                ' A missing location is inserted as a new row before its ID is read.
                If trans.InsertRecordToTable("Locations", _
                                                "LocationDescription", _
                                                "'" & EscapeSql(location) & "'") <> 1 Then
                    Return False
                End If

                ' A fresh table is needed for the second query so the earlier empty result does
                ' not remain.
                result = New DataTable
                If trans.QueryRecordFromTable(result, sql) = -1 Then
                    Return False
                ElseIf result.Rows.Count = 0 Then
                    Return False
                End If
            End If

            ' When several records share the description, the first one returned is used.
            locationID = result.Rows(0)("LocationID")
        Catch ex As OleDb.OleDbException
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' The flag is restored by the matching MouseLeave handler.
    ''' </summary>
    Private Sub btnRemove_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.MouseEnter
        ' Disable CausesValidation of datagridview when button
        ' to prevent validation of datagridview when button is clicked and
        ' seems to be needed for remove button to work the first time
        dgvAssets.CausesValidation = False
    End Sub

    ''' <summary>
    ''' Restores grid validation once the pointer is off the Remove button.
    ''' </summary>
    Private Sub btnRemove_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnRemove.MouseLeave
        ' Enable CausesValidation of datagridview when re-entering asset textbox
        dgvAssets.CausesValidation = True
    End Sub

    ''' <summary>
    ''' Same toggle as the Remove button, so Cancel can be reached while the current row is invalid.
    ''' </summary>
    Private Sub btnCancel_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.MouseEnter
        ' Disable CausesValidation of datagridview when button
        ' to prevent validation of datagridview when button is clicked and
        ' seems to be needed for remove button to work the first time
        dgvAssets.CausesValidation = False
    End Sub

    ''' <summary>
    ''' Restores grid validation once the pointer is off the Cancel button.
    ''' </summary>
    Private Sub btnCancel_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.MouseLeave
        ' Enable CausesValidation of datagridview when re-entering asset textbox
        dgvAssets.CausesValidation = True
    End Sub

    ''' <summary>
    ''' Closes without saving when nothing is pending; otherwise it asks once, saves on Yes and
    ''' closes either way. Answering No discards the changes, because the table is reloaded from the
    ''' database the next time the form is built.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Check if user made any changes to assets list via this dialog
        Dim tmp As DataTable = assets.GetChanges
        ' IsCurrentRowDirty catches a grid edit not yet committed to the table, which GetChanges
        ' alone cannot see.
        If tmp Is Nothing And dgvAssets.IsCurrentRowDirty = False Then
            ' User didn't make changes
            Me.Close()
            Exit Sub
        End If

        ' User did make changes.  Prompt user to save change
        If MsgBox("Do you want to save changes to your asset list?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Update local and/or network databases
            saveAssetListChanges()
            Me.DialogResult = DialogResult.OK
        End If

        ' User clicked No
        Me.Close()
    End Sub

    ''' <summary>
    ''' Pulls the latest asset details from the tracking system first, so verification then runs
    ''' against the refreshed rows.
    ''' </summary>
    Private Sub btnRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRefresh.Click
        Me.Cursor = Cursors.WaitCursor

        ' Update asset info and verify connection
        UpdateAssetInformation()
        ' Every row is verified, so the wait cursor covers the whole refresh.
        UpdateConnectionVerificationColumn()

        Me.Cursor = Me.DefaultCursor
    End Sub

    ''' <summary>
    ''' For each row not marked deleted, copies manufacturer, model, description, serial,
    ''' calibration flag and due date from the tracking system. Assets with zero or several matches
    ''' are left unchanged. A failed query stops the pass, and rows already updated keep their new
    ''' values.
    ''' </summary>
    Private Sub UpdateAssetInformation()
        If modGlobal.InstallMode = modGlobal.InstallModeEnum.Service Then
            Exit Sub
        ElseIf modGlobal.InstallMode = modGlobal.InstallModeEnum.Open Then
            Exit Sub
        Else
            If Not My.Settings.UseMETrack Then
                Exit Sub
            End If

            Dim trans As New MTrackAdapter
            Dim tmp_DataTable As New DataTable

            ' Deleted rows are skipped because their field values can no longer be read.
            For Each row As DataRow In assets.Rows
                If row.RowState <> DataRowState.Deleted Then
                    ' The first failed lookup stops the whole refresh; the remaining rows are not
                    ' queried.
                    If Not trans.GetLatestAssetInformation(tmp_DataTable, row("AssetNumber")) Then
                        MsgBox("Failed to query MetTeam database." & vbCrLf & vbCrLf & "Please try again later.", MsgBoxStyle.Information, "Database Unavailable")
                        Exit Sub
                    End If

                    ' if asset inquiry returns more than result, skip the inquiry of the particular asset
                    If tmp_DataTable.Rows.Count = 1 Then
                        ' SetField marks the row Modified, so these values are written to the
                        ' local database on save. The network update does not send modified rows.
                        row.SetField(Of Object)("Manufacturer", tmp_DataTable.Rows(0)("Manufacturer"))
                        row.SetField(Of Object)("ModelNumber", tmp_DataTable.Rows(0)("Model"))
                        row.SetField(Of Object)("Description", tmp_DataTable.Rows(0)("Description"))
                        row.SetField(Of Object)("SerialNumber", tmp_DataTable.Rows(0)("SerialNumber"))
                        ' The calibration flag follows the same "1: REQUIRED" rule as AddAsset.
                        row.SetField(Of Object)("IsCalRequired", tmp_DataTable.Rows(0)("CalRequirement") = "1: REQUIRED")
                        row.SetField(Of Object)("CalDueDate", tmp_DataTable.Rows(0)("DueDate"))
                    End If
                End If
                ' Cleared after every row, deleted ones included, so each lookup's row count
                ' reflects only that asset.
                tmp_DataTable.Clear()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the kit file chosen in the dialog and gathers a model and serial for each item named
    ''' in it. Each pair not already in assets is added as a new row, and every imported asset ends
    ''' up selected. Any exception stops the import with a parse failure message, and rows added
    ''' before it stay in the table.
    ''' </summary>
    Private Sub btnImportKit_Click(sender As System.Object, e As System.EventArgs) Handles btnImportKit.Click
        Dim kitDialog As New frmVNAKitData
        If kitDialog.ShowDialog = DialogResult.OK Then
            ' The key is the text before the separator on each line. It is compared ignoring case,
            ' so "Kit" and "kit" lines fill the same item.
            Dim kitInfo As New Dictionary(Of String, kitItem)(StringComparer.OrdinalIgnoreCase)
            Dim strSplit() As String
            Dim KitSerNO As String = "Verification Kit"
            Try
                Using reader As New System.IO.StreamReader(kitDialog.txtPath.Text)
                    Dim prev_kitSeries As String = String.Empty
                    Dim line As String = String.Empty
                    Dim strArr() As String

                    Do While (Not reader.EndOfStream)
                        ' Keeps the previous line so a connectorType= line can be paired with the
                        ' KitSerNO= line just before it.
                        prev_kitSeries = line
                        line = reader.ReadLine
                        ' For example, a "KitSerNO=..." line followed by a line ending
                        ' "connectorType=X" makes the kit description "X Verification Kit", taken
                        ' from the text after the last '='.
                        If line.Contains("connectorType=") And prev_kitSeries.Contains("KitSerNO=") Then
                            KitSerNO = line.Substring(line.LastIndexOf("=") + 1) + " Verification Kit"
                        End If

                        ' The serial test ignores case, but the split below only recognises the
                        ' separators SerNo= and SerNO=. A line using another casing yields a
                        ' single part, and reading the second part throws, which ends the import.
                        If line.Contains("Model=") Or _
                            line.ToLower.Contains("serno=") Or _
                            line.Contains("ModelNumber=") Then

                            ' A line "20dBOffsetModel=ABC" splits into key "20dBOffset" and value
                            ' "ABC", and "KitSerNO=123" gives key "Kit" and serial "123".
                            strSplit = {"Model=", "SerNo=", "ModelNumber=", "SerNO="}
                            strArr = line.Split(strSplit, StringSplitOptions.None)

                            Dim kitModel As String = strArr(0)
                            Dim kitItemValue As String = strArr(1)

                            Dim insertItem As New kitItem
                            ' kitItem is a structure, so the copy read from the dictionary must be
                            ' stored back after a field is changed.
                            If kitInfo.ContainsKey(kitModel) Then
                                insertItem = kitInfo(kitModel)
                                If line.ToLower.Contains("serno=") Then
                                    insertItem.sn = kitItemValue
                                ElseIf line.Contains("Model=") Or line.Contains("ModelNumber=") Then
                                    insertItem.model = kitItemValue
                                End If
                                kitInfo(kitModel) = insertItem
                            Else
                                If line.ToLower.Contains("serno=") Then
                                    insertItem.sn = kitItemValue
                                ElseIf line.Contains("Model=") Or line.Contains("ModelNumber=") Then
                                    insertItem.model = kitItemValue
                                End If
                                kitInfo.Add(kitModel, insertItem)
                            End If
                        End If
                    Loop
                End Using

                ' Add asset info to datatable
                Dim msg As String = String.Empty
                dgvAssets.ClearSelection()
                Dim addList As New List(Of String)
                Dim assetFound As DataRow()
                ' Each gathered item is either matched to an existing row by serial and model or
                ' added as a new asset.
                For Each key As String In kitInfo.Keys
                    ' The filter uses the file's text unescaped; an item with no model or serial
                    ' line compares against an empty value.
                    Dim assetSN As String = "SerialNumber='" + kitInfo(key).sn + "' AND ModelNumber='" + kitInfo(key).model + "'"
                    assetFound = assets.Select(assetSN)

                    If assetFound.Length <> 0 Then
                        If msg <> String.Empty Then
                            msg += vbCrLf
                        End If
                        msg += "Asset " + assetSN + " was previously added."
                        addList.Add(assetFound(0)("AssetNumber"))

                    Else
                        ' Need to add asset to assets datatable
                        ' Check if asset number is already taken
                        Dim assetNum As String = kitInfo.Item(key).sn
                        Dim postFix As Integer = 0
                        ' A free asset number is made by suffixing the serial: if "123" is taken,
                        ' "123_1" is tried, then "123_2", and so on.
                        While assets.Select("AssetNumber='" & assetNum & "'").Length <> 0
                            postFix += 1
                            assetNum = kitInfo.Item(key).sn & "_" & postFix.ToString
                        End While

                        ' Set asset description
                        Dim desc As String = key
                        ' Known keys get readable descriptions; the "4050dboffset" key is labelled
                        ' from the last two characters of its model. Any other key is used as its
                        ' own description.
                        If key.Trim.ToLower.Equals("20dboffset") Then
                            desc = "20 dB Offset"
                        ElseIf key.Trim.ToLower.Equals("4050dboffset") And kitInfo(key).model.Trim.EndsWith("50") Then
                            desc = "50 dB Offset"
                        ElseIf key.Trim.ToLower.Equals("4050dboffset") And kitInfo(key).model.Trim.EndsWith("40") Then
                            desc = "40 dB Offset"
                        ElseIf key.Trim.ToLower.Equals("kit") Then
                            desc = KitSerNO
                        End If

                        ' Imported items start with no calibration requirement, interface None and
                        ' no certificate.
                        Dim row As DataRow = assets.NewRow()
                        row("AssetNumber") = assetNum
                        row("Manufacturer") = "Rendalor"
                        row("ModelNumber") = kitInfo(key).model
                        row("Description") = desc
                        row("SerialNumber") = kitInfo(key).sn
                        row("IsCalRequired") = False
                        row("RemoteInterfaceType") = GetInterfaceType(INTFNONE)
                        row("IsCharacterized") = False
                        row("CertificateType") = CertNameNone()
                        assets.Rows.Add(row)
                        addList.Add(CStr(row("AssetNumber")))
                        msg += "Asset " + assetSN + " was added."
                    End If
                Next

                ' Select the added assets
                dgvAssets.ClearSelection()
                For Each asset As String In addList
                    ' Find looks the asset number up in the sorted BindingSource, and the index it
                    ' returns selects the matching grid row.
                    dgvAssets.Rows(dgvAssets.DataSource.Find("AssetNumber", asset)).Selected = True
                Next

                MsgBox("Verification kit assets import is complete.")
            Catch ex As Exception
                MsgBox("Failed to parse Verification Kit data file." + ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds to the database library's Transaction the specific statements this form needs; every
    ''' method returns the base class's integer result, where -1 means failure.
    ''' </summary>
    Private Class AssetUtilityTransaction
        Inherits Rendalor.DatabaseLibrary.Transaction

        Sub New(ByVal filename As String)
            MyBase.New(filename)
        End Sub

        Public Function GetLocalAssets(ByRef assets As DataTable) As Integer
            ' Fills the given table with every column and row of Assets.
            Return QueryRecordFromTable(assets, "SELECT * FROM Assets")
        End Function

        Public Function DeleteLocalAsset(ByVal assetNumber As String) As Integer
            ' The asset number is escaped, so a quote inside it does not end the literal early.
            Return [NonQuery]("DELETE FROM Assets WHERE AssetNumber='" & EscapeSql(assetNumber) & "'")
        End Function

        Public Function DeleteNetworkAssetLocation(ByVal assetID As String, ByVal locationID As String) As Integer
            ' Both IDs are inserted as unquoted numbers; callers pass numeric values that are
            ' converted to strings.
            Return [NonQuery]("DELETE FROM AssetLocation WHERE AssetID=" & assetID & " AND Location=" & locationID)
        End Function

        Public Function AlterColumn(ByVal tableName As String, ByVal columnName As String, ByVal dataType As String) As Integer
            ' Builds an ALTER TABLE statement from the given names and type; the constructor uses
            ' it to widen InterfaceAddress to text(50).
            Return [NonQuery]("ALTER TABLE " & tableName & " ALTER Column " & columnName & " " & dataType)
        End Function
    End Class

    ''' <summary>
    ''' A narrow, fixed-width button column whose cells are VerifyInterfaceCell, so each row gets
    ''' its own verification state.
    ''' </summary>
    Public Class VerifyInterfaceColumn
        Inherits DataGridViewButtonColumn
        Public Sub New()
            Dim cell As VerifyInterfaceCell = New VerifyInterfaceCell()
            ' The template is cloned for every new row, which is why VerifyInterfaceCell overrides
            ' Clone.
            MyBase.CellTemplate = New VerifyInterfaceCell()
            ' The width is fixed at 22 pixels and cannot be resized, which leaves room for one
            ' status glyph.
            MyBase.Width = 22
            MyBase.Resizable = DataGridViewTriState.False
            MyBase.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
        End Sub
    End Class

    ''' <summary>
    ''' Button cell that holds the last verification result and the device identity found, outside
    ''' the bound value, and paints a glyph and tooltip for it.
    ''' </summary>
    Public Class VerifyInterfaceCell
        Inherits DataGridViewButtonCell
        ''' <summary>
        ''' Holds one of the INTFVER values; 0 means not yet verified.
        ''' </summary>
        Private _connVerifState As Integer
        Private _model As String
        Private _sn As String
        Private _interface As String
        Private _address As String
        Public Property address() As String
            Get
                Return _address
            End Get
            Set(ByVal value As String)
                _address = value
            End Set
        End Property
        Public Property connInterface() As String
            Get
                Return _interface
            End Get
            Set(ByVal value As String)
                _interface = value
            End Set
        End Property
        Public Property ConnectionVerifState() As Integer
            Get
                Return _connVerifState
            End Get
            Set(ByVal value As Integer)
                _connVerifState = value
            End Set
        End Property
        Public Property model As String
            Get
                Return _model
            End Get
            Set(ByVal value As String)
                _model = value
            End Set
        End Property
        Public Property sn As String
            Get
                Return _sn
            End Get
            Set(ByVal value As String)
                _sn = value
            End Set
        End Property
        ''' <summary>
        ''' New cells start unverified, which paints gray with a click-to-verify tooltip.
        ''' </summary>
        Public Sub New()
            _connVerifState = 0
        End Sub

        ''' <summary>
        ''' In Popup flat style the background color follows the state. The base cell is painted
        ''' first, then a square glyph is drawn centered on it for states 1 to 4. The tooltip is set
        ''' during painting, so it changes when the cell is repainted.
        ''' </summary>
        Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)
            ' Colors apply only in Popup style; other flat styles keep the grid's normal colors.
            If Me.FlatStyle = FlatStyle.Popup Then
                ' Set the background for flat style
                If _connVerifState = 2 Then ' failed
                    cellStyle.BackColor = Color.Red
                    cellStyle.SelectionBackColor = Color.Red
                ElseIf _connVerifState = 3 Then ' wrong device
                    cellStyle.BackColor = Color.Gold
                    cellStyle.SelectionBackColor = Color.Yellow
                ElseIf _connVerifState = 4 Then ' Unknown
                    cellStyle.BackColor = Color.Orange
                    cellStyle.SelectionBackColor = Color.Orange
                ElseIf _connVerifState = 1 Then ' succ
                    cellStyle.BackColor = Color.Chartreuse
                    cellStyle.SelectionBackColor = Color.Green
                Else

                    cellStyle.BackColor = Color.LightGray
                    cellStyle.SelectionBackColor = Color.LightGray
                End If
            End If

            ' Call the base class method to paint the default cell appearance.
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, _
                value, formattedValue, errorText, cellStyle, _
                advancedBorderStyle, paintParts)

            ' Draw the status glyph appropriate to the connection state.
            Dim sideLen As Single = Math.Min(cellBounds.Width, cellBounds.Height) - 4
            ' For a 22×20 cell the side is 16, the left edge X + 11 − 8 − 1 = X + 2 and the top Y
            ' + 10 − 8 = Y + 2.
            Dim pLeft As Single = cellBounds.X + (cellBounds.Width / 2) - (sideLen / 2) - 1
            Dim pTop As Single = cellBounds.Y + (cellBounds.Height / 2) - (sideLen / 2)
            If _connVerifState = 2 Then '2 FAILED
                Me.ToolTipText = "Connection status: FAILED (DISCONNECTED)"
                graphics.DrawImage(My.Resources.red, pLeft, pTop, sideLen, sideLen)
            ElseIf _connVerifState = 1 Then '1 SUCC
                Me.ToolTipText = "Connection status: OK"
                graphics.DrawImage(My.Resources.greenV, pLeft, pTop, sideLen, sideLen)
            ElseIf _connVerifState = 3 Then '3 WRONG
                ' The wrong-device tooltip uses the model, serial, interface and address stored by
                ' the verification code.
                Me.ToolTipText = "Connection status: FAILED (" & _model & " S/N: " & _sn & " found at " & _interface & " " & _address & ")"
                graphics.DrawImage(My.Resources.orange, pLeft, pTop, sideLen, sideLen)
            ElseIf _connVerifState = 4 Then '4 unknown
                Me.ToolTipText = "Connection status: OK (Didn't respond to *IDN?)"
                graphics.DrawImage(My.Resources.blueV, pLeft, pTop, sideLen, sideLen)
            Else
                Me.ToolTipText = "Click here to verify the connection for this asset"
            End If
        End Sub

        ''' <summary>
        ''' The grid clones the template cell for new rows, and the base Clone does not copy custom
        ''' fields.
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' Cast the new cell retrieved from the base class method
            ' to the type of the current cell instead of returning
            ' the default object type.
            Dim myCell As VerifyInterfaceCell = DirectCast(MyBase.Clone, VerifyInterfaceCell)
            ' Only the state is copied; model, sn, interface and address start empty in the clone.
            myCell._connVerifState = Me._connVerifState
            Return myCell
        End Function
    End Class

    ''' <summary>
    ''' Model and serial gathered for one kit item while parsing the file; as a value type, it is
    ''' copied whenever it is read from the dictionary.
    ''' </summary>
    Private Structure kitItem
        Public sn As String
        Public model As String
    End Structure
End Class
