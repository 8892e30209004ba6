''' <summary>
''' Node type for this tree. Parent and sibling links are cast to this class with CType, so every
''' node in the tree must be one or an InvalidCastException is thrown. Checked is redeclared with
''' Overloads, so setting it through a System.Windows.Forms.TreeNode reference reaches the base
''' property and skips the events and the count kept here.
''' </summary>
Public Class TreeNode
    Inherits System.Windows.Forms.TreeNode


#Region "Contents"

    ' All data members of this node are defined in this section.

    ' Type: Data Member
    ' Description: Represents the "enabled" property of this tree node.
    Private enableNode As Boolean

    ' Type: Data Member
    ' Description: Represents the status of this tree node.
    Private nodeStatus As StatusType

    ' Type: Data Member
    ' Description: Represents if the tree node is group dependent. This 
    '              means that checking the node will uncheck all nodes on 
    '              the same level. Also, if a node is group dependent then 
    '              the Enable property will always be false. This means 
    '              that a group dependent node never shows a check box.
    Private groupDep As Boolean

    ' Type: Data Member
    ' Description: This variable holds the number of children a node has
    '              that are checked. This number does NOT include nodes that
    '              are disabled. This lets us evaluate if we should display a
    '              check box as a mixed state one. If the count is equal to
    '              the nodes children count, then the node is checked. If the
    '              count is less than the children count but not equal to zero
    '              then we are in a mixed state. Finally if the count is equal
    '              to zero then no children are checked.
    Private childrenCheckedCount As Integer

    ' Type: Enumeration
    ' Description: This represents the state of a check box.
    Friend Enum State
        ''' <summary>
        ''' Used only to pick one of the six state image keys.
        ''' </summary>
        Unchecked
        Checked
        Mixed
    End Enum

#End Region


#Region "Events/Properties/Methods"

    ' Type: Enumeration
    ' Description: This represents the current status of the node. More is used in two
    '              scenarios. In the first scenario its when there is a child status of
    '              pass and all others do not have a fail status. In its second scenario
    '              its when no statuses from children have been received yet.
    Public Enum StatusType
        ''' <summary>
        ''' More is the first member, so it is also the zero value of the type. Each member name
        ''' doubles as an image key through ToString.
        ''' </summary>
        More
        Pass
        Fail
        Running
        Aborted
        Required
    End Enum

    ' Type: Event
    ' Description: This event is raised when the checked property is changing. By 
    '              "changing" I mean that the new value is different then the old 
    '              value stored in the node.
    Private Event CheckedChanging(ByVal oldChecked As Boolean, ByVal newChecked As Boolean)

    ' Type: Event
    ' Description: This event is raised when the enabled property is changing. By 
    '              "changing" I mean that the new value is different then the old 
    '              value stored in the node.
    Private Event EnabledChanging(ByVal oldEnabled As Boolean, ByVal newEnabled As Boolean)

    ' Type: Event
    ' Description: This event is raised when the status property is changing. By 
    '              "changing" I mean that the new value is different then the old 
    '              value stored in the node.
    Private Event StatusChanging(ByVal oldStatus As StatusType, ByVal newStatus As StatusType)

    ' Type: Event
    ' Description: This event is raised whenever the checked property is set, 
    '              whether or not its value changed.
    Private Event CheckedChanged()

    ' Type: Event
    ' Description: This event is raised when the enabled property is went from a different
    '              value to this one.
    Private Event EnabledChanged()

    ' Type: Property
    ' Description: This property controls the checkbox of the node. If the node is 
    '              checked then the checkbox will be checked. If it is not then 
    '              it won't be.
    Public Overloads Property Checked() As Boolean
        Get
            Return MyBase.Checked
        End Get
        Set(ByVal value As Boolean)
            ' If the incoming value is different than whats stored
            ' then raise CheckChanging event.
            If MyBase.Checked <> value Then
                ' Raised while MyBase.Checked still holds the old value. The handler moves the
                ' parent's count and updates the ancestors before this node's own value is stored.
                RaiseEvent CheckedChanging(MyBase.Checked, value)

                ' Now save the incoming value
                MyBase.Checked = value
            End If

            ' Now finally raise the CheckChanged event
            RaiseEvent CheckedChanged()
        End Set
    End Property

    ' Type: Property
    ' Description: This property controls if the node is active or not.
    Public Property Enabled() As Boolean
        Get
            Return enableNode
        End Get
        Set(ByVal value As Boolean)
            ' Check to see if the new value is different from
            ' what is stored.
            If enableNode <> value Then
                ' It is different so raise the EnabledChanging event.
                RaiseEvent EnabledChanging(enableNode, value)

                ' Save the incoming value
                enableNode = value

                ' Then raise the EnabledChanged event
                RaiseEvent EnabledChanged()
            End If
        End Set
    End Property

    ' Type: Property
    ' Description: This property sets the nodes status.
    Public Property Status() As StatusType
        Get
            Return nodeStatus
        End Get
        Set(ByVal value As StatusType)
            ' Check to see if the new value is different from
            ' what is stored.
            If nodeStatus <> value Then
                ' It is different so raise the StatusChanging event.
                RaiseEvent StatusChanging(nodeStatus, value)

                ' Save the incoming value
                nodeStatus = value
            End If
        End Set
    End Property

    ' Type: Property
    ' Description: If true then the node is group dependent. Otherwise, it 
    '              is not.
    Public Property GroupDependent() As Boolean
        ' Return the value
        Get
            Return groupDep
        End Get

        ' This property should be set on startup only.
        Set(ByVal value As Boolean)
            ' Save the new value
            groupDep = value

            ' If value is true then disable the node.
            If groupDep = True Then
                ' Setting the property back to False leaves Enabled as it is.
                Me.Enabled = False
            End If
        End Set
    End Property

    ' Type: Constructor
    ' Description: Default constructor.
    Sub New()
        ' Set defaults.
        enableNode = True
        ' More here means no result yet. The field is set directly, so no StatusChanging is raised
        ' and no status image key or colours are set at construction.
        nodeStatus = StatusType.More
        groupDep = False
        childrenCheckedCount = 0
        ' Must match a key added to the state image list in the TreeView constructor.
        StateImageKey = "UncheckedNormal"
    End Sub

    ' Type: Constructor
    ' Description: Constructor that takes a string as an argument.
    Sub New(ByVal text As String)
        MyBase.New(text)

        ' Set defaults.
        enableNode = True
        nodeStatus = StatusType.More
        groupDep = False
        childrenCheckedCount = 0
        StateImageKey = "UncheckedNormal"
    End Sub

    ' Type: Constructor
    ' Description: Constructor that takes the text and two image indexes as arguments.
    Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal selectedImageIndex As Integer)
        MyBase.New(text, imageIndex, selectedImageIndex)

        ' Set defaults.
        enableNode = True
        nodeStatus = StatusType.More
        groupDep = False
        childrenCheckedCount = 0
        StateImageKey = "UncheckedNormal"
    End Sub

    ' Type: Method
    ' Description: Set the stateImage property of the nodes. This method is similar to 
    '              what's provided in the TreeView class. Instead, I created a separate
    '              set of bmp files to represent the states between checked/disabled
    '              and checked/enabled.
    Private Sub SetStateImage() Handles Me.CheckedChanged, Me.EnabledChanged
        ' Depending on the checked status and the number of children
        ' checked, display the correct image.
        Dim nodeState As State

        ' Check the state of the node
        If (Me.Checked = True And childrenCheckedCount = Me.Nodes.Count) Then
            ' For a leaf Nodes.Count is 0, so a checked leaf lands here and an unchecked one on
            ' the next test.
            nodeState = State.Checked
        ElseIf childrenCheckedCount = 0 Then
            nodeState = State.Unchecked
        Else
            ' For example, 3 children with 2 counted gives Mixed. An unchecked node whose count
            ' equals its child count also lands here.
            nodeState = State.Mixed
        End If

        ' Return the image string depending on if we're enabled or not and the 
        ' state of its children.
        StateImageKey = GetTreeNodeStateImageKey(Me.Enabled, nodeState)
    End Sub

    ' Type: Method
    ' Arguments: oldChecked The old checked value.
    '            newChecked The new checked value.
    ' Returns: none.
    ' Description: This method handles when a tree node is being checked. It 
    '              simply looks at if we have a parent. If so let it know that
    '              a child is being checked.
    Private Sub UpdateChildrenCheckedCount(ByVal oldChecked As Boolean, ByVal newChecked As Boolean) Handles Me.CheckedChanging
        ' Check that we have a parent before doing anything.
        If (Me.Parent IsNot Nothing) Then
            ' The parent works from its count and never reads this node's Checked, which is still
            ' the old value at this point.
            Dim parentNode As TreeNode = CType(Me.Parent, TreeNode)

            ' Keep track of the state that the current child node is in
            Dim nodeState As State

            ' CheckedChanging is raised only on a real change, so each flip moves the count by
            ' exactly one.
            If (newChecked) Then
                parentNode.childrenCheckedCount += 1
                nodeState = State.Checked
            Else
                parentNode.childrenCheckedCount -= 1
                nodeState = State.Unchecked
            End If

            ' Let the parent handle this situation
            UpdateParentStateImage(parentNode, nodeState)
        End If
    End Sub

    ' Type: Method
    ' Arguments: oldEnabled The old EnabledChanging state.
    '            newEnabled The new EnableChanging state.
    ' Returns: none.
    ' Description: This method handles the Enabling state of the tree node.
    Private Sub TreeNode_EnabledChanging(ByVal oldEnabled As Boolean, ByVal newEnabled As Boolean) Handles Me.EnabledChanging
        ' If all the siblings of this node are disabled then disable the
        ' parent node as well.
        If (Not newEnabled AndAlso AllSiblingsDisabled(Me) AndAlso Me.Parent IsNot Nothing) Then
            ' The parent is disabled only when this node is being disabled too, so disabling an
            ' only child, or a node whose siblings are all disabled, disables the parent. The
            ' parent's own setter then repeats this check one level up.
            CType(Me.Parent, TreeNode).Enabled = False
        End If
    End Sub

    ' Type: Method
    ' Arguments: oldStatus The old StatusChanging state.
    '            newStatus The new StatusChanging state.
    ' Returns: none.
    ' Description: This method handles the status of the tree node.
    Private Sub TreeNode_StatusChanging(ByVal oldStatus As StatusType, ByVal newStatus As StatusType) Handles Me.StatusChanging
        ' Set the imagekey and selectimagekey property to show
        ' the correct status icon
        ImageKey = newStatus.ToString()
        SelectedImageKey = newStatus.ToString()

        ' Set defaults.
        ForeColor = Color.Black
        ' Reset first so a node leaving Running loses the yellow background and one leaving Pass
        ' or Fail goes back to black. More and Aborted keep these defaults.
        BackColor = SystemColors.Window

        ' Based on the new status, change the colors of the node.
        Select Case (newStatus)
            Case StatusType.Pass
                ForeColor = Color.Green
            Case StatusType.Fail
                ForeColor = Color.Red
            Case StatusType.Running
                BackColor = Color.Yellow
            Case StatusType.Required
                ForeColor = Color.DarkGray
        End Select

        ' Check if the node has a parent. If it does, then the 
        ' parent nodes status is updated.
        If (Me.Parent IsNot Nothing) Then
            ' Required matches no branch below, so it never changes the parent. Assigning
            ' parentNode.Status raises that node's StatusChanging only when the value differs, so
            ' the rollup climbs until an ancestor already holds the new status.
            Dim parentNode As TreeNode = CType(Me.Parent, TreeNode)

            ' The fail, running and aborted statuses are passed
            ' directly on to the parent.
            If ((newStatus = StatusType.Fail) Or (newStatus = StatusType.Running) _
            Or (newStatus = StatusType.Aborted)) Then
                ' Fail, Running and Aborted replace the parent's status whatever the siblings
                ' hold.
                parentNode.Status = newStatus
            ElseIf (newStatus = StatusType.Pass) Then
                ' Check to see if all the siblings passed. If so, then 
                ' make the parent pass.
                If (AllSiblingsPassed(Me)) Then
                    ' The sibling helpers skip this node, whose new status is not stored yet. For
                    ' example, siblings Pass and Fail give Fail, while siblings Pass and Running
                    ' give More, replacing a Running parent.
                    parentNode.Status = StatusType.Pass
                ElseIf OneSiblingNodeFailed(Me) Then
                    parentNode.Status = StatusType.Fail
                Else
                    parentNode.Status = StatusType.More
                End If
            ElseIf (newStatus = StatusType.More) Then
                ' Going back to More keeps the parent at Fail only while a sibling still fails.
                If OneSiblingNodeFailed(Me) Then
                    parentNode.Status = StatusType.Fail
                Else
                    parentNode.Status = StatusType.More
                End If
            End If
        End If
    End Sub

    ' Type: Method
    ' Arguments: parent The parent node. It is passed by reference to keep its
    '                   parent up to date.
    '            childState The state in which the child node is in.
    ' Returns: none.
    ' Description: This method updates the parent node's stateImage property recursively. 
    '              Basically the gist is as such. Given a node, check the node's represented
    '              state (checked, unchecked, mixed) and update it. Do this for every parent.
    Private Sub UpdateParentStateImage(ByRef parent As TreeNode, ByVal childState As State)
        ' Check that the parent is valid. If not then exit
        If (parent Is Nothing) Then
            ' Reached above the root, where CType of a Nothing Parent gives Nothing.
            Return
        End If

        Dim nodeState As State

        ' If the child state is mixed then we know the parent is in a mixed state
        ' which also impacts all of the parent's parents as well.
        If ((childState <> State.Mixed) And parent.childrenCheckedCount = parent.Nodes.Count) Then
            ' Goes through the property setter. If the value flips, the parent's CheckedChanging
            ' moves the grandparent's count and climbs from there, and CheckedChanged redraws the
            ' parent's own image.
            parent.Checked = True
            nodeState = State.Checked
        ElseIf ((childState <> State.Mixed) And parent.childrenCheckedCount = 0) Then
            parent.Checked = False
            nodeState = State.Unchecked
        Else
            ' Checked keeps its old value in this branch, so the grandparent's count does not
            ' move. Mixed is passed up and turns every ancestor's image to Mixed.
            parent.StateImageKey = GetTreeNodeStateImageKey(parent.Enabled, State.Mixed)
            nodeState = State.Mixed
        End If

        ' If we have a valid parent then tell him that his state of stateImage has changed.
        UpdateParentStateImage(CType(parent.Parent, TreeNode), nodeState)
    End Sub

    ' Type: Method
    ' Argument: nodeEnabled Checks the enabled status of the parent node.
    '           nodeState Checks the checkbox status of the parent node.
    ' Returns: A string representing the state image key.
    ' Description: This procedure determines which state image key should be
    '              displayed. The keys represent an enabled or disabled image
    '              with representing the state of its children (checked, mixed,
    '              and unchecked).
    Private Function GetTreeNodeStateImageKey(ByVal nodeEnabled As Boolean, ByVal nodeState As State) As String
        ' Returns one of the six keys added to the state image list in the TreeView constructor,
        ' and each must match its entry there exactly.
        Dim stateImageKey As String

        ' Check to see if the node is enabled.  If it is then check the
        ' state of its children. 
        If nodeEnabled Then
            If nodeState = State.Checked Then
                stateImageKey = "CheckedNormal"
            ElseIf nodeState = State.Unchecked Then
                stateImageKey = "UncheckedNormal"
            Else
                stateImageKey = "MixedNormal"
            End If
            ' If the node is not enabled check its status of the 
            ' children.
        Else
            If nodeState = State.Checked Then
                stateImageKey = "CheckedDisabled"
            ElseIf nodeState = State.Unchecked Then
                stateImageKey = "UncheckedDisabled"
            Else
                stateImageKey = "MixedDisabled"
            End If
        End If

        Return stateImageKey
    End Function

    ' Type: Method
    ' Arguments: node The node in which to check.
    ' Returns: True if all siblings passed. Otherwise, false.
    ' Description: This method checks to see if all the sibling nodes have 
    '              passed.
    Private Function AllSiblingsPassed(ByVal node As TreeNode) As Boolean
        ' Check all the previous nodes.
        Dim curNode As TreeNode = CType(node.PrevNode, TreeNode)

        ' Loop thru remaining nodes in the siblings to check if they passed.
        Do While curNode IsNot Nothing
            ' Not pass.
            If curNode.Status <> StatusType.Pass Then
                ' Walks back through PrevNode, then forward from NextNode, and the node itself is
                ' never tested. With no siblings the result is True.
                Return False
            End If

            ' Update iterator
            curNode = CType(curNode.PrevNode, TreeNode)
        Loop

        ' Reset
        curNode = CType(node.NextNode, TreeNode)

        ' Loop thru remaining nodes in the siblings to check if they passed.
        Do While curNode IsNot Nothing
            ' Not pass.
            If curNode.Status <> StatusType.Pass Then
                Return False
            End If

            ' Update iterator
            curNode = CType(curNode.NextNode, TreeNode)
        Loop

        ' All siblings passed.
        Return True
    End Function

    ' Type: Method
    ' Arguments: node The node in which to check.
    ' Returns: True if all siblings are disabled. Otherwise, false.
    ' Description: This method checks to see if all the sibling nodes are disabled.
    Private Function AllSiblingsDisabled(ByVal node As TreeNode) As Boolean
        ' Check all the previous nodes.
        Dim curNode As TreeNode = CType(node.PrevNode, TreeNode)

        ' Loop thru remaining nodes in the siblings to check if they're disabled
        Do While curNode IsNot Nothing
            ' Not disabled.
            If curNode.Enabled Then
                ' Same walk as AllSiblingsPassed. A node with no siblings counts as having all
                ' siblings disabled.
                Return False
            End If

            ' Update iterator
            curNode = CType(curNode.PrevNode, TreeNode)
        Loop

        ' Reset
        curNode = CType(node.NextNode, TreeNode)

        ' Loop thru remaining nodes in the siblings to check if they're disabled
        Do While curNode IsNot Nothing
            ' Not disabled.
            If curNode.Enabled Then
                Return False
            End If

            ' Update iterator
            curNode = CType(curNode.NextNode, TreeNode)
        Loop

        ' All siblings are disabled.
        Return True
    End Function

    ' Type: Method
    ' Arguments: node The node in which to check.
    ' Returns: True if one sibling node failed. Otherwise, false.
    ' Description: This method checks to see if any of the sibling nodes have failed.
    Private Function OneSiblingNodeFailed(ByVal node As TreeNode) As Boolean
        ' Check all the previous nodes.
        Dim curNode As TreeNode = CType(node.PrevNode, TreeNode)

        ' Check all the remaining nodes
        Do While curNode IsNot Nothing
            ' If the status is fail then end the routine
            If (curNode.Status = StatusType.Fail) Then
                ' Same walk as AllSiblingsPassed, and with no siblings the result is False.
                Return True
            End If

            ' Update iterator
            curNode = CType(curNode.PrevNode, TreeNode)
        Loop

        ' Reset
        curNode = CType(node.NextNode, TreeNode)

        ' Check all the remaining nodes
        Do While curNode IsNot Nothing
            ' If the status is fail then end the routine
            If (curNode.Status = StatusType.Fail) Then
                Return True
            End If

            ' Update iterator
            curNode = CType(curNode.NextNode, TreeNode)
        Loop

        ' If we are here then no nodes failed.
        Return False
    End Function

#End Region

End Class
