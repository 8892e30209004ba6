''' <summary>
''' A dialog for picking a product model and serial number, showing that unit's options and editing
''' a three-line calibration facility address. The constructor stores the adapter and two filter
''' flags, which Load and the model handler then use. Load fills the model list. Choosing a model
''' loads its serial numbers, and choosing a serial number loads its options. On OK, the address box
''' is copied into addr by ReadAddressArray and written to the address file.
''' </summary>
Public Class frmSelectModelSerialNumber
    Private m_adapter As DatabaseLibrary.Adapter
    ''' <summary>
    ''' Chooses whether the serial list is queried with the Shipped or the Produced status.
    ''' </summary>
    Private m_shippedSNOnly As Boolean
    ''' <summary>
    ''' Chooses between the external-model query and the full model query on Load.
    ''' </summary>
    Private m_externalModelOnly As Boolean
    ''' <summary>
    ''' Holds the address lines. Load can give it any length, so ReadAddressArray resets it to
    ''' exactly three slots before it is saved.
    ''' </summary>
    Private addr(2) As String

    Private Sub frmSelectModelSerialNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor

        Dim ret As Boolean

        Dim temp As DataTable = New DataTable
        If m_externalModelOnly Then
            ret = m_adapter.GetExternalProductModels(temp)
        Else
            ret = m_adapter.GetProductModels(temp)
        End If

        If ret Then
            For Each lRow As DataRow In temp.Rows
                cmbModel.Items.Add(lRow.Item("ModelDescription").ToString)
            Next
        Else
            MsgBox("Failed to get Model Number from database!", MsgBoxStyle.Critical, "Get Products Models")
        End If

        reportStartPage.Value = 3

        txtAddr.Text = GetAddress()

        ' Splits on carriage return only. The OK handler rebuilds addr from the box's lines before
        ' writing, so this value is not the one saved.
        addr = txtAddr.Text.Split(ControlChars.Cr)

        Me.Cursor = Cursors.Default
    End Sub


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim sw As IO.StreamWriter = Nothing

        Try
            ' CreateText truncates the file before the address is read. The Finally block closes
            ' the writer even if the write throws, and in that case the dialog stays open because
            ' the exception propagates.
            sw = IO.File.CreateText(GetAddressFilePath())
            ReadAddressArray()
            sw.Write(String.Join(ControlChars.NewLine, addr))
        Finally
            If (sw IsNot Nothing) Then
                sw.Close()
                sw = Nothing
            End If
        End Try

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(ByVal adapter As DatabaseLibrary.Adapter, Optional ByVal shippedSNOnly As Boolean = False, Optional ByVal externalModelOnly As Boolean = False)
        InitializeComponent()
        m_adapter = adapter
        m_shippedSNOnly = shippedSNOnly
        m_externalModelOnly = externalModelOnly
    End Sub

    Private Sub cmbModel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbModel.SelectedIndexChanged
        Dim ret As Boolean

        ' Clears the previous model's serials, so a failed query leaves the list empty.
        cmbSN.Items.Clear()

        Dim temp As DataTable = New DataTable
        ' Only display the SN of shipped products when employee has selected this option
        If m_shippedSNOnly Then
            ret = m_adapter.GetSerialNumberFromModel(temp, cmbModel.Text, DatabaseLibrary.Adapter.ProductStatus.Shipped, False)
        Else
            ret = m_adapter.GetSerialNumberFromModel(temp, cmbModel.Text, DatabaseLibrary.Adapter.ProductStatus.Produced, False)
        End If

        If ret Then
            Dim filled As New List(Of String)
            For Each lRow As DataRow In temp.Rows
                filled.Add(lRow.Item(0).ToString)
            Next
            ' Uses the default string comparer, so the order is textual rather than numeric: "10"
            ' sorts before "9".
            filled.Sort()
            cmbSN.Items.AddRange(filled.ToArray)
        Else
            MsgBox("Failed to get S/N from database!", MsgBoxStyle.Critical, cmbModel.Text)
        End If


    End Sub

    Private Sub cmbSN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSN.SelectedIndexChanged
        Dim strModelNumber As String = cmbModel.Text.Trim
        Dim strSerialNumber As String = cmbSN.Text.Trim

        ' The options query always asks for the Shipped status, whatever m_shippedSNOnly is.
        ' Options are shown only when exactly one row comes back, and a failed query shows
        ' nothing.
        If Not String.IsNullOrEmpty(strModelNumber) And Not String.IsNullOrEmpty(strSerialNumber) Then
            Dim ret As Boolean

            Dim temp As DataTable = New DataTable
            ret = m_adapter.GetProductInformation(temp, strSerialNumber, strModelNumber, DatabaseLibrary.Adapter.ProductStatus.Shipped, "Options")

            If ret Then
                If temp.Rows.Count = 0 Then
                    MsgBox("Failed to get product Options for " & strModelNumber & " S/N: " & strSerialNumber & "!", MsgBoxStyle.Critical, "Get Options")
                ElseIf (temp.Rows.Count > 1) Then
                    MsgBox("Duplicate records found for " & strModelNumber & " S/N: " & strSerialNumber & "!", MsgBoxStyle.Critical, "Get Options")
                Else
                    txtOption.Text = temp.Rows(0).Item(0).ToString
                End If
            End If
        End If
    End Sub

    Private Sub txtAddr_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAddr.TextChanged
        ' Only warns the user. Lines past the third are dropped when ReadAddressArray builds the
        ' saved address.
        If txtAddr.Lines.Length > 3 Then
            MessageBox.Show("Only 3 lines are allowed for Name and Address of Calibration Facility.")
        End If
    End Sub

    Private Sub ReadAddressArray()
        ReDim addr(2)
        addr(0) = String.Empty
        addr(1) = String.Empty
        addr(2) = String.Empty

        For i As Integer = 0 To 2
            ' If the box has fewer than three lines, the remaining slots stay empty. For example,
            ' lines "A " and "B" are saved as "A", "B", "" joined by newlines.
            If (i < txtAddr.Lines.Length) Then
                addr(i) = txtAddr.Lines(i)
                addr(i) = addr(i).Trim()
            End If
        Next
    End Sub

    Private Sub txtAddr_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles txtAddr.PreviewKeyDown
        ' Marks every key as an input key, so keys like Enter and Tab reach the address box
        ' instead of being handled by the dialog.
        e.IsInputKey = True
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        ' Restores the default address and the same start page that Load sets. The addr array is
        ' rebuilt from the box only when OK is pressed.
        txtAddr.Text = GetDefaultAddress()
        reportStartPage.Value = 3
        cmbModel.Text = ""
        cmbSN.Text = ""
        txtOption.Text = ""
    End Sub
End Class
