Imports Zalnolor.Controls

' Windows Forms controls and the fonts they measure are not built for several threads at once:
' the two test classes run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class TreeView3StateTests

   <Fact>
   Public Sub CheckingANodeChecksItsSubnodesAndSetsItsParents()
      Using tree As New TreeView3State()
         tree.CheckBoxes = True
         Dim root = tree.Nodes.Add("src")
         Dim folder = root.Nodes.Add("Forms")
         Dim a = folder.Nodes.Add("a.vb")
         Dim b = folder.Nodes.Add("b.vb")
         Dim c = root.Nodes.Add("c.vb")
         Dim locked = root.Nodes.Add("d.vb")
         tree.SetNodeEnabled(locked, False)
         ' Like the files tree, keep the checked files from AfterCheck.
         Dim files As New SortedSet(Of String)
         AddHandler tree.AfterCheck,
            Sub(sender, e)
               If e.Node.Nodes.Count > 0 Then Return
               If e.Node.Checked Then files.Add(e.Node.Text) Else files.Remove(e.Node.Text)
            End Sub
         Const Indeterminate As Integer = 2

         ' Checking the root reaches every enabled file; the disabled one keeps the root indeterminate.
         root.Checked = True
         Assert.Equal({"a.vb", "b.vb", "c.vb"}, files)
         Assert.True(folder.Checked)
         Assert.False(root.Checked)
         Assert.Equal(Indeterminate, root.StateImageIndex)

         ' Unchecking a file makes its folder indeterminate; checking it again makes it checked.
         a.Checked = False
         Assert.Equal({"b.vb", "c.vb"}, files)
         Assert.False(folder.Checked)
         Assert.Equal(Indeterminate, folder.StateImageIndex)
         a.Checked = True
         Assert.True(folder.Checked)

         ' Unchecking the folder unchecks its files; unchecking the last file leaves the root unchecked.
         folder.Checked = False
         c.Checked = False
         Assert.Empty(files)
         Assert.NotEqual(Indeterminate, root.StateImageIndex)
         Assert.False(root.Checked)
      End Using
   End Sub

End Class
