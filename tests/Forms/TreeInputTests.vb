Imports System.Linq
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinTree
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>
    ''' The page name equals the tag of node A and the first entry of UserControlNames in
    ''' TestTreeInput.
    ''' </summary>
    Public Class TestPageA
        Inherits TreePageBase
        Public Sub New()
            Name = "TestPageA"
        End Sub
    End Class
    ''' <summary>
    ''' Paired with node B in the same way.
    ''' </summary>
    Public Class TestPageB
        Inherits TreePageBase
        Public Sub New()
            Name = "TestPageB"
        End Sub
    End Class
    ''' <summary>
    ''' Paired with node C in the same way.
    ''' </summary>
    Public Class TestPageC
        Inherits TreePageBase
        Public Sub New()
            Name = "TestPageC"
        End Sub
    End Class

    ''' <summary>A tree-navigated input screen of three pages, each node a check box, checked to take part.</summary>
    Public Class TestTreeInput
        Inherits TreeInputBase
        Public Sub New()
            Name = "frmTestTree"
            UseCheckNode = True
            ' The names listed here, the node tags and the page classes' Name values all match one
            ' to one.
            UserControlNames = {"TestPageA", "TestPageB", "TestPageC"}
            ' Each node gets key A, B or C, a display text, a tag naming its page and a check box.
            ' The key is the value that T_FwkTreeBase stores in NodeKey.
            For Each page As String In {"A", "B", "C"}
                Dim node As UltraTreeNode = treBase.Nodes.Add()
                node.Key = page
                node.Text = "ページ" & page
                node.Tag = "TestPage" & page
                node.Override.NodeStyle = NodeStyle.CheckBox
                ' Every box starts checked, yet a state saved in the table for this form still
                ' leaves its page skipped, as the first test shows.
                node.CheckedState = CheckState.Checked
            Next
        End Sub
        Private Sub TestTreeInput_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' Creates the pages when the form loads, after the constructor has built the nodes.
            CreateInstunce()
        End Sub
        Public ReadOnly Property ShownPage As String
            Get
                ' Single throws unless exactly one page is visible, so every read also checks that
                ' only one page is shown at a time.
                Return pnlBaseApp.Controls.OfType(Of TreePageBase).Single(Function(p) p.Visible).GetType.Name
            End Get
        End Property
    End Class

    Public Class TestPage2A
        Inherits TreePageBase2
        Public Sub New()
            Name = "TestPage2A"
        End Sub
    End Class
    Public Class TestPage2B
        Inherits TreePageBase2
        Public Sub New()
            Name = "TestPage2B"
        End Sub
    End Class

    ''' <summary>The lazily built variant: a page is made when its node is first shown.</summary>
    Public Class TestTreeInput2
        Inherits TreeInputBase2
        Public Sub New()
            Name = "frmTestTree2"
            For Each page As String In {"A", "B"}
                Dim node As UltraTreeNode = treBase.Nodes.Add()
                node.Key = page
                ' Nodes carry only a key, a tag and a checked state, with no display text or check
                ' box style.
                node.Tag = "TestPage2" & page
                node.CheckedState = CheckState.Checked
            Next
        End Sub
        Private Sub TestTreeInput2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            CreateInstance()
        End Sub
        Public ReadOnly Property Pages As String
            Get
                ' Lists every page created so far in panel order and marks the visible one with
                ' "+". After moving from A to B this gives "TestPage2A,TestPage2B+".
                Return String.Join(",", pnlBaseApp.Controls.OfType(Of TreePageBase2).Select(Function(p) p.Name & If(p.Visible, "+", "")))
            End Get
        End Property
    End Class

    Public Class TreeInputTests
        Inherits DialogTestBase

        ''' <summary>Page B is unchecked in the saved states: Next passes over it, and a check changed on screen is saved on close.</summary>
        <Fact>
        Public Sub NextSkipsAnUncheckedPageAndTheChecksAreKeptForTheNextOpening()
            Dim uc As UserContextData = Context()
            RunSql("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree'")
            ' Only B has a saved state, 0 for unchecked. A and C have no rows until the form saves
            ' on close.
            RunSql("Pap05DB", "INSERT INTO T_FwkTreeBase (JimushoID, NaibuID, UIClassName, NodeKey, CheckState) VALUES ('Jalnorex00', 1, 'frmTestTree', 'B', 0)")
            Dim owner As FormBase = OwnerForm(uc)
            Dim pages As New List(Of String)
            Try
                WhenShown(Of TestTreeInput)(Sub(f)
                                                pages.Add(f.ShownPage)
                                                ' From A, Next must pass over the unchecked B and
                                                ' land on C.
                                                Click(f, "btnBaseMoveNext")
                                                pages.Add(f.ShownPage)
                                                ' Unticking A on screen must reach the table when
                                                ' the form closes.
                                                Find(Of UltraTree)(f, "treBase").GetNodeByKey("A").CheckedState = CheckState.Unchecked
                                                f.Close()
                                            End Sub)
                FormController.Instance.ShowDialog(New TestTreeInput, owner)
                Assert.True(AllStepsRan())
                Assert.Equal({"TestPageA", "TestPageC"}, pages)
                ' A is now 0 from the change made on screen, B keeps its saved 0, and C is saved
                ' as 1 for checked.
                Assert.Equal(0, CInt(RunSql("Pap05DB", "SELECT CheckState FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree' AND NodeKey = 'A'")))
                Assert.Equal(0, CInt(RunSql("Pap05DB", "SELECT CheckState FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree' AND NodeKey = 'B'")))
                Assert.Equal(1, CInt(RunSql("Pap05DB", "SELECT CheckState FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree' AND NodeKey = 'C'")))
            Finally
                owner.Dispose()
                RunSql("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree'")
            End Try
        End Sub

        ''' <summary>On page A the user unticks page B's box in the tree: Next goes on to C.</summary>
        <Fact>
        Public Sub APageUntickedInTheTreeIsSkippedByNext()
            Dim uc As UserContextData = Context()
            ' With no saved states, all three pages start checked.
            RunSql("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree'")
            Dim owner As FormBase = OwnerForm(uc)
            Dim pages As New List(Of String)
            Try
                WhenShown(Of TestTreeInput)(Sub(f)
                                                Dim tree As UltraTree = Find(Of UltraTree)(f, "treBase")
                                                ' The vertical middle of node B's row.
                                                Dim b As Rectangle = tree.GetNodeByKey("B").Bounds
                                                Dim y As Integer = b.Top + b.Height \ 2
                                                ' Scans x from 0 up to the node's left edge for the
                                                ' first point over the check box image. If no such
                                                ' point exists, First throws and the test fails.
                                                Dim box As Integer = Enumerable.Range(0, b.Left).First(Function(x) tree.HitTest(x, y).Location = TreeViewHitTestLocations.StateImage)
                                                ' A real mouse click at that point, so the tree's
                                                ' own handling unticks the box.
                                                Controls.UiDriver.Click(tree, New Point(box, y))
                                                pages.Add(f.ShownPage)
                                                Click(f, "btnBaseMoveNext")
                                                pages.Add(f.ShownPage)
                                                f.Close()
                                            End Sub)
                FormController.Instance.ShowDialog(New TestTreeInput, owner)
                Assert.True(AllStepsRan())
                Assert.Equal({"TestPageA", "TestPageC"}, pages)
            Finally
                owner.Dispose()
                RunSql("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree'")
            End Try
        End Sub

        <Fact>
        Public Sub ThePagesOfTheLazyTreeAreMadeOnFirstShowing()
            Dim uc As UserContextData = Context()
            RunSql("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree2'")
            Try
                ' The form is shown modeless and without an owner, so the test keeps control and
                ' pumps messages itself.
                Using f As New TestTreeInput2 With {.UserContext = uc, .FormID = "frmTestTree2", .HelpID = "frmTestTree2", .IsModalDialog = True}
                    f.Show()
                    Application.DoEvents()
                    ' Before moving, only page A exists, and it is the visible one.
                    Dim before As String = f.Pages
                    Click(f, "btnBaseMoveNext")
                    Application.DoEvents()
                    Assert.Equal("TestPage2A+", before)
                    ' After Next, A is kept but hidden, and B has been created and shown.
                    Assert.Equal("TestPage2A,TestPage2B+", f.Pages)
                End Using
            Finally
                RunSql("Pap05DB", "DELETE FROM T_FwkTreeBase WHERE UIClassName = 'frmTestTree2'")
            End Try
        End Sub

    End Class

End Namespace
