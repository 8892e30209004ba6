''' <summary>
''' Asks for the DUT to add: model (from the grid the caller fills), serial number, interface and
''' address. After OK the choices are in modelNumber, modelRevision, serialNumber, interfaceType
''' and address.
''' </summary>
Public Class frmAddDUT
    Private adapter As DatabaseLibrary.Adapter

    Friend modelNumber As String = String.Empty
    Friend modelRevision As String = String.Empty
    Friend serialNumber As String = String.Empty
    Friend interfaceType As System.Enum
    Friend address As String = String.Empty

    Public Sub New(ByRef execAdapter As DatabaseLibrary.Adapter)
        InitializeComponent()
        adapter = execAdapter
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If dgvModelNumber.SelectedRows.Count = 0 Then
            MsgBox("Please select a model!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If
        If cmbSN.Text.Trim = "" Then
            MsgBox("Please enter the serial number!", MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        Dim row As DataGridViewRow = dgvModelNumber.SelectedRows(0)
        modelNumber = CStr(row.Cells("ModelDescription").Value)
        If dgvModelNumber.Columns.Contains("Revision") AndAlso Not IsDBNull(row.Cells("Revision").Value) Then
            modelRevision = CStr(row.Cells("Revision").Value)
        End If
        serialNumber = cmbSN.Text.Trim
        interfaceType = GetInterfaceType(cmbInterface.Text)
        address = txtAddress.Text.Trim
        ' The socket interface takes the port after the address, as on the main toolbar.
        If interfaceType IsNot Nothing AndAlso interfaceType.Equals(GetInterfaceType("TcpipSocket")) Then
            address += "::" & txtPort.Text.Trim
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
