' Shows and edits the ranges of one x scale of a TrendViewer, chosen by index in the combo box.
' Trigger reads three range pairs of that scale into text boxes: DataMin/DataMax,
' ActualMin/ActualMax and Min/Max. cmdSet parses the current and Min/Max boxes back and writes
' them to the scale's Range. InitializeDialog must run first, and every handler looks up the scale
' again from the selected index instead of keeping one.
Imports TrendViewer3.Net20
Imports TrendViewer3

Public Class CfrmXScale

    ''' <summary>
    ''' Set only by InitializeDialog. While it is Nothing, the three readers, UpdateDlg and cmdSet
    ''' return without touching the form.
    ''' </summary>
    Private m_Trend As TrendViewer = Nothing

    ''' <summary>
    ''' Fills the current-range boxes from ActualMin/ActualMax, the pair that the chkEnable check
    ''' box unlocks for editing.
    ''' </summary>
    Private Sub GetCurRange()

        If m_Trend Is Nothing Then
            Exit Sub
        End If

        Dim iSelect As Integer

        iSelect = Me.cboXScale.SelectedIndex

        Dim sel As CTVXScale

        sel = m_Trend.GetXScale(iSelect)

        Dim sType As String, enType As Integer, helper As CTVHelper

        ' The scale type picks both the display format from CTVHelper and whether the values are
        ' read as OLE Automation dates.
        enType = CType(sel.Type, enumScaleTypes)
        sType = String.Empty

        helper = New CTVHelper()
        sType = helper.GetFormat(enType)

        Dim maxVal As Double = 0, minVal As Double = 0

        With sel.Range
            minVal = .ActualMin
            maxVal = .ActualMax
        End With

        ' Time scales hold OLE Automation date numbers: the whole part counts days and the
        ' fraction is the time of day, so a fraction of .5 means noon. The implicit Date-to-String
        ' conversion writes text that cmdSet later reads with Date.TryParse.
        If enType = enumScaleTypes.tsTime Then
            Dim dtMin As Date = Date.FromOADate(minVal)
            Dim dtMax As Date = Date.FromOADate(maxVal)
            Me.txtXCurMin.Text = dtMin
            Me.txtXCurMax.Text = dtMax
        Else
            Me.txtXCurMin.Text = Format(minVal, sType)
            Me.txtXCurMax.Text = Format(maxVal, sType)
        End If
    End Sub


    ''' <summary>
    ''' Same steps as GetCurRange, but shows DataMin/DataMax in boxes that cmdSet never reads back.
    ''' </summary>
    Private Sub GetDataRange()

        If m_Trend Is Nothing Then
            Exit Sub
        End If

        Dim iSelect As Integer

        iSelect = Me.cboXScale.SelectedIndex

        Dim sel As CTVXScale

        sel = m_Trend.GetXScale(iSelect)

        Dim sType As String, enType As Integer, helper As CTVHelper

        enType = CType(sel.Type, enumScaleTypes)
        sType = String.Empty

        helper = New CTVHelper()
        sType = helper.GetFormat(enType)

        Dim maxVal As Double = 0, minVal As Double = 0

        With sel.Range
            minVal = .DataMin
            maxVal = .DataMax
        End With

        If enType = enumScaleTypes.tsTime Then
            Dim dtMin As Date = Date.FromOADate(minVal)
            Dim dtMax As Date = Date.FromOADate(maxVal)
            Me.txtXDataMin.Text = dtMin
            Me.txtXDataMax.Text = dtMax
        Else
            Me.txtXDataMin.Text = Format(minVal, sType)
            Me.txtXDataMax.Text = Format(maxVal, sType)
        End If
    End Sub


    ''' <summary>
    ''' Same steps again for Min/Max. cmdSet writes these boxes back to Range.Min and Range.Max.
    ''' </summary>
    Private Sub GetRange()

        If m_Trend Is Nothing Then
            Exit Sub
        End If

        Dim iSelect As Integer

        iSelect = Me.cboXScale.SelectedIndex

        Dim sel As CTVXScale

        sel = m_Trend.GetXScale(iSelect)

        Dim sType As String, enType As Integer, helper As CTVHelper

        enType = CType(sel.Type, enumScaleTypes)
        sType = String.Empty

        helper = New CTVHelper()
        sType = helper.GetFormat(enType)

        Dim maxVal As Double = 0, minVal As Double = 0

        With sel.Range
            minVal = .Min
            maxVal = .Max
        End With

        If enType = enumScaleTypes.tsTime Then
            Dim dtMin As Date = Date.FromOADate(minVal)
            Dim dtMax As Date = Date.FromOADate(maxVal)
            Me.txtXMin.Text = dtMin
            Me.txtXMax.Text = dtMax
        Else
            Me.txtXMin.Text = Format(minVal, sType)
            Me.txtXMax.Text = Format(maxVal, sType)
        End If
    End Sub

    Private Sub UpdateDlg()
        If m_Trend Is Nothing Then
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' m_Trend is assigned before SelectedIndex because setting the index raises
    ''' SelectedIndexChanged, which runs Trigger. If the index was already 0, no event fires, so
    ''' Trigger is also called directly.
    ''' </summary>
    Public Sub InitializeDialog(ByVal tv As TrendViewer)
        m_Trend = tv
        Me.Text = "TV3.Net " & Me.Text
        Me.cboXScale.SelectedIndex = 0
        Trigger()
        UpdateDlg()
    End Sub

    ''' <summary>
    ''' Call order does not matter here: each reader fetches the scale itself and writes only its
    ''' own pair of boxes.
    ''' </summary>
    Public Sub Trigger()
        GetDataRange()
        GetCurRange()
        GetRange()
    End Sub


    Private Sub cboXScale_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboXScale.SelectedIndexChanged
        Trigger()
        UpdateDlg()
    End Sub

    ''' <summary>
    ''' Only the current-range boxes and cmdSet follow the check box. The Min/Max boxes stay
    ''' editable either way.
    ''' </summary>
    Private Sub chkEnable_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkEnable.CheckedChanged
        Me.txtXCurMin.Enabled = Me.chkEnable.Checked
        Me.txtXCurMax.Enabled = Me.chkEnable.Checked
        Me.cmdSet.Enabled = Me.chkEnable.Checked
    End Sub

    ''' <summary>
    ''' After Capture, the boxes are reloaded so they show the ranges the scale holds afterwards.
    ''' </summary>
    Private Sub cmdCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCapture.Click
        Dim iSelect As Integer = Me.cboXScale.SelectedIndex
        Dim selScale As CTVXScale

        selScale = m_Trend.GetXScale(iSelect)
        Call selScale.Capture()
        Trigger()
    End Sub

    Private Sub cmdGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGet.Click
        Me.Trigger()
    End Sub

    Private Sub cmdSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSet.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If

        Dim iSelect As Integer = Me.cboXScale.SelectedIndex
        Dim selScale As CTVXScale

        selScale = m_Trend.GetXScale(iSelect)

        Dim scaleRange As CTVRange = selScale.Range

        ' All four boxes are parsed before any range value is assigned. Text that fails to parse
        ' ends the click before the scale is partly changed.
        If selScale.Type = enumScaleTypes.tsTime Then
            Dim dtMin, dtMax, dtMin1, dtMax1 As Date
            If Not Date.TryParse(Me.txtXCurMin.Text, dtMin) Then Exit Sub
            If Not Date.TryParse(Me.txtXCurMax.Text, dtMax) Then Exit Sub

            If Not Date.TryParse(Me.txtXMin.Text, dtMin1) Then Exit Sub
            If Not Date.TryParse(Me.txtXMax.Text, dtMax1) Then Exit Sub
            ' ToOADate turns the parsed dates back into the day-count numbers that the readers
            ' decoded with FromOADate.
            scaleRange.ActualMin = dtMin.ToOADate()
            scaleRange.ActualMax = dtMax.ToOADate()
            scaleRange.Min = dtMin1.ToOADate()
            scaleRange.Max = dtMax1.ToOADate()
        Else
            Dim minVal, maxVal, minValue, maxValue As Double
            ' Double.TryParse and Format both follow the current culture, so decimal separators
            ' written by Trigger are read back the same way.
            If Not Double.TryParse(Me.txtXCurMin.Text, minVal) Then Exit Sub
            If Not Double.TryParse(Me.txtXCurMax.Text, maxVal) Then Exit Sub

            If Not Double.TryParse(Me.txtXMin.Text, minValue) Then Exit Sub
            If Not Double.TryParse(Me.txtXMax.Text, maxValue) Then Exit Sub
            scaleRange.ActualMin = minVal
            scaleRange.ActualMax = maxVal
            scaleRange.Min = minValue
            scaleRange.Max = maxValue
        End If
    End Sub

End Class
