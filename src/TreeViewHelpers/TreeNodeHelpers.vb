' Helpers for a WinForms TreeView: depth-first searches that return the first node matching a
' numeric Name or a Text, and check-box syncing. HandleAfterCheck, fed an AfterCheck event, pushes
' a node's state down to its descendants and recomputes its ancestors, where a parent is checked
' while any child is. GetCheckedTags reads back the Tags of checked second-level nodes.
Imports System.Windows.Forms

Namespace TreeViewHelpers
Module TreeNodeHelpers
    Public Function FindNodeByNumericName(ByVal node As TreeNode, ByVal number As Integer) As TreeNode
        If node Is Nothing Then
            Return Nothing
        ElseIf IsNumeric(node.Name) AndAlso node.Name = number Then
            Return node
        End If
        ' Pre-order search: the node itself, then each subtree in order, stopping at the first
        ' hit; Nothing if no node matches.
        Dim found As TreeNode = Nothing
        For Each child As TreeNode In node.Nodes
            found = FindNodeByNumericName(child, number)
            If (found IsNot Nothing) Then
                Exit For
            End If
        Next
        Return found
    End Function
        Public Function FindNodeByText(ByVal node As TreeNode, ByVal text As String) As TreeNode
        If node Is Nothing Then
            Return Nothing
        ElseIf node.Text = text Then
            Return node
        End If
        Dim found As TreeNode = Nothing
        For Each child As TreeNode In node.Nodes
            found = FindNodeByText(child, text)
            If (found IsNot Nothing) Then
                Exit For
            End If
        Next
        Return found
    End Function

        Public Sub HandleAfterCheck(ByVal e As TreeViewEventArgs)
        ' Checked values set from code raise AfterCheck with Action Unknown, so skipping those
        ' stops the cascades below from re-entering this handler.
        If e.Action = TreeViewAction.Unknown OrElse e.Node Is Nothing OrElse Convert.IsDBNull(e.Node) Then Return
        UpdateParentChecked(e.Node)
        If e.Node.Nodes.Count > 0 Then
            SetChildrenChecked(e.Node, e.Node.Checked)
        End If

    End Sub

        Public Sub SetChildrenChecked(ByVal node As TreeNode, ByVal isChecked As Boolean)
        For Each child As TreeNode In node.Nodes
            child.Checked = isChecked
            If child.Nodes.Count > 0 Then
                SetChildrenChecked(child, isChecked)
            End If
        Next
    End Sub

        Public Sub UpdateParentChecked(ByVal node As TreeNode)
        ' A parent ends up checked if any of its children, this node included, is checked; the
        ' recursion repeats this up to the root.
        Dim check = False
        If node.Parent IsNot Nothing Then
            For Each tmpNode As TreeNode In node.Parent.Nodes
                If tmpNode.Checked Then
                    check = True
                    Exit For
                End If
            Next
            If check Then
                node.Parent.Checked = True
                UpdateParentChecked(node.Parent)
            Else
                node.Parent.Checked = False
                UpdateParentChecked(node.Parent)
            End If
        End If
    End Sub
        Public Function GetCheckedTags(ByVal tree As TreeView) As List(Of String)
        Dim tags As New List(Of String)
        ' Only children of top-level nodes are read; top-level nodes and deeper levels are
        ' skipped.
        Dim topNode As TreeNode = tree.Nodes.Item(0)
        Do Until topNode Is Nothing
            Dim child As TreeNode = topNode.FirstNode
            Do Until child Is Nothing
                If child.Checked Then
                    tags.Add(child.Tag.ToString)
                End If
                child = child.NextNode
            Loop
            topNode = topNode.NextNode
        Loop
        Return (tags)
    End Function

End Module
End Namespace
