Imports System.Reflection
Imports C1.Win.C1FlexGrid.Classic
Imports TrendViewer3.Net20
Imports Xunit

' CfrmProperties: the tree of pages and the grid, on the main form's chart.
Public Class PropertiesDialogTests
    Inherits ProgramFixture

    Private Shared Function Open(ByRef tv As TrendViewer) As VBTrendViewerTest.CfrmProperties
        Dim main = ProgramFixture.ShowMain()
        tv = ProgramFixture.Chart(main)
        Dim dialog As New VBTrendViewerTest.CfrmProperties()
        ' Fails the test at once if the dialog cannot bind to the chart.
        Assert.True(dialog.InitializeDialog(tv))
        dialog.Show(main)
        Return dialog
    End Function

    Private Shared Function Grid(dialog As Form) As C1FlexGridClassic
        Return ProgramFixture.Find(Of C1FlexGridClassic)(dialog, "C1FlexGridCtrl")
    End Function

    ''' <summary>
    ''' Depth first, with FullPath joining node texts by the tree's path separator. Paths are
    ''' written with "\" to match it. Returns Nothing when there is no match.
    ''' </summary>
    Private Shared Function FindNode(nodes As TreeNodeCollection, path As String) As TreeNode
        For Each node As TreeNode In nodes
            If node.FullPath = path Then Return node
            Dim found = FindNode(node.Nodes, path)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' clicks on the tree as a user makes them: each collapsed folder on the way, then the node
    Friend Shared Sub ClickNode(dialog As Form, path As String)
        Dim tree = ProgramFixture.Find(Of TreeView)(dialog, "TreeViewCtrl")
        Dim node = FindNode(tree.Nodes, path)
        Assert.NotNull(node)
        Dim folders As New List(Of TreeNode)
        Dim parent = node.Parent
        While parent IsNot Nothing
            ' Insert(0) puts the outermost collapsed folder first, so each folder is opened before
            ' the click on its child. OnNodeMouseClick is protected and is invoked through
            ' reflection.
            If Not parent.IsExpanded Then folders.Insert(0, parent)
            parent = parent.Parent
        End While
        folders.Add(node)
        For Each clicked In folders
            GetType(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(tree, New Object() {New TreeNodeMouseClickEventArgs(clicked, MouseButtons.Left, 1, 0, 0)})
        Next
    End Sub

    ''' <summary>
    ''' Returns the first row after the header whose name column matches, or -1 if no row does.
    ''' </summary>
    Private Shared Function RowOf(grid As C1FlexGridClassic, name As String) As Integer
        For row As Integer = 1 To grid.Rows - 1
            If grid.TextMatrix(row, 1) = name Then Return row
        Next
        Return -1
    End Function

    <Fact>
    Public Sub GeneralPageShowsAndAppliesTheChartSettings()
        Dim tv As TrendViewer = Nothing
        Dim dialog = Open(tv)
        Dim g = Grid(dialog)
        ' The Enabled row shows the chart's Interactive setting, and Apply writes it back.
        Dim row = RowOf(g, "Enabled")
        Assert.Equal("True", g.TextMatrix(row, 2))
        g.TextMatrix(row, 2) = "False"
        ProgramFixture.Click(dialog, "cmdApply")
        Assert.False(tv.Interactive)
        g.TextMatrix(row, 2) = "True"
        ' Refresh reloads the page from the chart and throws away the typed "True", so the row
        ' shows "False" again.
        ProgramFixture.Click(dialog, "cmdRefresh")
        Assert.Equal("False", g.TextMatrix(RowOf(g, "Enabled"), 2))
        row = RowOf(g, "TrendBackColor")
        ' Alpha 255, red 255, green 255, blue 0 is opaque yellow. OK applies it to the chart.
        g.TextMatrix(row, 2) = "ARGB (255,255,255,0)"
        ProgramFixture.Click(dialog, "cmdOk")
        Assert.Equal(Color.Yellow.ToArgb(), tv.TrendBackColor.ToArgb())
    End Sub

    <Fact>
    Public Sub EachPageLoadsFromTheTree()
        Dim tv As TrendViewer = Nothing
        Dim dialog = Open(tv)
        For Each path In {"Configuration Properties\Ruler", "Configuration Properties\Scales\General",
                          "Configuration Properties\Scales\XScales\XScale1", "Configuration Properties\Scales\YScales\YScale3",
                          "Configuration Properties\Curves\General", "Configuration Properties\Curves\Curve\Curve2"}
            ClickNode(dialog, path)
            ' Each page fills the grid with more than the header and one group row.
            Assert.True(Grid(dialog).Rows > 3, path)
        Next
        Dim g = Grid(dialog)
        Dim row = RowOf(g, "Visible")
        ' The edit on the Curve2 page is not applied with a button. Moving to another node writes
        ' it to curve index 1.
        g.TextMatrix(row, 2) = "False"
        ClickNode(dialog, "Configuration Properties\General")
        Assert.False(tv.GetCurve(1).Visible)
    End Sub

    <Fact>
    Public Sub ScaleAndCurvePagesWriteToTheChart()
        Dim tv As TrendViewer = Nothing
        Dim dialog = Open(tv)
        ' YScale2 is Y scale index 1 on the chart.
        ClickNode(dialog, "Configuration Properties\Scales\YScales\YScale2")
        Dim g = Grid(dialog)
        g.TextMatrix(RowOf(g, "Enabled"), 2) = "False"
        ProgramFixture.Click(dialog, "cmdApply")
        Assert.False(tv.GetYScale(1).Enabled)
        ClickNode(dialog, "Configuration Properties\Scales\General")
        g.TextMatrix(RowOf(g, "Fixed Font"), 2) = "True"
        ProgramFixture.Click(dialog, "cmdApply")
        Assert.True(tv.FixedFont)
    End Sub

    <Fact>
    Public Sub CellButtonsOpenTheColourAndFontDialogs()
        Dim tv As TrendViewer = Nothing
        Dim dialog = Open(tv)
        Dim g = Grid(dialog)
        Dim cells = CType(g.Controls(0), DataGridView)
        Dim opened As New List(Of String)
        For Each name In {"BackColor", "Name"}
            If name = "Name" Then ClickNode(dialog, "Configuration Properties\Scales\General")
            Dim row = RowOf(g, name)
            ' Queued before BeginEdit, because starting the edit opens the modal dialog and
            ' blocks. The handler records the dialog's type and accepts it.
            MainFormTests.AnswerNextDialog(Sub(shown)
                                               opened.Add(shown.GetType().Name)
                                               CType(shown.AcceptButton, Button).PerformClick()
                                           End Sub)
            ' The DataGridView indexer takes the column first, so (2, row) is the value cell of
            ' that row.
            cells.CurrentCell = cells(2, row)
            cells.BeginEdit(True)
        Next
        Assert.Equal(2, opened.Count)
        ' One dialog opened for the colour row and one for the font row. Accepting the font dialog
        ' unchanged writes the chart's font name into the Name row.
        Assert.Equal(tv.Font.Name, g.TextMatrix(RowOf(g, "Name"), 2))
    End Sub

    <Fact>
    Public Sub CurveCountChangeRebuildsTheTree()
        Dim tv As TrendViewer = Nothing
        Dim dialog = Open(tv)
        ClickNode(dialog, "Configuration Properties\Curves\General")
        Dim g = Grid(dialog)
        ' Applying 4 curves rebuilds the Curve folder with exactly 4 nodes. Cancel afterwards does
        ' not undo what Apply already wrote to the chart.
        g.TextMatrix(RowOf(g, "Number of Curves"), 2) = "4"
        ProgramFixture.Click(dialog, "cmdApply")
        Assert.Equal(4, tv.Curves)
        Dim tree = ProgramFixture.Find(Of TreeView)(dialog, "TreeViewCtrl")
        Assert.NotNull(FindNode(tree.Nodes, "Configuration Properties\Curves\Curve\Curve4"))
        Assert.Null(FindNode(tree.Nodes, "Configuration Properties\Curves\Curve\Curve5"))
        ProgramFixture.Click(dialog, "cmdCancel")
        Assert.Equal(4, tv.Curves)
    End Sub

End Class
