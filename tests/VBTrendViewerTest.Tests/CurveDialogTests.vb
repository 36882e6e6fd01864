Imports TrendViewer3.Net20
Imports Xunit

' CfrmCurve and CfrmLineState on the main form's chart.
Public Class CurveDialogTests
    Inherits ProgramFixture

    ''' <summary>
    ''' The tests edit the dialog's boxes and press its buttons, then read the result back from the
    ''' chart the dialog was bound to, which comes back through tv.
    ''' </summary>
    Private Shared Function OpenCurveDialog(ByRef tv As TrendViewer) As VBTrendViewerTest.CfrmCurve
        Dim main = ProgramFixture.ShowMain()
        tv = ProgramFixture.Chart(main)
        Dim dialog As New VBTrendViewerTest.CfrmCurve()
        dialog.InitializeDialog(tv)
        dialog.Show(main)
        Return dialog
    End Function

    Private Shared Function Box(dialog As Form, name As String) As TextBox
        Return ProgramFixture.Find(Of TextBox)(dialog, name)
    End Function

    <Fact>
    Public Sub AddReplaceAndDeleteData()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        ' Adds 50 points to curve 0 and then replaces 5 of them from index 10. The count stays at
        ' 50, so a replace overwrites in place and does not append.
        Box(dialog, "txtCount").Text = "50"
        ProgramFixture.Click(dialog, "cmdAddData")
        Assert.Equal(50, tv.GetCurve(0).Data.GetXDataCount())
        Box(dialog, "txtStart").Text = "10"
        Box(dialog, "txtCount").Text = "5"
        ProgramFixture.Click(dialog, "cmdRplData")
        Assert.Equal(50, tv.GetCurve(0).Data.GetXDataCount())
        ProgramFixture.Click(dialog, "cmdDeleteCurve")
        Assert.Equal(0, tv.GetCurve(0).Data.GetXDataCount())
        ' After the curve's data is deleted, the X count box shows -1 rather than 0.
        Assert.Equal("-1", Box(dialog, "txtXCount").Text)
    End Sub

    <Fact>
    Public Sub EachTestFunctionAddsData()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        Dim functions = ProgramFixture.Find(Of ComboBox)(dialog, "cboTestFunc")
        Box(dialog, "txtCount").Text = "20"
        ' Each function in the combo adds 20 points, so the total is 20 × the number of items.
        ' Text that is not a number adds nothing, and the total stays the same.
        For i As Integer = 0 To functions.Items.Count - 1
            functions.SelectedIndex = i
            ProgramFixture.Click(dialog, "cmdAddData")
        Next
        Assert.Equal(20 * functions.Items.Count, tv.GetCurve(0).Data.GetYDataCount())
        Box(dialog, "txtCount").Text = "not a number"
        ProgramFixture.Click(dialog, "cmdAddData")
        Assert.Equal(20 * functions.Items.Count, tv.GetCurve(0).Data.GetYDataCount())
        ' random values stay inside the Y scale's range
        Dim range = tv.GetCurve(0).YScale.Range
        range.ActualMin = 0.2
        range.ActualMax = 0.8
        range.Min = 0
        range.Max = 1
        functions.SelectedIndex = 4
        Box(dialog, "txtCount").Text = "20"
        ProgramFixture.Click(dialog, "cmdAddData")
        Dim ys() As Double = Nothing, states() As Integer = Nothing
        ' Reads back only the 20 values just appended. They start at index 20 × item count, where
        ' the earlier runs ended.
        tv.GetCurve(0).Data.GetYData(20 * functions.Items.Count, ys, states, False, 20, False)
        Assert.InRange(ys.Max(), range.Min, range.Max)
        Assert.InRange(ys.Min(), range.Min, range.Max)
    End Sub

    <Fact>
    Public Sub MaxDataSetsAndSymbolStep()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        Dim data = tv.GetCurve(0).Data
        ' On a fresh curve the first click sets a nonzero limit rather than clearing one. Increase
        ' and decrease step it by 32, and the max-count box shows the result. A second click sets
        ' 0, meaning unlimited, and disables the increase button.
        ProgramFixture.Click(dialog, "cmdUnlimited")
        Dim limit As Integer = data.MaxDataSets
        Assert.NotEqual(0, limit)
        ProgramFixture.Click(dialog, "cmdIncrease")
        Assert.Equal(limit + 32, data.MaxDataSets)
        ProgramFixture.Click(dialog, "cmdDecrease")
        Assert.Equal(limit, data.MaxDataSets)
        Assert.Equal(CStr(limit), Box(dialog, "txtMaxCount").Text)
        ProgramFixture.Click(dialog, "cmdUnlimited")
        Assert.Equal(0, data.MaxDataSets)
        Assert.False(ProgramFixture.Find(Of Button)(dialog, "cmdIncrease").Enabled)

        ' The symbol step is applied as soon as it is typed. Text that is not a number is undone,
        ' and the box goes back to the last valid value.
        Box(dialog, "txtSymbolStep").Text = "3"
        Assert.Equal(3, tv.GetCurve(0).SymbolStep)
        Box(dialog, "txtSymbolStep").Text = "x"
        Assert.Equal("3", Box(dialog, "txtSymbolStep").Text)
    End Sub

    <Fact>
    Public Sub LimitedCurveKeepsItsNewestPoints()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        Dim data = tv.GetCurve(0).Data
        ' With 600 points and a limit of 256, the 600 − 256 = 344 oldest are dropped. The kept
        ' points therefore run from all(344) to all(599).
        Box(dialog, "txtCount").Text = "600"
        ProgramFixture.Click(dialog, "cmdAddData")
        Dim all(599) As Double
        data.GetXData(0, all, 600, False)
        ProgramFixture.Click(dialog, "cmdUnlimited")
        Dim kept(255) As Double
        Assert.Equal(256, data.GetXData(0, kept, 256, False))
        Assert.Equal(all(344), kept(0))
        Assert.Equal(all(599), kept(255))
    End Sub

    <Fact>
    Public Sub FindPlacesTheRuler()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        ' Y equals 5 at indexes 1 and 3, where X is 2 and 4. With an epsilon of 0.1 those are the
        ' only matches, and the X range 0 to 6 keeps every point on the chart.
        Dim xs As Double() = {1, 2, 3, 4, 5}
        Dim ys As Double() = {7, 5, 7, 5, 7}
        tv.GetXScale(0).Type = enumScaleTypes.tsDecimal
        tv.GetXScale(0).Range.ActualMin = 0
        tv.GetXScale(0).Range.ActualMax = 6
        tv.GetCurve(0).Data.AddXData(xs, 5)
        tv.GetCurve(0).Data.AddYData(ys, New Integer(4) {}, False, 5)
        Box(dialog, "txtFindValue").Text = "5"
        Box(dialog, "txtEpsilon").Text = "0.1"
        ProgramFixture.Find(Of CheckBox)(dialog, "chkTrdRuler").Checked = True
        ProgramFixture.Find(Of CheckBox)(dialog, "chkByValue").Checked = True
        tv.Ruler.ViewType = enumRulerStyle.rsVerticalRuler
        ProgramFixture.Click(dialog, "cmdFindFirst")
        Assert.Equal("1", Box(dialog, "txtPos").Text)
        Dim inRange As Boolean
        ' The vertical ruler is moved onto the found point's X value.
        Assert.Equal(2.0, tv.Ruler.GetScValue(tv.GetXScale(0), inRange, 0))
        ProgramFixture.Find(Of CheckBox)(dialog, "chkByValue").Checked = False
        ' With by-value unchecked, find next still reaches index 3, and the ruler moves to X 4 to
        ' one decimal place. A further find next has no match left and leaves the position at 3.
        ProgramFixture.Click(dialog, "cmdFindNext")
        Assert.Equal("3", Box(dialog, "txtPos").Text)
        Assert.Equal(4.0, tv.Ruler.GetScValue(tv.GetXScale(0), inRange, 0), 1)
        ProgramFixture.Click(dialog, "cmdFindNext")
        Assert.Equal("3", Box(dialog, "txtPos").Text)
    End Sub

    <Fact>
    Public Sub StateIsStampedOnAddedData()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        ' Checking the box enables the state field. Each added point is then stamped with the
        ' state typed there.
        ProgramFixture.Find(Of CheckBox)(dialog, "chkState").Checked = True
        Assert.True(Box(dialog, "txtState").Enabled)
        Box(dialog, "txtState").Text = "2"
        Box(dialog, "txtCount").Text = "5"
        ProgramFixture.Click(dialog, "cmdAddData")
        Assert.Equal(2, tv.GetCurve(0).Data.State)
        Box(dialog, "txtState").Text = "3"
        ' Once the box is unchecked, a new state typed earlier is not used. Five more points make
        ' 10, and the curve's state stays 2.
        ProgramFixture.Find(Of CheckBox)(dialog, "chkState").Checked = False
        Assert.False(Box(dialog, "txtState").Enabled)
        ' unchecked, added data carries no state
        ProgramFixture.Click(dialog, "cmdAddData")
        Assert.Equal(10, tv.GetCurve(0).Data.GetYDataCount())
        Assert.Equal(2, tv.GetCurve(0).Data.State)
    End Sub

    <Fact>
    Public Sub PriorityAndMoveableStayAtTheDemoLevel()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        ' Picks the second curve as the partner. After the exchange, the test expects curve 0 to
        ' keep its priority.
        ProgramFixture.Find(Of ComboBox)(dialog, "cboCurve2").SelectedIndex = 1
        Dim before = tv.GetCurve(0).Priority
        ProgramFixture.Click(dialog, "cmdExchangePriority")
        Assert.Equal(before, tv.GetCurve(0).Priority)
    End Sub

    <Fact>
    Public Sub LineStatesSetTheStateStyle()
        Dim tv As TrendViewer = Nothing
        Dim dialog = OpenCurveDialog(tv)
        Dim states As New VBTrendViewerTest.CfrmLineState()
        ' Opens the line-state dialog for curve 0, owned by the curve dialog.
        states.InitializeDialog(tv, 0)
        states.Show(dialog)
        ' a colour dialog that is cancelled leaves the style's colour
        Dim label = ProgramFixture.Find(Of Label)(states, "lblColor")
        label.BackColor = Color.Red
        ' The answer must be queued before the click, because the colour dialog is modal and
        ' blocks. OnClick is protected, so it is invoked through reflection.
        MainFormTests.AnswerNextDialog(Sub(shown) CType(shown.CancelButton, Button).PerformClick())
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(label, New Object() {EventArgs.Empty})
        ProgramFixture.Find(Of TextBox)(states, "txtWidth").Text = "4"
        ' Writes the width and the label's colour to the state style at the index selected in
        ' cboIndex.
        ProgramFixture.Click(states, "cmdSetState")
        Dim index = ProgramFixture.Find(Of ComboBox)(states, "cboIndex").SelectedIndex
        Assert.Equal(4, tv.GetCurve(0).GetStateStyle(index).LineStyle.Width)
        Assert.Equal(Color.Red.ToArgb(), tv.GetCurve(0).GetStateStyle(index).LineStyle.Color.ToArgb())
    End Sub

End Class
