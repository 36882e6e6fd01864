Imports Xunit

' WindowsApplication1 (005): the tag demo, driven through its form as a user would.
Public Class Form1Tests
    Inherits ProgramFixture

    ''' <summary>
    ''' Looks only at the form's direct children. A control nested in a container would not be
    ''' found.
    ''' </summary>
    Private Shared Function Control(form As Form, name As String) As Control
        Return form.Controls(name)
    End Function

    ''' <summary>
    ''' Renders the chart to a bitmap and counts the strongly blue pixels (B over 150, R and G under
    ''' 100). The box is 61 pixels wide around center.X and runs from 2 to 20 pixels below center.Y.
    ''' It is clipped to the chart's bounds.
    ''' </summary>
    Private Shared Function CountBlueAround(tv As TrendViewer3.Net20.TrendViewer, center As Drawing.Point) As Integer
        Dim bmp As New Bitmap(tv.Width, tv.Height)
        tv.DrawToBitmap(bmp, New Rectangle(0, 0, tv.Width, tv.Height))
        Dim count As Integer = 0
        For x As Integer = Math.Max(0, center.X - 30) To Math.Min(tv.Width - 1, center.X + 30)
            For y As Integer = Math.Max(0, center.Y + 2) To Math.Min(tv.Height - 1, center.Y + 20)
                Dim c As Color = bmp.GetPixel(x, y)
                If c.B > 150 AndAlso c.R < 100 AndAlso c.G < 100 Then count += 1
            Next
        Next
        Return count
    End Function

    ''' <summary>
    ''' Each CalculatePoint call fills only the coordinate of its own scale, so the other output is
    ''' thrown away. The result is the pixel for X 3 and Y 3.99.
    ''' </summary>
    Private Shared Function TagPoint(tv As TrendViewer3.Net20.TrendViewer) As Drawing.Point
        Dim sx As Integer, sy As Integer, other As Integer
        tv.GetXScale(0).CalculatePoint(3, sx, other)
        tv.GetYScale(0).CalculatePoint(3.99, other, sy)
        Return New Drawing.Point(sx, sy)
    End Function

    <Fact>
    Public Sub LoadShowsCurveZeroWithTenPoints()
        Using form As New WindowsApplication1.Form1()
            form.Show()
            Dim tv As TrendViewer3.Net20.TrendViewer = Control(form, "TrendViewer1")
            Dim curve = tv.GetCurve(0)
            Assert.Equal(10, curve.Data.GetXDataCount())
            Assert.Equal(Color.Blue.ToArgb(), curve.LineStyle.Color.ToArgb())
            Assert.True(tv.GetYScale(0).Enabled)
            Assert.False(tv.GetYScale(9).Enabled)
            Assert.Equal(10.0, tv.GetXScale(0).Range.ActualMax)
        End Using
    End Sub

    <Fact>
    Public Sub SetTagDrawsTheTagAndClearTagRemovesIt()
        Using form As New WindowsApplication1.Form1()
            form.Show()
            Dim tv As TrendViewer3.Net20.TrendViewer = Control(form, "TrendViewer1")
            ' A render whose bitmap is discarded, made before the scale positions are read by
            ' TagPoint.
            tv.DrawToBitmap(New Bitmap(tv.Width, tv.Height), New Rectangle(0, 0, tv.Width, tv.Height))
            Dim tagAt As Drawing.Point = TagPoint(tv)
            Dim before As Integer = CountBlueAround(tv, tagAt)
            CType(Control(form, "Edit"), TextBox).Text = "TAG"
            CType(Control(form, "SetTagButton"), Button).PerformClick()
            Dim withTag As Integer = CountBlueAround(tv, tagAt)
            ' The tag must add more than 10 blue pixels under the point. The failure message gives
            ' both counts.
            Assert.True(withTag > before + 10, String.Format("tag pixels {0} -> {1}", before, withTag))
            CType(Control(form, "ClearTagButton"), Button).PerformClick()
            ' Clearing the tag must bring back exactly the count from before the tag was set.
            Assert.Equal(before, CountBlueAround(tv, tagAt))
        End Using
    End Sub

    <Fact>
    Public Sub EmptyBoxGivesText()
        Using form As New WindowsApplication1.Form1()
            form.Show()
            ' With the edit box left empty, setting a tag puts "Text" into the box.
            CType(Control(form, "SetTagButton"), Button).PerformClick()
            Assert.Equal("Text", Control(form, "Edit").Text)
        End Using
    End Sub

End Class
