''' <summary>
''' Hosts a three-row layout: row 0 holds the 3DEXPERIENCE control, rows 1 and 2 hold the revision
''' trees.
''' </summary>
Public Class MainUserControl

    Public Sub New()
        InitializeComponent()

        layoutPanel = New TableLayoutPanel With {
            .Dock = DockStyle.Fill,
            .RowCount = 3,
            .ColumnCount = 1
        }

        ' Set initial row heights for layoutPanel
        layoutPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 20)) ' For the 3DEXPERIENCE control
        ' Percent rows are shared in proportion, so after AddTree1 sets 90/0 the first row gets 20
        ' of 110, about 18 percent.
        layoutPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 35)) ' For tree1
        layoutPanel.RowStyles.Add(New RowStyle(SizeType.Percent, 35)) ' For tree2

        Me.Controls.Add(layoutPanel)
    End Sub

    ' Helper function to set up tree controls
    Private Sub SetupTree(tree As cwUDTTree.ctlUDTTree, ByVal objRevisions As cwUDTDEF.clsECADRevisions, showBaselined As Boolean, rowIndex As Integer)
        If tree IsNot Nothing Then
            If Me.InvokeRequired Then
                ' Invoke blocks the calling thread until the setup has run on the UI thread.
                Me.Invoke(New MethodInvoker(Sub() SetupTree(tree, objRevisions, showBaselined, rowIndex)))
            Else
                ' Any exception is swallowed, so a failed ShowData leaves the tree detached and
                ' the target cell unchanged.
                Try
                    If tree.Parent IsNot Nothing Then
                        tree.Parent.Controls.Remove(tree)
                    End If
                    tree.Dock = DockStyle.Fill

                    ' objRevisions may be Nothing, since both AddTree methods make it optional.
                    tree.ShowData(objRevisions, 1, showBaselined)

                    ' Remove any existing control in the target cell
                    Dim existingControl = layoutPanel.GetControlFromPosition(0, rowIndex)
                    ' Clearing the cell first lets the tree take this row instead of sharing the
                    ' cell with an older control.
                    If existingControl IsNot Nothing Then
                        layoutPanel.Controls.Remove(existingControl)
                    End If

                    ' Add tree to the specified row
                    layoutPanel.Controls.Add(tree, 0, rowIndex)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ' Method to add Tree 1
    Public Sub AddTree1(tree1 As cwUDTTree.ctlUDTTree, Optional ByVal objRevisions As cwUDTDEF.clsECADRevisions = Nothing)
        ' Showing tree1 alone gives it 90 percent and collapses row 2 to zero height; any tree
        ' already there stays in the panel but cannot be seen.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub() AddTree1(tree1, objRevisions)))
        Else
            ' Expand the tree1 row
            layoutPanel.RowStyles(1).Height = 90 ' Make tree1 row height larger
            layoutPanel.RowStyles(2).Height = 0 ' Hide tree2 row

            SetupTree(tree1, objRevisions, False, 1)
        End If
    End Sub

    ' Method to add Tree 2
    Public Sub AddTree2(tree2 As cwUDTTree.ctlUDTTree, Optional ByVal objRevisions As cwUDTDEF.clsECADRevisions = Nothing)
        ' Splits rows 1 and 2 evenly at 45 percent each, so both trees show when tree1 is already
        ' placed.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(Sub() AddTree2(tree2, objRevisions)))
        Else
            ' Expand the tree2 row
            layoutPanel.RowStyles(1).Height = 45 ' Reset tree1 height
            layoutPanel.RowStyles(2).Height = 45 ' Make tree2 row height larger

            ' Unlike tree1, tree2 is shown with baselined revisions included.
            SetupTree(tree2, objRevisions, True, 2)
        End If
    End Sub

    ' Method to add the 3DEXPERIENCE control to the first row
    Public Sub Add3DEXPTab(ByVal control As Control)
        ' A Nothing control is ignored before any thread marshalling.
        If control IsNot Nothing Then
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub() Add3DEXPTab(control)))
            Else
                Try
                    If control.Parent IsNot Nothing Then
                        control.Parent.Controls.Remove(control)
                    End If
                    control.Dock = DockStyle.Fill ' Fills the panel

                    ' Remove any existing control in the target cell
                    Dim existingControl = layoutPanel.GetControlFromPosition(0, 0)
                    If existingControl IsNot Nothing Then
                        layoutPanel.Controls.Remove(existingControl)
                    End If

                    ' Add the control to the first row
                    layoutPanel.Controls.Add(control, 0, 0)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
End Class
