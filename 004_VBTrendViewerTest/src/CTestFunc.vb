' Fills caller-supplied Object arrays with test curves for a trend viewer: linear, exponential,
' stepped, sine, cosine, summed and random series, plus a routine that enables and positions 36 Y
' scales. Each filler writes exactly count entries starting at index 0, so the array must hold at
' least count elements. The sine and cosine helpers map degrees onto a band of roughly 0 to 100,
' and TimeToDegree turns a clock time into a degree for them. Option Strict Off allows the
' implicit conversions used here, such as the Double from Int stored into an Integer.
Option Strict Off
Option Explicit On
Public Class CTestFunc

    ''' <summary>
    ''' Rnd is in [0,1), so the result is in [Min, Max+1); for Min 0 and Max 1 it is [0,2), which
    ''' Int truncates to 0 or 1.
    ''' </summary>
    Private Function GetRandomNum(ByVal Min As Double, ByVal Max As Double) As Double
        GetRandomNum = CDbl(Rnd() * (Max - Min + 1) + Min)
    End Function

    ''' <summary>
    ''' Minutes and seconds become total seconds folded into 0..359, e.g. 5 min 30 s gives 330 and 6
    ''' min 0 s gives 0; the hour is ignored.
    ''' </summary>
    Public Function TimeToDegree(ByVal dateTime As DateTime) As Double
        Dim minute As Integer = dateTime.Minute
        Dim second As Integer = dateTime.Second
        Return (minute * 60 + second) Mod 360
    End Function

    ''' <summary>
    ''' Degrees are converted to radians with 3.14, and the result is shifted and scaled into about
    ''' 0..100; 90 degrees gives roughly 100.
    ''' </summary>
    Public Function Sinus(ByVal degree As Double) As Double
        Return (Math.Sin((degree / 180) * 3.14)) * 50 + 50
    End Function

    Public Function Cosinus(ByVal degree As Double) As Double
        Return (Math.Cos((degree / 180) * 3.14)) * 50 + 50
    End Function

    Public Function Binary() As Integer
        Return Int(GetRandomNum(0, 1))
    End Function


    ''' <summary>
    ''' Each value is taken after adding the step, so the first entry is start plus one step, not
    ''' start itself.
    ''' </summary>
    Public Sub Linear(ByVal values() As Object, ByVal vType As Integer, ByVal start As Double, ByVal count As Long)
        'step through each data point
        Dim xstart As Double
        xstart = start
        Dim i As Long
        'by adding a value as the step
        Dim stepval As Decimal
        If vType = 3 Then
            stepval = 0.0000115740740740741D
        Else
            stepval = 1
        End If
        Dim X As Double
        X = 0
        For i = 0 To count - 1
            xstart += stepval
            values(i) = xstart
        Next

    End Sub
    ''' <summary>
    ''' Entry i is 1000 raised to (i+1)/count, so the last entry is always 1000; with count 3 the
    ''' values are 10, 100 and 1000.
    ''' </summary>
    Public Sub Exponential(ByVal values() As Object, ByVal count As Long)
        'step through each data point
        Dim i As Long
        'by adding a value as the step
        Dim stepval As Double
        stepval = Math.Log(1000) / count
        For i = 0 To count - 1
            values(i) = Math.Exp(stepval * (i + 1))
        Next
    End Sub
    Public Sub NonLinear(ByVal values() As Object, ByVal vType As Integer, ByVal start As Double, ByVal count As Long)
        'step through each data point
        Dim xstart As Double
        xstart = start
        Dim i As Long
        Dim stepval As Double
        If vType = 3 Then
            Dim tSpan As New TimeSpan(1000000)
            stepval = 0.000011574074074074073
        Else
            stepval = 1
        End If
        For i = 0 To count - 1
            xstart += stepval
            values(i) = xstart
            ' count / 2 is a Double, so the step back happens only for an even count. With count
            ' 10, start 0 and step 1, the series is 1..6, then 6, 7, 8, 9.
            If i = count / 2 Then
                xstart -= count / 10 * stepval
            End If
        Next

    End Sub
    ''' <summary>
    ''' The running value is passed on as degrees, so stepVal is a step in degrees.
    ''' </summary>
    Public Sub SinusV(ByVal values() As Object, ByVal start As Double, ByVal stepVal As Double, ByVal count As Long)
        Dim xstart As Double
        xstart = start
        Dim i As Long
        For i = 0 To count - 1
            values(i) = Me.Sinus(xstart)
            xstart += stepVal
        Next
    End Sub

    Public Sub CosinusV(ByVal values() As Object, ByVal start As Double, ByVal stepVal As Double, ByVal count As Long)
        Dim xstart As Double
        xstart = start
        Dim i As Long
        For i = 0 To count - 1
            values(i) = Me.Cosinus(xstart)
            xstart += stepVal
        Next
    End Sub
    Public Sub SinusCosinusV(ByVal values() As Object, ByVal start As Double, ByVal stepVal As Double, ByVal count As Long)
        Dim xstart As Double
        xstart = start
        Dim i As Long
        For i = 0 To count - 1
            ' The sum of the two curves lies in roughly 0..200.
            values(i) = Me.Cosinus(xstart) + Me.Sinus(xstart)
            xstart += stepVal
        Next
    End Sub

    ''' <summary>
    ''' Randomize reseeds from the system timer on every call.
    ''' </summary>
    Public Sub RandomCurve(ByVal values() As Object, ByVal start As Double, ByVal stepVal As Double, ByVal count As Long, ByVal minY As Double, ByVal maxY As Double)
        ' Initialize the random-number generator.
        Randomize()

        Dim xstart As Double
        xstart = start
        Dim i As Long
        For i = 0 To count - 1
            ' Passing maxY - 1 cancels the +1 inside GetRandomNum, so values fall in [minY, maxY).
            values(i) = Me.GetRandomNum(minY, maxY - 1)
            xstart += stepVal
        Next
    End Sub

    Public Sub RandomBinaryCurve(ByVal values() As Object, ByVal start As Double, ByVal stepVal As Double, ByVal count As Long)
        ' Initialize the random-number generator.
        Randomize()

        Dim xstart As Double
        xstart = start
        Dim i As Long
        For i = 0 To count - 1
            values(i) = Int(Me.GetRandomNum(0, 1))
            xstart += stepVal
        Next
    End Sub

    Public Sub YScalePositionTest(ByVal trend As TrendViewer3.Net20.TrendViewer)
        Dim i
        Dim scale, scale2, scale3 As TrendViewer3.Net20.CTVYScale
        Dim position, position2, position3 As TrendViewer3.Net20.CTVPosition
        With trend
            ' Three groups of twelve scales (0-11, 12-23, 24-35) are enabled, shown and given
            ' positions with third argument 0, 1 and 2.
            For i = 0 To 11
                scale = .GetYScale(i)
                scale2 = .GetYScale(i + 12)
                scale3 = .GetYScale(i + 24)

                position = scale.Position
                position2 = scale2.Position
                position3 = scale3.Position
                scale.Enabled = True
                scale2.Enabled = True
                scale3.Enabled = True
                scale.Visible = True
                scale2.Visible = True
                scale3.Visible = True
                position.SetPosition(2, i, 0, 25)
                position2.SetPosition(2, i, 1, 50)
                position3.SetPosition(2, i, 2, 25)
            Next
            ' The second pass sets positions again for scales 0-23 only, so they end with 45 and
            ' 10, while scales 24-35 keep 25.
            For i = 0 To 11
                scale = .GetYScale(i)
                scale2 = .GetYScale(i + 12)

                position = scale.Position
                position2 = scale2.Position

                position.SetPosition(2, i, 0, 45)
                position2.SetPosition(2, i, 1, 10)
            Next
        End With
    End Sub


End Class
