Imports C1.Win.C1FlexGrid
Imports TrendViewer3.Net20
Imports Xunit

' The main form of the test program and the windows it opens itself.
Public Class MainFormTests
    Inherits ProgramFixture

    ' Answers the next modal dialog the program opens: the handler gets the dialog's form.
    Friend Shared Sub AnswerNextDialog(answer As Action(Of Form))
        ' what an earlier dialog left in the queue must not end the next one
        Application.DoEvents()
        ' Forms open now are remembered, so only a form that appears later is answered. A dialog
        ' already showing is skipped.
        Dim open As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        ' The timer ticks on the UI thread every 100 ms, and it keeps ticking inside the modal
        ' dialog's own message loop. That is why the caller must queue the answer before the step
        ' that opens the dialog.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If Not open.Contains(f) AndAlso f.Modal Then
                                           ' Stopped before the answer runs, so each call answers
                                           ' one dialog only.
                                           timer.Stop()
                                           answer(f)
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Depth first, each control before its own children. The open-file dialog's file-name box is
    ''' found this way.
    ''' </summary>
    Private Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Mouse handlers are protected, so they are invoked through reflection. Each call sends a
    ''' single press of the left button at (x, y).
    ''' </summary>
    Private Shared Sub Mouse(tv As TrendViewer, name As String, x As Integer, y As Integer)
        GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tv, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    <Fact>
    Public Sub ResizeMovesTheChartAndTheButtons()
        Dim main = ProgramFixture.ShowMain()
        Dim tv = ProgramFixture.Chart(main)
        main.Size = New Size(900, 600)
        Dim properties = ProgramFixture.Find(Of Button)(main, "cmdProperties")
        ' Resizing to 900 wide leaves the chart 900 − button width − 50 wide and 550 high. With a
        ' 100-pixel button that is 750, and the buttons stand at 750 + 30 = 780.
        Assert.Equal(900 - properties.Width - 50, tv.Width)
        Assert.Equal(550, tv.Height)
        Assert.Equal(tv.Width + 30, properties.Left)
        Assert.Equal(tv.Width + 30, ProgramFixture.Find(Of Button)(main, "cmdTrendPicture").Left)
    End Sub

    <Fact>
    Public Sub PrintTrendPrintsAndLeavesTheChartUnlocked()
        Dim main = ProgramFixture.ShowMain()
        Dim tv = ProgramFixture.Chart(main)
        Dim pages As Integer = 0
        ' Each PostDrawCurves event is counted as a drawn page. Printing must draw the curves at
        ' least once and must not leave LockUpdate set.
        AddHandler tv.PostDrawCurves, Sub(dc, l, t, w, h) pages += 1
        ProgramFixture.Click(main, "cmdPrintTrend")
        Assert.True(pages >= 1)
        Assert.False(tv.LockUpdate)
    End Sub

    <Fact>
    Public Sub TrendPictureBecomesTheBackground()
        Dim main = ProgramFixture.ShowMain()
        Dim tv = ProgramFixture.Chart(main)
        ' An 8×8 magenta bitmap in the temp folder. Any pixel of the loaded picture, here (2, 2),
        ' must come back magenta.
        Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "trend-picture.bmp")
        Using picture As New Bitmap(8, 8)
            Using g = Graphics.FromImage(picture)
                g.Clear(Color.Magenta)
            End Using
            picture.Save(file, Imaging.ImageFormat.Bmp)
        End Using
        AnswerNextDialog(Sub(dialog)
                             ' the file name box of the open dialog, then OK
                             Dim box = AllControls(dialog).OfType(Of ComboBox)().First(Function(c) c.Visible AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                             box.Text = file
                             CType(dialog.AcceptButton, Button).PerformClick()
                         End Sub)
        ProgramFixture.Click(main, "cmdTrendPicture")
        Assert.NotNull(tv.TrendPicture)
        Assert.Equal(Color.Magenta.ToArgb(), tv.TrendPicture.GetPixel(2, 2).ToArgb())
    End Sub

    <Fact>
    Public Sub ScalesShowTheirEmbeddedCursor()
        Dim main = ProgramFixture.ShowMain()
        Dim tv = ProgramFixture.Chart(main)
        Dim x As Integer, y As Integer, other As Integer
        ' Finds the pixel row of Y value 50 and the pixel column where the X scale starts. The
        ' mouse then moves 8 pixels to the left of that start, and the cursor must change from the
        ' default.
        tv.GetYScale(0).CalculatePoint(50, other, y)
        tv.GetXScale(0).CalculatePoint(tv.GetXScale(0).Range.ActualMin, x, other)
        GetType(Control).GetMethod("OnMouseMove", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tv, New Object() {New MouseEventArgs(MouseButtons.None, 0, x - 8, y, 0)})
        Assert.NotSame(Cursors.Default, tv.Cursor)
    End Sub

    <Fact>
    Public Sub RulerWindowListsTheCurvesAndFollowsTheRuler()
        Dim main = ProgramFixture.ShowMain()
        Dim tv = ProgramFixture.Chart(main)
        ' Two points, (0, 0) and (10, 100), on an X scale of 0 to 10. A ruler at X 5 therefore
        ' reads 50 on the line between them.
        tv.GetXScale(0).Type = enumScaleTypes.tsDecimal
        tv.GetXScale(0).Range.ActualMin = 0
        tv.GetXScale(0).Range.ActualMax = 10
        tv.GetCurve(0).Data.AddXData(New Double() {0, 10}, 2)
        tv.GetCurve(0).Data.AddYData(New Double() {0, 100}, New Integer(1) {}, False, 2)
        ProgramFixture.Click(main, "cmdRulerWindow")
        Dim window = Application.OpenForms.OfType(Of VBTrendViewerTest.CfrmRulerWindow)().Last()
        Dim legend = ProgramFixture.Find(Of LegendWnd.ctl_LegendWnd)(window, "Ctl_LegendWnd1")
        ' Column 4 of the legend grid must be hidden. The cells are read from the grid's first
        ' child control, a DataGridView.
        Dim grid = CType(legend.Controls(1), C1FlexGrid)
        Assert.False(grid.Cols(4).Visible)
        tv.Ruler.ViewType = enumRulerStyle.rsVerticalRuler
        Dim x3 As Integer, x5 As Integer, y As Integer, other As Integer
        tv.GetXScale(0).CalculatePoint(3, x3, other)
        tv.GetXScale(0).CalculatePoint(5, x5, other)
        tv.GetYScale(0).CalculatePoint(50, other, y)
        ' The ruler is placed at X 3 and redrawn, so the press that follows lands on it.
        tv.Ruler.SetPosition(x3, y)
        tv.Refresh()
        ' the user drags the ruler from 3 to 5
        Mouse(tv, "OnMouseDown", x3, y)
        Mouse(tv, "OnMouseMove", x5, y)
        Mouse(tv, "OnMouseUp", x5, y)
        Dim cells = CType(grid.Controls(0), DataGridView)
        ' After the drag, row 1 holds the ruler's X value of 5 in column 2 and the curve's Y value
        ' of 50 in column 3.
        Assert.Equal(11, cells.Rows.Count)
        Assert.Equal(5.0, CDbl(cells(2, 1).Value), 0)
        Assert.Equal(50.0, CDbl(cells(3, 1).Value), 0)
    End Sub

End Class
