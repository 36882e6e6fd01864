Imports TrendViewer3.Net20
Imports Xunit

' CfrmXScale and CfrmYScale on the main form's chart.
Public Class ScaleDialogTests
    Inherits ProgramFixture

    ''' <summary>
    ''' Shows the X scale dialog over the main form's chart, then checks how it reads a date range,
    ''' how it sets a decimal range and how it handles an empty box.
    ''' </summary>
    <Fact>
    Public Sub XScaleDialogShowsAndSetsTheRanges()
        Dim main = ProgramFixture.ShowMain()
        Dim tv = ProgramFixture.Chart(main)
        Dim dialog As New VBTrendViewerTest.CfrmXScale()
        dialog.InitializeDialog(tv)
        dialog.Show(main)
        ' the time scale shows dates
        Dim shown As Date = Date.Parse(ProgramFixture.Find(Of TextBox)(dialog, "txtXCurMin").Text)
        ' The range minimum is a double, so Date.FromOADate turns it into a date, and the test
        ' allows less than one second between that date and the parsed text.
        Assert.True(Math.Abs((Date.FromOADate(tv.GetXScale(0).Range.ActualMin) - shown).TotalSeconds) < 1)
        ' The first scale becomes decimal, and cmdGet then reloads the boxes before plain numbers
        ' are typed in.
        tv.GetXScale(0).Type = enumScaleTypes.tsDecimal
        ProgramFixture.Click(dialog, "cmdGet")
        ProgramFixture.Find(Of CheckBox)(dialog, "chkEnable").Checked = True
        ProgramFixture.Find(Of TextBox)(dialog, "txtXCurMin").Text = "5"
        ProgramFixture.Find(Of TextBox)(dialog, "txtXCurMax").Text = "50"
        ProgramFixture.Click(dialog, "cmdSet")
        Assert.Equal(5.0, tv.GetXScale(0).Range.ActualMin)
        Assert.Equal(50.0, tv.GetXScale(0).Range.ActualMax)
        ' an empty box leaves the range as it is
        ProgramFixture.Find(Of TextBox)(dialog, "txtXCurMin").Text = ""
        ' Setting with an empty minimum box must keep the minimum of 5 from the last set.
        ProgramFixture.Click(dialog, "cmdSet")
        Assert.Equal(5.0, tv.GetXScale(0).Range.ActualMin)
        ProgramFixture.Click(dialog, "cmdCapture")
    End Sub

    <Fact>
    Public Sub YScaleDialogShowsAndSetsTheRanges()
        Dim main = ProgramFixture.ShowMain()
        Dim tv = ProgramFixture.Chart(main)
        Dim dialog As New VBTrendViewerTest.CfrmYScale()
        dialog.InitializeDialog(tv)
        dialog.Show(main)
        ' Index 2 picks the same Y scale that GetYScale(2) reads in the assertions below.
        ProgramFixture.Find(Of ComboBox)(dialog, "cboYScale").SelectedIndex = 2
        ProgramFixture.Find(Of CheckBox)(dialog, "chkEnable").Checked = True
        ProgramFixture.Find(Of TextBox)(dialog, "txtYCurMin").Text = "20"
        ProgramFixture.Find(Of TextBox)(dialog, "txtYCurMax").Text = "40"
        ProgramFixture.Click(dialog, "cmdSet")
        Assert.Equal(20.0, tv.GetYScale(2).Range.ActualMin)
        Assert.Equal(40.0, tv.GetYScale(2).Range.ActualMax)
        ' cmdGet reads the range back into the boxes, so the minimum box shows 20 again.
        ProgramFixture.Click(dialog, "cmdGet")
        Assert.Equal(20.0, CDbl(ProgramFixture.Find(Of TextBox)(dialog, "txtYCurMin").Text))
        ' text that is no number leaves the range as it is
        ProgramFixture.Find(Of TextBox)(dialog, "txtYCurMax").Text = "forty"
        ' "forty" fails to parse, so the maximum stays at 40.
        ProgramFixture.Click(dialog, "cmdSet")
        Assert.Equal(40.0, tv.GetYScale(2).Range.ActualMax)
    End Sub

End Class
