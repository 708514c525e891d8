Imports DevComponents.DotNetBar

''' <summary>The controls, tree nodes and ribbon items under a window, at every depth.</summary>
Friend Module WindowParts

    Friend Function Descendants(ByVal c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control)().SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    Friend Function AllNodes(ByVal Nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return Nodes.Cast(Of TreeNode)().SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    Friend Function AllItems(ByVal Items As SubItemsCollection) As IEnumerable(Of BaseItem)
        Return Items.Cast(Of BaseItem)().SelectMany(Function(i) {i}.Concat(AllItems(i.SubItems)))
    End Function

End Module
