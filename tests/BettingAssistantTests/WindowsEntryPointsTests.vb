Imports System.Reflection
Imports Betting_Assistant
Imports Xunit

''' <summary>
''' Jobs whose paths call Windows entry points that Mono lacks, run under Mono.
''' </summary>
Public Class WindowsEntryPointsTests

    Public Sub New()
        WindowErrors.writeOut()
    End Sub

    ''' <summary>
    ''' The market tree's panel: a tree taller than the panel fits the panel's width and keeps its
    ''' own vertical scroll bar in view, and opening a node refits it.
    ''' </summary>
    <Fact>
    Public Sub ScrollablePanelFitsATallTreeAndShowsItsScrollBar()
        Using f As New Form()
            f.ClientSize = New Size(300, 200)
            Dim panel As New CustomScrollablePanel()
            panel.Dock = DockStyle.Fill
            f.Controls.Add(panel)
            f.Show()
            Dim tree As New MyTreeView()
            panel.ContentControl = tree
            Dim parent As TreeNode = tree.Nodes.Add("sport")
            For i = 1 To 100
                parent.Nodes.Add("market " & i)
            Next
            parent.Expand()
            Application.DoEvents()

            Assert.Equal(tree.Parent.ClientSize.Width, tree.Width)
            Assert.True(tree.Bottom <= tree.Parent.ClientSize.Height)
            Dim bar = CType(GetType(TreeView).GetField("vbar", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(tree), ScrollBar)
            Assert.True(bar.Visible)
            Assert.True(bar.Bounds.Right <= tree.ClientSize.Width)
        End Using
    End Sub
End Class
