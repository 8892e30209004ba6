Option Strict On
Imports Rendalor.StationManager
Friend Class frmSelectEquipment
    ''' <summary>
    ''' Both lists are kept by reference. SetupControls builds one row per entry of equipmentInfo,
    ''' and an accepted dialog appends the chosen assets to selectedAssets, so the caller sees them.
    ''' </summary>
    Public Sub New(ByRef equipmentInfo As List(Of SelectEquipmentInfo), ByRef selectedAssets As List(Of List(Of AssetInfo)))
        ' This call is required by the designer.
        InitializeComponent()

        ' The group-box text colour is applied to lblRequired only when visual styles are active;
        ' otherwise the label keeps its designer colour.
        If System.Windows.Forms.Application.RenderWithVisualStyles Then
            Dim renderer As New System.Windows.Forms.VisualStyles.VisualStyleRenderer(System.Windows.Forms.VisualStyles.VisualStyleElement.Button.GroupBox.Normal)

            'Change text color
            Me.lblRequired.ForeColor = renderer.GetColor(System.Windows.Forms.VisualStyles.ColorProperty.TextColor)
        End If

        Me.equipInfo = equipmentInfo
        Me.selected = selectedAssets
        SetupControls()
    End Sub
    ''' <summary>
    ''' Describes one equipment model. Count is how many of its assets must be checked, and
    ''' AssetInfoList supplies the candidates whose AssetNumber values become list items.
    ''' </summary>
    Friend Structure SelectEquipmentInfo
        Public ModelNumber As String
        Public Description As String
        Public AssetInfoList As List(Of AssetInfo)
        Public Count As Integer
    End Structure
    Private equipInfo As List(Of SelectEquipmentInfo)
    Private selected As List(Of List(Of AssetInfo))
    Private Sub frmSelectEquipment_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Underscores in the current thread's name become ": ", so "A_B" shows as "A: B".
        lblDUT.Text = System.Threading.Thread.CurrentThread.Name.Replace("_", ": ")
    End Sub
    Private Sub btnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAccept.Click
        Dim checkedAssets As Integer = 0
        Dim totalAssets As Integer = 0
        Dim newSelections As New List(Of List(Of AssetInfo))
        For Each info As SelectEquipmentInfo In equipInfo
            totalAssets += info.Count
            ' The list box is found by model number, which SetupControls assigned as its Name.
            Dim checkBox As CheckedListBox = CType(Me.grpExtraAssets.Controls(info.ModelNumber), CheckedListBox)
            If checkBox.CheckedItems.Count = info.Count Then
                Dim assetList As New List(Of AssetInfo)
                ' Each checked asset number is matched against every AssetInfo entry. If an asset
                ' number appears in more than one entry, each of them is added and counted.
                For Each asset As String In checkBox.CheckedItems
                    For Each retrievedAsset As AssetInfo In info.AssetInfoList
                        If asset = retrievedAsset.AssetNumber Then
                            assetList.Add(retrievedAsset)
                            checkedAssets += 1
                        End If
                    Next
                Next
                ' The running totals cover all models handled so far. They differ only when
                ' checked items do not map one-to-one to entries. For example, with Count 2 and
                ' one number listed twice, checkedAssets is 3 against totalAssets 2.
                If totalAssets <> checkedAssets Then
                    MsgBox("Total required number of equipment " & totalAssets & vbCrLf & "does not match number of selected equipment: " & checkedAssets, MsgBoxStyle.Exclamation, "Contact Support Group")
                    Return
                End If
                newSelections.Add(assetList)
            Else
                ' The first model with the wrong number of checks stops validation, and nothing is
                ' added to selected.
                MsgBox("Select " & info.Count & " asset numbers from equipment model '" & info.ModelNumber & "'", MsgBoxStyle.Information, "Count Mismatch")
                Return
            End If
        Next
        ' Selections are appended only after every model passes, one inner list per model in
        ' equipInfo order.
        selected.AddRange(newSelections)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub
    ''' <summary>
    ''' Model and count boxes sit in Panel1 at vertOffset. Description and list boxes sit in the
    ''' group box at vertInc. Both offsets advance by the same row height, so each row stays
    ''' aligned.
    ''' </summary>
    Private Sub SetupControls()
        Dim vertOffset As Integer = 35
        Dim vertInc As Integer = 23
        Dim maxHeight As Integer
        Dim checkBoxList As CheckedListBox
        For Each selectInfo As SelectEquipmentInfo In equipInfo
            'Create Model Textbox
            Dim txtModel As New TextBox
            With txtModel
                .BackColor = Drawing.Color.White
                .Text = selectInfo.ModelNumber
                .TabStop = False
                .Top = vertOffset
                .Left = 15
                .ReadOnly = True
                .SelectionStart = 0
                .Width = 100
            End With

            'Create Description Textbox
            Dim txtDescription As New TextBox
            With txtDescription
                .BackColor = Drawing.Color.White
                .Text = selectInfo.Description
                .TabStop = False
                .Top = vertInc
                .Left = 5
                .ReadOnly = True
                .SelectionStart = 0
                .Width = 128
            End With

            'Create asset number checkbox
            checkBoxList = New CheckedListBox
            With checkBoxList
                .Name = selectInfo.ModelNumber
                .CheckOnClick = True
                For Each assetInfo As AssetInfo In selectInfo.AssetInfoList
                    .Items.Add(assetInfo.AssetNumber)
                Next
                .Top = vertInc
                .Left = 143
                .Width = 80
                ' The list is sized at 19 pixels per item so that every asset number is visible.
                .Height = .Items.Count * 19
            End With

            'Create Count Textbox
            Dim txtCount As New TextBox
            With txtCount
                .BackColor = Drawing.Color.White
                .TextAlign = HorizontalAlignment.Center
                .Text = CStr(selectInfo.Count)
                .TabStop = False
                .Top = vertOffset
                .Left = 380
                .ReadOnly = True
                .SelectionStart = 0
                .Width = 25
            End With

            SplitContainerEquipment.Panel1.Controls.Add(txtModel)
            Me.grpExtraAssets.Controls.Add(txtDescription)
            Me.grpExtraAssets.Controls.Add(checkBoxList)
            SplitContainerEquipment.Panel1.Controls.Add(txtCount)

            ' Row height follows the asset count plus a 5-pixel gap. For example, three assets
            ' give 3 × 19 + 5 = 62, so the next row starts 62 pixels lower.
            maxHeight = (checkBoxList.Items.Count * 19) + 5
            vertOffset += maxHeight
            vertInc += maxHeight
        Next

        'Set focus on scrolled list
        Me.grpExtraAssets.Controls(1).Select() 'focus on first equipment scrolled list

        ' The group box is sized to the last row, and the form adds 90 pixels below the rows for
        ' the buttons.
        Me.grpExtraAssets.Height = vertInc + 5
        Me.Height = vertOffset + 90 'Height of button
    End Sub
End Class
