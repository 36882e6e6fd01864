''' <summary>
''' A dialog that shows and edits the ranges of one Y scale of a trend viewer: the data range, the
''' current (actual) range and the Min/Max range. InitializeDialog must run first to store the
''' viewer, and the range readers exit early while it is still Nothing. Changing the selected scale,
''' clicking Get and clicking Capture all call Trigger, which refills six text boxes from the
''' selected scale's Range. Set parses four of those boxes and writes them back to the same Range.
''' </summary>
Public Class CfrmYScale
    ''' <summary>
    ''' Stays Nothing until InitializeDialog assigns it.
    ''' </summary>
    Private m_Trend As TrendViewer3.Net20.TrendViewer = Nothing


    Private Sub GetCurRange()
        If m_Trend Is Nothing Then Exit Sub
        Dim nID As Integer = Me.cboYScale.SelectedIndex

        Dim helper As New CTVHelper()
        ' Each of the three readers uses this GetFormat(0) string, so all six boxes share one
        ' number format.
        Dim strFormat As String = helper.GetFormat(0)

        Dim YScale As TrendViewer3.Net20.CTVYScale = m_Trend.GetYScale(nID)
        Dim YMin As Double = 0
        Dim YMax As Double = 0
        Dim Range As TrendViewer3.Net20.CTVRange = YScale.Range
        ' The actual values go to the current-range boxes, and only chkEnable makes those boxes
        ' editable.
        YMin = Range.ActualMin
        YMax = Range.ActualMax
        Me.txtYCurMin.Text = Format(YMin, strFormat)
        Me.txtYCurMax.Text = Format(YMax, strFormat)

    End Sub


    Private Sub GetDataRange()
        If m_Trend Is Nothing Then Exit Sub

        Dim nID As Integer = Me.cboYScale.SelectedIndex

        Dim helper As New CTVHelper()
        Dim strFormat As String = helper.GetFormat(0)
        Dim YScale As TrendViewer3.Net20.CTVYScale = m_Trend.GetYScale(nID)
        Dim YMin As Double = 0
        Dim YMax As Double = 0
        Dim Range As TrendViewer3.Net20.CTVRange = YScale.Range
        ' DataMin and DataMax are only displayed here, because cmdSet never writes them back.
        YMin = Range.DataMin
        YMax = Range.DataMax
        Me.txtYDataMin.Text = Format(YMin, strFormat)
        Me.txtYDataMax.Text = Format(YMax, strFormat)

    End Sub


    Private Sub GetRange()
        If m_Trend Is Nothing Then Exit Sub

        Dim nID As Integer = Me.cboYScale.SelectedIndex


        Dim helper As New CTVHelper()
        Dim strFormat As String = helper.GetFormat(0)
        Dim YScale As TrendViewer3.Net20.CTVYScale = m_Trend.GetYScale(nID)
        Dim YMin As Double = 0
        Dim YMax As Double = 0

        Dim Range As TrendViewer3.Net20.CTVRange = YScale.Range
        YMin = Range.Min
        YMax = Range.Max
        Me.txtYMin.Text = Format(YMin, strFormat)
        Me.txtYMax.Text = Format(YMax, strFormat)

    End Sub


    Private Sub UpdateDlg()
        If m_Trend Is Nothing Then Exit Sub


    End Sub


    Public Sub InitializeDialog(ByVal tv As TrendViewer3.Net20.TrendViewer)
        m_Trend = tv
        ' The prefix is added on every call, so calling InitializeDialog twice repeats it.
        Me.Text = "TV3.Net " + Me.Text


        ' m_Trend is assigned before this line, so any SelectedIndexChanged raised here can
        ' refresh the boxes.
        Me.cboYScale.SelectedIndex = 0

        Trigger()
        UpdateDlg()

    End Sub


    Public Sub Trigger()
        ' Each reader fetches the scale again on its own, so their order does not change the
        ' values shown.
        GetDataRange()
        GetCurRange()
        GetRange()


    End Sub

    Private Sub cboYScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboYScale.SelectedIndexChanged
        Trigger()
        UpdateDlg()
    End Sub

    Private Sub chkEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnable.CheckedChanged
        ' The current-range boxes and the Set button are enabled together, tied to the checkbox.
        Me.txtYCurMin.Enabled = Me.chkEnable.Checked
        Me.txtYCurMax.Enabled = Me.chkEnable.Checked
        Me.cmdSet.Enabled = Me.chkEnable.Checked
    End Sub

    Private Sub cmdCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCapture.Click
        Dim nID As Integer = Me.cboYScale.SelectedIndex


        Dim YScale As TrendViewer3.Net20.CTVYScale = m_Trend.GetYScale(nID)
        YScale.Capture()
        ' The boxes are reloaded so that they show whatever Capture changed.
        Trigger()
    End Sub

    Private Sub cmdGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGet.Click
        Trigger()
    End Sub

    Private Sub cmdSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet.Click
        If m_Trend Is Nothing Then Exit Sub
        Dim nID As Integer = Me.cboYScale.SelectedIndex

        Dim YMin As Double
        Dim YMax As Double
        Dim YCurMin As Double
        Dim YCurMax As Double

        Dim YScale As TrendViewer3.Net20.CTVYScale = m_Trend.GetYScale(nID)
        Dim Range As TrendViewer3.Net20.CTVRange = YScale.Range
        ' If any box fails to parse, the method exits before anything is written, so the Range is
        ' never partly updated; for example, "abc" in txtYMax leaves all four values unchanged.
        If Not Double.TryParse(Me.txtYCurMin.Text, YCurMin) Then Exit Sub
        If Not Double.TryParse(Me.txtYCurMax.Text, YCurMax) Then Exit Sub

        If Not Double.TryParse(Me.txtYMin.Text, YMin) Then Exit Sub
        If Not Double.TryParse(Me.txtYMax.Text, YMax) Then Exit Sub

        Range.ActualMin = YCurMin
        Range.ActualMax = YCurMax
        Range.Min = YMin
        Range.Max = YMax

    End Sub
End Class
