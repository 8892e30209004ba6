Imports Rendalor.Forms

''' <summary>
''' The Rendalor.Forms TreeNode rolls Checked and Status up from its children to its parents.
''' </summary>
Public Class TreeNodeTests
    ''' <summary>
    ''' Builds root, then parent, then children a and b, and returns parent. The children come back
    ''' by reference so each test can set them.
    ''' </summary>
    Private Shared Function Family(ByRef a As TreeNode, ByRef b As TreeNode) As TreeNode
        Dim root As New TreeNode("root")
        Dim parent As New TreeNode("parent")
        a = New TreeNode("a")
        b = New TreeNode("b")
        root.Nodes.Add(parent)
        parent.Nodes.Add(a)
        parent.Nodes.Add(b)
        Return parent
    End Function

    <Fact>
    Public Sub CheckingChildrenMakesParentMixedThenChecked()
        Dim a As TreeNode = Nothing, b As TreeNode = Nothing
        Dim parent = Family(a, b)
        ' One of two children checked gives parent MixedNormal, and the mixed state reaches root
        ' as well.
        a.Checked = True
        Assert.Equal("MixedNormal", parent.StateImageKey)
        Assert.Equal("MixedNormal", CType(parent.Parent, TreeNode).StateImageKey)
        ' With both children checked, parent becomes Checked, and so does root, whose only child
        ' is parent.
        b.Checked = True
        Assert.True(parent.Checked)
        Assert.Equal("CheckedNormal", parent.StateImageKey)
        Assert.True(CType(parent.Parent, TreeNode).Checked)
        ' Clearing both children returns parent to unchecked with the UncheckedNormal image.
        a.Checked = False
        b.Checked = False
        Assert.False(parent.Checked)
        Assert.Equal("UncheckedNormal", parent.StateImageKey)
    End Sub

    <Fact>
    Public Sub StatusRollsUpPassOnlyWhenAllPassAndFailAtOnce()
        Dim a As TreeNode = Nothing, b As TreeNode = Nothing
        Dim parent = Family(a, b)
        ' One Pass beside an unset sibling gives More. Pass rolls up only when every child passes,
        ' while a single Fail reaches root at once.
        a.Status = TreeNode.StatusType.Pass
        Assert.Equal(TreeNode.StatusType.More, parent.Status)
        b.Status = TreeNode.StatusType.Pass
        Assert.Equal(TreeNode.StatusType.Pass, parent.Status)
        Assert.Equal(TreeNode.StatusType.Pass, CType(parent.Parent, TreeNode).Status)
        a.Status = TreeNode.StatusType.Fail
        Assert.Equal(TreeNode.StatusType.Fail, CType(parent.Parent, TreeNode).Status)
    End Sub

    <Fact>
    Public Sub EnablingAnOnlyChildLeavesItsParentEnabled()
        Dim parent As New TreeNode("parent")
        Dim child As New TreeNode("child")
        ' The child is disabled before it is added and enabled after, and the parent must stay
        ' Enabled.
        child.Enabled = False
        parent.Nodes.Add(child)
        child.Enabled = True
        Assert.True(parent.Enabled)
    End Sub
End Class
