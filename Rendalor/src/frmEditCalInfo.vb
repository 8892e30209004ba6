' Shows the active calibration record for one model and serial number and lets the user edit three
' of its fields. On load, the model number is resolved to an ID, then the active calibration ID,
' then the record itself. Any failed lookup stops the load quietly. Only a complete load sets the
' flag that lets OK write changes back.
Imports Rendalor.DatabaseLibrary
Imports System.Windows.Forms
Public Class frmEditCalInfo

    Private dbAdapter As Adapter
    Private calID As Int64
    Private calLoaded As Boolean = False
    Private modelNumber As String = String.Empty
    Private serialNumber As String = String.Empty

    Sub New(ByRef execAdapter As Adapter, model As String, sn As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dbAdapter = execAdapter
        modelNumber = model
        serialNumber = sn

    End Sub

    Private Sub frmEditCalInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim cal As New DataTable
        Dim modelID As Int64

        If Not dbAdapter.GetModelID(modelID, modelNumber) Then
            Return
        End If

        ' calID is filled here by reference and reused by the OK handler to target its updates.
        If Not dbAdapter.GetActiveCalibrationID(calID, serialNumber, modelID) Then

            Return
        End If

        If Not dbAdapter.GetCalibrationInformation(cal, calID) Then

            Return
        End If

        Dim rowCount As Int64 = cal.Rows.Count
        Dim row As DataRow = cal.Rows(0)

        txtSerNum.Text = row.Item("SerialNumber")
        txtModel.Text = modelNumber
        txtCalDate.Text = row.Item("CalDate")
        txtCalStat.Text = row.Item("CalStatus")
        txtCustName.Text = row.Item("Customer")
        txtRendalorRef.Text = row.Item("RendalorReference")

        ' Notes can be null in the record, and that case is shown as empty text.
        If row.IsNull("Notes") Then
            txtNotes.Text = ""
        Else
            txtNotes.Text = row.Item("Notes")
        End If

        calLoaded = True


    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click

        ' If loading stopped early, calID was never set, so the dialog closes as cancelled without
        ' writing anything.
        If Not calLoaded Then
            Me.DialogResult = DialogResult.Cancel
            Return
        End If

        ' Serial number, model, date and status are only displayed; these three fields are the
        ' only ones saved.
        dbAdapter.SetCalibrationField(calID, "Customer", txtCustName.Text)
        dbAdapter.SetCalibrationField(calID, "RendalorReference", txtRendalorRef.Text)
        dbAdapter.SetCalibrationField(calID, "Notes", txtNotes.Text)

    End Sub


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

    End Sub
End Class
