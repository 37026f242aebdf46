Public Class CustomTreeView
    Inherits TreeView

    Protected Overrides Sub OnNodeMouseDoubleClick(ByVal e As TreeNodeMouseClickEventArgs)
        ' The base call comes first so NodeMouseDoubleClick subscribers run before the node is
        ' forced open.
        MyBase.OnNodeMouseDoubleClick(e)

        'Keep the node expanded after a double click
        e.Node.Expand()
    End Sub
End Class
