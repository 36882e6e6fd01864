''' <summary>
''' Shows a sine-shaped curve in a trend viewer control and draws text labels over it from the
''' control's paint events. On load, the form sets both scales to 0–10, turns off the extra Y scales
''' and gives the first curve ten points. The Set Tag and Clear Tag buttons change the shared
''' DisplayTag flag and force a repaint. On that repaint, PreDrawCurves reads DisplayTag and, when
''' it is set, draws the edit box text under the fixed data point (3, 3.99). PreDrawCurve labels the
''' sixth point of the curve being drawn with "Test"; both handlers get pixel positions from a
''' scale's CalculatePoint, which returns the horizontal pixel in its second argument and the
''' vertical pixel in its third.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

    'Declare the API functions we will be using.
    Private SetTag As Boolean
    Private DisplayTag As Boolean
    Private CurvePoint As dPoint
    Private LastPoint, ScreenPoint As Point
    Private Errors As Long

    Public Declare Function GetDC Lib "user32" (ByVal hwnd As Integer) As Integer
    Public Declare Function ReleaseDC Lib "user32" (ByVal hwnd As Integer, ByVal hdc As Integer) As Integer
    Public Declare Function LineTo Lib "gdi32" Alias "LineTo" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer) As Integer
    Public Declare Function TextOut Lib "gdi32" Alias "TextOutA" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByVal lpString As String, ByVal nCount As Integer) As Integer
    Public Declare Function MoveToEx Lib "gdi32" (ByVal hdc As Integer, ByVal x As Integer, ByVal y As Integer, ByRef lpPoint As PointAPI) As Integer


    Private Structure Point
        Dim x As Long
        Dim y As Long
    End Structure

    Public Structure PointAPI
        Dim x As Integer
        Dim y As Integer
    End Structure

    Private Structure dPoint
        Dim x As Double
        Dim y As Double
    End Structure

    <STAThread()> _
    Public Shared Sub Main()
        ' Runs the project's default Form1 instance rather than a newly constructed form.
        Application.Run(My.Forms.Form1)
    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub ClearTagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearTagButton.Click
        'Remove the tag.
        DisplayTag = False
        LastPoint.x = -1
        LastPoint.y = -1
        TrendViewer1.Refresh()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Now initialize the scale for the viewing window.

        LastPoint.x = -1
        LastPoint.y = -1
        Errors = 0

        With TrendViewer1.GetXScale(0)
            .Type = TrendViewer3.Net20.enumScaleTypes.tsDecimal
            With .Range
                .ActualMin = 0
                .ActualMax = 10
            End With
        End With

        With TrendViewer1.GetYScale(0)
            With .Range
                .ActualMin = 0
                .ActualMax = 10
            End With
            .ForeColor = Color.Blue
        End With

        'One array of x-axis values and one array of curve data values.

        Dim xValues As Double() = New Double(10) {}
        Dim yValues As Double() = New Double(10) {}
        ' The flags stay all zero; they are passed with the Y values and never set here.
        Dim yFlags As Integer() = New Integer(10) {}

        Dim curve As TrendViewer3.Net20.CTVCurve = TrendViewer1.GetCurve(0)

        With curve.Data

            'Set the parameters for the curve.
            With curve.LineStyle
                .Color = System.Drawing.Color.Blue
            End With

            curve.SymbolStep = 1

            Dim iData As Integer
            For iData = 0 To 9
                xValues(iData) = iData
                ' Because 3.15 is close to pi, the sine stays near zero and every value lands
                ' inside the 0–10 range: index 1 gives about 4.66, and index 9 gives about 1.96.
                yValues(iData) = (Math.Sin((iData * 3.15)) * 40 + 5)

                ' Each pass from index 1 to 9 disables the Y scale with that index, which leaves
                ' only scale 0 enabled.
                If iData <> 0 Then
                    With TrendViewer1.GetYScale(iData)
                        .Enabled = False
                    End With
                End If
            Next

            .AddXData(xValues, 10)
            .AddYData(yValues, yFlags, False, 10)
        End With

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        End
    End Sub

    Private Sub SetTagButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetTagButton.Click
        ' An empty box falls back to "Text", so a set tag always has something to draw.
        If Edit.Text = "" Then
            Edit.Text = "Text"
        End If

        LastPoint.x = -1
        LastPoint.y = -1

        SetTag = True
        DisplayTag = True

        ' Refresh repaints the control, which raises PreDrawCurves with DisplayTag now true.
        TrendViewer1.Refresh()

    End Sub

    Private Sub TrendViewer1_PreDrawCurves(ByVal trendDC As LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics, ByVal drawLeft As Integer, ByVal drawTop As Integer, ByVal drawWidth As Integer, ByVal drawHeight As Integer) Handles TrendViewer1.PreDrawCurves

        'This is a test function to show how to draw in the trendviewer with the
        'MFC DC.

        Dim x, y
        Dim screenPt As Point

        Try

            'Draw a tag on the graph.

            'set the curve point value.
            Dim xScale As TrendViewer3.Net20.CTVXScale
            xScale = TrendViewer1.GetXScale(0)
            CurvePoint.x = 3
            ' The pixel for x = 3 comes back in the second argument, here the variable y, which is
            ' why screenPt.x is taken from y.
            xScale.CalculatePoint(CurvePoint.x, y, x)
            screenPt.x = y

            'Find the screen point for this data point.
            With TrendViewer1.GetYScale(0)
                ' These untyped variables are reset before reuse so that the Y scale call fills
                ' them fresh.
                x = Nothing
                y = Nothing
                CurvePoint.y = 3.99
                .CalculatePoint(CurvePoint.y, x, y)
                screenPt.y = y
            End With

            If DisplayTag Then

                Dim origin As Drawing.Point
                Dim textSize As Drawing.SizeF

                Dim tagFont As Drawing.Font = TrendViewer1.Font

                textSize = trendDC.MeasureString(Edit.Text, tagFont)

                ' Subtracting half the measured width centres the text on the point's horizontal
                ' pixel, and the 3 added to Y offsets it vertically by 3 pixels.
                origin.X = CInt(screenPt.x - textSize.Width / 2)
                origin.Y = CInt(screenPt.y + 3)

                trendDC.DrawString(Edit.Text, tagFont, Drawing.Brushes.Blue, origin)

            End If

        Catch ex As Exception
            ' A failure while drawing is only written to debug output, so the control still paints
            ' its curves.
            System.Diagnostics.Debug.WriteLine(ex.ToString())
        End Try


    End Sub

    Private Sub TrendViewer1_PreDrawCurve(ByVal trendDC As LANTAVIA.Libraries.TrendLib.MfcLib.CTrendGraphics, ByVal pCurve As Object, ByVal drawLeft As Integer, ByVal drawTop As Integer, ByVal drawWidth As Integer, ByVal drawHeight As Integer) Handles TrendViewer1.PreDrawCurve
        'This test function will draw a string so that it always shows up on
        'the top of the curve, in this example.
        Dim myCurve As TrendViewer3.Net20.CTVCurve = pCurve

        With myCurve.Data
            Dim xx As Double() = Nothing
            ' Both calls copy the curve's full data into new arrays, using the stored point
            ' counts.
            .GetXData(0, xx, .GetXDataCount(), False)

            Dim yy As Double() = Nothing
            Dim ff As Integer() = Nothing
            .GetYData(0, yy, ff, False, .GetYDataCount(), False)

            Dim screenX As Integer
            Dim otherCoord As Integer
            Dim screenY As Integer

            'Find the screen location of the curve point
            myCurve.XScale.CalculatePoint(xx(5), screenX, otherCoord)
            myCurve.YScale.CalculatePoint(yy(5), otherCoord, screenY)

            Dim origin As Drawing.Point
            Dim textSize As Drawing.SizeF
            Dim myText As String = "Test"
            Dim textFont As Drawing.Font = TrendViewer1.Font

            textSize = trendDC.MeasureString(myText, textFont)

            origin.X = CInt(screenX - textSize.Width / 2)
            ' The label uses the same centring and 3-pixel vertical offset as the tag.
            origin.Y = screenY + 3

            trendDC.DrawString(myText, textFont, Drawing.Brushes.Blue, origin)

        End With

    End Sub

End Class
