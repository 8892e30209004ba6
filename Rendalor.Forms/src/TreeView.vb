''' <summary>
''' Tree whose check boxes are drawn as state images. CheckBoxes is turned off and clicks on a state
''' image are handled in TreeView_MouseClick, so checking goes through the node's own Checked
''' property and its counts. Every node added must be a Rendalor.Forms.TreeNode, since the handlers
''' cast to it.
''' </summary>
Public Class TreeView
    Inherits System.Windows.Forms.TreeView

    ' Type: Data Member
    ' Description: Used to store whether the control key is pressed.
    Private isControlKeyPressed As Boolean

    ' Type: Constructor
    ' Description: Sets up the image list of the treeview control
    '              and sets default property values.
    Sub New()
        ' Create an image list which will be our state image list.
        Dim treeNodeImageList As New ImageList()

        ' Set the color depth to 32bits which allows for partially transparent
        ' images.
        treeNodeImageList.ColorDepth = ColorDepth.Depth32Bit

        ' Add the images to the list that we will need for our StateImageList
        treeNodeImageList.Images.Add("UncheckedNormal", My.Resources.UncheckedNormal)
        ' These keys must match the strings set in TreeNode, which also uses "UncheckedNormal" as
        ' its starting key.
        treeNodeImageList.Images.Add("CheckedNormal", My.Resources.CheckedNormal)
        treeNodeImageList.Images.Add("MixedNormal", My.Resources.MixedNormal)
        treeNodeImageList.Images.Add("UncheckedDisabled", My.Resources.UncheckedDisabled)
        treeNodeImageList.Images.Add("CheckedDisabled", My.Resources.CheckedDisabled)
        treeNodeImageList.Images.Add("MixedDisabled", My.Resources.MixedDisabled)

        ' Set a custom imagelist to be our state image list so we
        ' can display disabled versions of the checked, unchecked,
        ' mixed icons
        Me.StateImageList = treeNodeImageList

        ' Set defaults
        Me.CheckBoxes = False
    End Sub

#Region "Events"

    ' Type: Event Handler
    ' Arguments: sender Source of the event.
    '            e Information about the event.
    ' Description: Whether control key is pressed or not.
    Private Sub TreeView_KeyDown(ByVal sender As Object, _
                                 ByVal e As System.Windows.Forms.KeyEventArgs) _
                                 Handles Me.KeyDown
        ' Only key events reaching this control update the flag. Control held down while another
        ' control had focus is not seen until a key is pressed here.
        isControlKeyPressed = ((e.Modifiers And Keys.Control) <> 0)
    End Sub

    ' Type: Event Handler
    ' Arguments: sender Source of the event.
    '            e Information about the event.
    ' Description: Whether control key is pressed or not.
    Private Sub TreeView_KeyUp(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' When Control itself is released, e.Modifiers no longer includes it, so the flag clears.
        isControlKeyPressed = ((e.Modifiers And Keys.Control) <> 0)
    End Sub

    ' Type: Event Handler
    ' Arguments: sender Source of the event.
    '            e Information about the event.
    ' Description: Overrides the regular checking mechanism. So that when we check a node 
    '              all children are checked if enabled. Also, this takes into account if
    '              what kind of node it is (mixed state, checked state, unchecked state).
    Private Sub TreeView_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If e.Button = MouseButtons.Left Then
            Dim ht As TreeViewHitTestInfo = Me.HitTest(e.Location)
            ' Clicking empty space gives Nothing here. The location test before AndAlso keeps
            ' node.Enabled from being read in that case. Disabled nodes, including group-dependent
            ' ones, are ignored by this handler.
            Dim node As TreeNode = CType(ht.Node, TreeNode)

            ' Check to see if we selected the state image. Note that if we selected
            ' the text image then the HitTest.Location would be TreeViewHitTestLocations.Label
            ' If the node is disabled then don't perform our special check handler. Let
            ' the control do it for us. This saves time and code.
            If (ht.Location = TreeViewHitTestLocations.StateImage) _
            AndAlso node.Enabled Then
                Dim checkedValue As Boolean

                ' If the current state of the node is mixed then we need to check if all the
                ' children are checked. If so then we want to re-check them, otherwise simply
                ' re-check the parent
                If node.StateImageKey = "MixedNormal" Then
                    ' A click on a Mixed box clears the children when any enabled child is
                    ' checked, and checks them otherwise. For example, with child A checked and
                    ' child B unchecked, the click unchecks both.
                    checkedValue = True

                    ' Loop thru the children
                    For Each n As TreeNode In node.Nodes
                        ' Check if the node is enabled (i.e. it is checked to be tested or passed) 
                        If (n.Enabled And n.Checked) Then
                            checkedValue = False
                            Exit For
                        End If
                    Next
                Else
                    ' If it is not mixed then we simply reverse the checkvalue for the parent
                    checkedValue = Not (node.Checked)
                End If

                ' Check to see if we need to check all sibling nodes. Note that
                ' we check the siblings after we check the parent.
                Dim controlKeyPressed As Boolean = isControlKeyPressed

                ' Check each parent node and their children
                CheckAllChildNodes(node, checkedValue, controlKeyPressed)

                ' If we dont have children then set the node to the proper state
                ' otherwise, let the CheckAllChildNodes method handle checking the nodes
                If node.Nodes.Count = 0 Then
                    ' A leaf is toggled here because CheckAllChildNodes has nothing to walk, and
                    ' the Control rule for results is not applied to it. A parent's own box
                    ' follows from its children through the rollup in TreeNode.
                    node.Checked = Not (node.Checked)
                End If

                ' Check GroupDependent siblings that should be checked
                CheckGroupDependentSiblings(node, checkedValue, controlKeyPressed)
            End If
        End If
    End Sub

#End Region

#Region "Methods"

    ' Type: Method
    ' Arguments: treeNode The current treenode in which we're checking for siblings
    '            nodeChecked The value to set each node.
    '            controlKeyPressed If true then the control key is pressed. This affects how the
    '            tree control will treat the pass/fail nodes
    ' Returns: False if a child node is neither enabled nor group dependent. Otherwise, true.
    ' Description: Checks each child node if it is enabled or if it's groupdependent. If it
    '              is enabled then check every child node. If the node has no children then
    '              set the node to its corresponding check state.
    Private Function CheckAllChildNodes(ByVal treeNode As TreeNode, _
                                        ByVal nodeChecked As Boolean, _
                                        ByVal controlKeyPressed As Boolean) As Boolean
        ' Sets the subtree under treeNode but not treeNode itself. Nodes flagged group dependent
        ' are disabled by their setter, so the GroupDependent test is what lets them be reached.
        ' Other disabled nodes and their subtrees are skipped.
        Dim continueCheck As Boolean = True
        Dim n As TreeNode

        ' Check each parent node and their children if they are
        ' either enabled or group dependent.
        For Each n In treeNode.Nodes
            ' Only work with nodes that are enabled or are group dependent
            If n.Enabled Or (n.GroupDependent) Then

                ' If the treenode has no children, then check if
                ' the node has a pass or fail status. If control
                ' is pressed then set it immediately. Otherwise,
                ' if the node has a pass or fail status then we
                ' dont want to reverse the node but simply set it
                ' to what the root node is.
                If (n.Nodes.Count = 0) Then
                    ' With Control held, only leaves still at More take nodeChecked, and leaves
                    ' holding any other status are unchecked. For example, a Ctrl-click on a
                    ' parent checks only the tests not run yet.
                    n.Checked = nodeChecked And ((n.Status = TreeNode.StatusType.More) Or (Not controlKeyPressed))
                Else
                    ' If we have children then check them all recursively
                    If CheckAllChildNodes(n, nodeChecked, controlKeyPressed) Then
                        ' An inner node is set directly only when every child it has was enabled
                        ' or group dependent. Otherwise its box is left to the count rollup.
                        n.Checked = nodeChecked And ((n.Status = TreeNode.StatusType.More) Or (Not controlKeyPressed))
                    End If
                End If
            Else
                ' Remaining children are still processed, and only the return value changes.
                continueCheck = False
            End If
        Next

        Return continueCheck
    End Function

    ' Type: Method
    ' Arguments: treeNode The current treenode in which we're checking for siblings
    '            nodeChecked The value to set each node.
    '            controlKeyPressed Whether the control key was pressed or not.
    ' Returns: none.
    ' Description: This method checks other sibling nodes if they are group dependent.
    '              If so then the sibling node and all its children are checked.
    Private Sub CheckGroupDependentSiblings(ByVal treeNode As TreeNode, _
                                            ByVal nodeChecked As Boolean, _
                                            ByVal controlKeyPressed As Boolean)

        ' Works upward from treeNode's level to the root level. When checking, every
        ' group-dependent sibling at each level has its subtree checked.
        Dim n As TreeNode
        ' Siblings are gathered and changed only after both walks, so a Return during a walk
        ' leaves this level's group-dependent nodes untouched.
        Dim groupDepSibList As List(Of TreeNode)

        ' Grab all the siblings of the treeNode's parent.
        ' These represent the children of that parent. After
        ' we've grabbed all the children, we want to see
        ' if any are group dependent. If so then we want to check
        ' them. If we find that some of the siblings are checked,
        ' then we dont want to do anything.
        Do
            ' Create a new group dependent sibling list with every iteration.
            groupDepSibList = New List(Of TreeNode)

            ' Check all the previous nodes.
            n = CType(treeNode.PrevNode, TreeNode)

            ' Check remaining nodes. If a node is group-dependent, then
            ' check it.
            ' Note that we check the GroupDependent first and not if the
            ' node is checked. This is because the checkbox is hidden on
            ' group dependent nodes and therefore their status is not known!
            Do While n IsNot Nothing
                ' Add the current sibling to the list. The check is done later.
                If n.GroupDependent Then
                    ' Fires only when unchecking. One checked ordinary sibling ends the whole
                    ' walk, leaving group-dependent nodes at this and every higher level as they
                    ' are.
                    groupDepSibList.Add(n)
                ElseIf n.Checked And (Not nodeChecked) Then
                    ' Since the current sibling is not group dependent, we want to check
                    ' if it is checked. However, we dont want to do this if we are going
                    ' to check this group (otherwise we'll get an infinite loop!)
                    Return
                End If

                ' Update iterator
                n = CType(n.PrevNode, TreeNode)
            Loop

            ' Reset
            n = CType(treeNode.NextNode, TreeNode)

            ' Check remaining nodes. If a node is group-dependent, then
            ' check it.
            ' Note that we check the GroupDependent first and not if the
            ' node is checked. This is because the checkbox is hidden on
            ' group dependent nodes and therefore their status is not known!
            Do While n IsNot Nothing
                ' Add the current sibling to the list. The check to see if it
                ' is checked is done later.
                If n.GroupDependent Then
                    groupDepSibList.Add(n)
                ElseIf n.Checked And (Not nodeChecked) Then
                    ' Since the current sibling is not group dependent, we want to check
                    ' if it is checked. However, we dont want to do this if we are going
                    ' to check this group (otherwise we'll get an infinite loop!)
                    Return
                End If

                ' Update iterator
                n = CType(n.NextNode, TreeNode)
            Loop

            ' Loop thru the list and perform the actual checking. No need to
            ' do an error checking since we control what is in the list.
            For Each n In groupDepSibList
                ' Here we are assigning nodeChecked for every node in the list.
                CheckAllChildNodes(n, nodeChecked, controlKeyPressed)
                If n.Nodes.Count = 0 Then
                    n.Checked = nodeChecked And ((n.Status = TreeNode.StatusType.More) Or (Not controlKeyPressed))
                End If
            Next

            ' Get ready to loop thru the next level.
            treeNode = CType(treeNode.Parent, TreeNode)
        Loop While treeNode IsNot Nothing
    End Sub

#End Region

End Class
