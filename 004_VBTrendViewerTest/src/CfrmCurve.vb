' A Windows Forms dialog that inspects and edits the data of the trend curve picked in cboCurve1
' on a TrendViewer handed in through InitializeDialog. Most handlers fetch that curve with
' m_Trend.GetCurve using the combo's position as curve index, act on its CTVData, scales or ruler,
' and then call UpdateDlg (size limit, symbol step) or Trigger (counts, ranges, current values) to
' refresh the text boxes. Test points come from CreateTestData via CTestFunc and are pushed in by
' AddData or by ReplaceXData/ReplaceYData. Search hits from FindFirstYValue/FindNextYValue are
' read back through GetData and move a ruler whose readout TriggerRuler shows. Until
' InitializeDialog stores a viewer, every member that checks m_Trend returns at once, and the
' Button1 to Button4 handlers build fixed demo curves directly on the viewer.
Imports System.Collections.Generic
Imports TrendViewer3.Net20

Public Class CfrmCurve
    ''' <summary>
    ''' The viewer the dialog works on; stays Nothing until InitializeDialog, which is what the
    ''' guard at the top of most members tests.
    ''' </summary>
    Private m_Trend As TrendViewer = Nothing
    ''' <summary>
    ''' Mirrors chkState, kept in step by chkStateClick and handed to AddData as the isState flag
    ''' when points are appended.
    ''' </summary>
    Private m_bIsState As Boolean = False
    ''' <summary>
    ''' Upper bound of the Object buffers in cmdAddData and cmdRplData; VB bounds are inclusive, so
    ''' those arrays have 500001 slots and the count typed into txtCount must fit inside them.
    ''' </summary>
    Private Const cMaxSize As Long = 500000

    ''' <summary>
    ''' Loads MaxDataSets and SymbolStep of the selected curve into the controls and re-syncs the
    ''' state checkbox, so it runs after every change to those values.
    ''' </summary>
    Private Sub UpdateDlg()
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        ' The combo position is used directly as the curve index, so the combo entries are
        ' expected in curve order.
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
        Dim tvData As CTVData = tvCurve.Data

        ' MaxData
        Dim nMaxDataSets As Integer = tvData.MaxDataSets
        ' A MaxDataSets of 0 means no limit: the box shows -1, the +32/-32 buttons are disabled
        ' and cmdUnlimited turns green; any other value, e.g. 256, is shown as is with the buttons
        ' enabled and the button red.
        Dim bIsUnlimited As Boolean = (nMaxDataSets = 0)
        cmdIncrease.Enabled = Not bIsUnlimited
        cmdDecrease.Enabled = Not bIsUnlimited
        cmdUnlimited.BackColor = IIf(bIsUnlimited, Color.Green, Color.Red)
        If nMaxDataSets = 0 Then
            txtMaxCount.Text = -1
        Else
            txtMaxCount.Text = nMaxDataSets
        End If
        ' SymbolStep
        txtSymbolStep.Text = tvCurve.SymbolStep
        '
        chkStateClick()
    End Sub

    ''' <summary>
    ''' Enables txtState and sets m_bIsState when chkState is checked, otherwise disables both, so
    ''' the flag used by cmdAddData follows the box.
    ''' </summary>
    Private Sub chkStateClick()
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        If chkState.Checked = True Then
            txtState.Enabled = True
            m_bIsState = True
            Return
        End If
        txtState.Enabled = False
        m_bIsState = False
    End Sub

    ''' <summary>
    ''' Copies the Object arrays from CreateTestData into typed Double and Integer arrays and
    ''' appends them to the curve's data, X values before Y values, with the state codes and isState
    ''' flag going along with Y.
    ''' </summary>
    Private Sub AddData(ByVal curveId As Integer, ByVal xValues() As Object, ByVal yValues() As Object, ByVal eValues As Object, ByVal isState As Boolean, ByVal count As Long, ByVal capture As Boolean)
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(curveId)
        Dim tvData As CTVData = tvCurve.Data
        ' Arrays declared with (count) hold count+1 elements and the loop fills indices 0 through
        ' count, so the caller's arrays must be at least that long.
        Dim dXData(count) As Double
        Dim dYData(count) As Double
        Dim nStates(count) As Integer
        Dim nIndex As Integer = 0
        For nIndex = 0 To count
            ' Each Object is converted implicitly; a non-numeric entry throws here, which
            ' cmdAddData catches.
            dXData(nIndex) = xValues(nIndex)
            dYData(nIndex) = yValues(nIndex)
            nStates(nIndex) = eValues(nIndex)
        Next nIndex
        tvData.AddXData(dXData, count)
        tvData.AddYData(dYData, nStates, isState, count)
    End Sub

    ''' <summary>
    ''' Reads count points starting at data index start into new Object arrays; FindFirstYValue and
    ''' FindNextYValue call it with count 1 so that element 0 holds the hit.
    ''' </summary>
    Private Sub GetData(ByVal curveId As Long, ByRef xValues() As Object, ByRef yValues() As Object, ByVal start As Long, ByVal count As Long)
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(curveId)
        Dim tvData As CTVData = tvCurve.Data
        Dim dXData() As Double = Nothing
        Dim dYData() As Double = Nothing
        ' ReDim discards whatever the caller passed and makes arrays of exactly count elements,
        ' indices 0 to count-1.
        ReDim xValues(0 To (count - 1))
        ReDim yValues(0 To (count - 1))
        tvData.GetXData(start, dXData, count, True)
        Dim nStates() As Integer = Nothing
        ' A state array is requested as well, but only the X and Y values are copied back to the
        ' caller.
        tvData.GetYData(start, dYData, nStates, False, count, True)
        Dim nIndex As Integer = 0
        For nIndex = 0 To ((count - 1))
            xValues(nIndex) = dXData(nIndex)
            yValues(nIndex) = dYData(nIndex)
        Next nIndex
    End Sub

    ''' <summary>
    ''' Fills xValues and yValues with test points for the curve, choosing the generator from the X
    ''' scale type and the cboTestFunc selection.
    ''' </summary>
    Private Sub CreateTestData(ByVal curveId As Long, ByRef xValues() As Object, ByRef yValues() As Object, ByVal start As Double, ByVal count As Long)
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(curveId)
        Dim tvXScale As CTVXScale = tvCurve.XScale
        Dim tvYScale As CTVYScale = tvCurve.YScale
        ' The scales are looked up again in the viewer by the curve's scale Index, and type and
        ' range are read from those objects.
        Dim tvXScale2 As CTVXScale = m_Trend.GetXScale(tvXScale.Index)
        Dim eType As enumScaleTypes = tvXScale2.Type
        Dim tvYScale2 As CTVYScale = m_Trend.GetYScale(tvYScale.Index)
        Dim nSel As Integer = cboTestFunc.SelectedIndex
        Dim tvTestFunc As New CTestFunc
        ' A logarithmic X scale always gets exponential X values; otherwise combo entries 0 to 5
        ' use Linear and entries from 6 up use NonLinear, both starting at start.
        If eType = enumScaleTypes.tsLogarithmic Then
            tvTestFunc.Exponential(xValues, count)
        Else
            If nSel < 6 Then
                tvTestFunc.Linear(xValues, eType, start, count)
            Else
                tvTestFunc.NonLinear(xValues, eType, start, count)
            End If
        End If
        ' start is an OLE Automation date (whole part days, fraction time of day); it is turned
        ' into a Date and TimeToDegree derives the phase handed to the wave generators.
        If nSel = 0 Then 'sinus 
            Dim dateTime As Date = Date.FromOADate(start)
            tvTestFunc.SinusV(yValues, tvTestFunc.TimeToDegree(dateTime), 1, count)
        ElseIf nSel = 1 Then 'cosinus
            Dim dateTime As Date = Date.FromOADate(start)
            tvTestFunc.CosinusV(yValues, tvTestFunc.TimeToDegree(dateTime), 1, count)
        ElseIf nSel = 2 Then 'sinuscosinus 
            Dim dateTime As Date = Date.FromOADate(start)
            tvTestFunc.SinusCosinusV(yValues, tvTestFunc.TimeToDegree(dateTime), 1, count)
        ElseIf nSel = 4 Then 'random curve
            Dim max As Double
            Dim min As Double
            ' Random values are bounded by the Min and Max of the curve's Y scale range.
            With tvYScale2.Range
                min = .Min
                max = .Max
            End With
            Dim dateTime As Date = Date.FromOADate(start)
            tvTestFunc.RandomCurve(yValues, tvTestFunc.TimeToDegree(dateTime), 1, count, min, max)
        ElseIf nSel = 5 Then 'random binary curve
            Dim dateTime As Date = Date.FromOADate(start)
            tvTestFunc.RandomBinaryCurve(yValues, tvTestFunc.TimeToDegree(dateTime), 1, count)
        ElseIf nSel = 6 Then 'not linear curve
            Dim dateTime As Date = Date.FromOADate(start)
            tvTestFunc.SinusV(yValues, tvTestFunc.TimeToDegree(dateTime), 1, count)
        Else 'exponential 
            tvTestFunc.Exponential(yValues, count)
        End If
    End Sub

    ''' <summary>
    ''' Places a ruler at X value xValue on X scale scaleId. With chkTrdRuler unchecked the selected
    ''' curve's own ruler is used and its readout refreshed; when checked the viewer-wide ruler is
    ''' moved and the readout is left as it was.
    ''' </summary>
    Private Sub SetRulerByValue(ByVal scaleId As Long, ByVal xValue As Double)
        If m_Trend Is Nothing Then
            Exit Sub
        End If

        Dim tvXScale As CTVXScale = m_Trend.GetXScale(scaleId)
        Dim tvRuler As CTVRuler
        If Not chkTrdRuler.Checked Then
            Dim nIndex As Integer = cboCurve1.SelectedIndex
            Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
            tvRuler = tvCurve.Ruler
            ' Forcing the vertical style makes TriggerRuler take its X branch and fill
            ' txtRulerXData.
            tvRuler.ViewType = enumRulerStyle.rsVerticalRuler
        Else
            tvRuler = m_Trend.Ruler
        End If
        tvRuler.SetScValue(tvXScale, xValue, 0)
        If Not chkTrdRuler.Checked Then TriggerRuler(tvRuler)
    End Sub

    ''' <summary>
    ''' Like SetRulerByValue, but converts xValue to a start and end position on the X scale with
    ''' CalculatePoint and places the ruler by those positions.
    ''' </summary>
    Private Sub SetRulerByPos(ByVal scaleId As Long, ByVal xValue As Double)
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim tvXScale As CTVXScale = m_Trend.GetXScale(scaleId)
        Dim nSPos As Object = Nothing
        Dim dValue As Double
        Dim nEPos As Object = Nothing
        ' The positions come back through Object ByRef arguments and are cast to Integer before
        ' use.
        tvXScale.CalculatePoint(xValue, nSPos, nEPos)
        tvXScale.CalculateValue(CType(nSPos, Integer), CType(nEPos, Integer), dValue)

        Dim tvRuler As CTVRuler
        If Not chkTrdRuler.Checked Then
            Dim nIndex As Integer = cboCurve1.SelectedIndex
            Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
            tvRuler = tvCurve.Ruler
            tvRuler.ViewType = enumRulerStyle.rsVerticalRuler
        Else
            tvRuler = m_Trend.Ruler
        End If

        tvRuler.SetPosition(CType(nSPos, Integer), CType(nEPos, Integer))
        If Not chkTrdRuler.Checked Then TriggerRuler(tvRuler)
    End Sub

    ''' <summary>
    ''' Parses the search value and tolerance from the text boxes, asks the data for the first Y
    ''' value within that tolerance, and on a hit reads that one point through GetData to return its
    ''' X and Y by reference.
    ''' </summary>
    Private Function FindFirstYValue(ByVal curveId As Long, ByRef xValue As Double, ByRef yValue As Double) As Long
        Dim lRet As Long = 0L
        If m_Trend Is Nothing Then
            Return Nothing
        End If
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(curveId)
        Dim tvData As CTVData = tvCurve.Data
        ' CDbl parses with the current culture, so the decimal separator follows system settings;
        ' non-numeric text throws and is not caught in this function or in cmdFindFirst_Click.
        Dim dFindYValue As Double = CDbl(txtFindValue.Text)
        Dim dEpsilon As Double = CDbl(txtEpsilon.Text)
        ' -1 means no match; xValue and yValue are then left unchanged.
        lRet = tvData.FindFirstYValue(dFindYValue, dEpsilon)
        If lRet <> -1 Then
            Dim xValues() As Object = Nothing
            Dim yValues() As Object = Nothing
            Dim lSt As Long = 0L
            GetData(curveId, xValues, yValues, lRet, 1)
            xValue = xValues(0)
            yValue = yValues(0)
            Return lRet
        End If
        Return lRet
    End Function

    ''' <summary>
    ''' Same search criteria as FindFirstYValue but starting at data index pos; cmdFindNext_Click
    ''' passes the last hit plus one so the previous match is skipped. Returns the new index or -1.
    ''' </summary>
    Private Function FindNextYValue(ByVal curveId As Long, ByVal pos As Long, ByRef xValue As Double, ByRef yValue As Double) As Long
        If m_Trend Is Nothing Then
            Return Nothing
        End If
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(curveId)
        Dim tvData As CTVData = tvCurve.Data
        Dim dFindYValue As Double = CDbl(txtFindValue.Text)
        Dim dEpsilon As Double = CDbl(txtEpsilon.Text)
        pos = tvData.FindNextYValue(pos, dFindYValue, dEpsilon)
        If pos = -1 Then
            Return pos
        End If
        Dim xValues() As Object = Nothing
        Dim yValues() As Object = Nothing
        Dim lSt As Long = 0L
        GetData(curveId, xValues, yValues, pos, 1)
        xValue = xValues(0)
        yValue = yValues(0)
        Return pos
    End Function

    ''' <summary>
    ''' Must run before the dialog is useful, as it stores the viewer every guarded member depends
    ''' on, then fills both readout panels.
    ''' </summary>
    Public Sub InitializeDialog(ByVal tv As TrendViewer)
        m_Trend = tv
        ' Adds the prefix on every call, so calling it twice on one form shows the prefix twice in
        ' the title.
        Text = "TV3.Net " & Text
        m_bIsState = False
        UpdateDlg()
        Trigger()
    End Sub

    ''' <summary>
    ''' Refreshes data counts, data range and current X, Y and state of the selected curve.
    ''' </summary>
    Public Sub Trigger()
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim idx As Integer = cboCurve1.SelectedIndex
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(idx)
        Dim tvData As CTVData = tvCurve.Data
        Dim lX As Integer = tvData.GetXDataCount()
        ' A count of 0 is shown as -1, the same convention UpdateDlg uses for an unlimited
        ' MaxDataSets.
        If lX = 0 Then
            txtXCount.Text = -1
        Else
            txtXCount.Text = tvData.GetXDataCount()
        End If
        Dim lY As Integer = tvData.GetYDataCount()
        If lY = 0 Then
            txtYCount.Text = -1
        Else
            txtYCount.Text = tvData.GetYDataCount()
        End If
        Dim tvXScale As CTVXScale = tvCurve.XScale
        Dim nIndex As Integer = tvXScale.Index
        ' The scale type is held as an Integer and compared with the enum below and passed to
        ' GetFormat.
        Dim nType As Integer = tvXScale.Type
        Dim tvHelper As New CTVHelper
        Dim sFormat As String = tvHelper.GetFormat(nType)
        Dim dXMin As Double = 0.0
        Dim dXMax As Double = 0.0
        Dim dYMin As Double = 0.0
        Dim dYMax As Double = 0.0
        Dim dXValue As Double = 0.0
        Dim dYValue As Double = 0.0
        ' GetDataRange fills all four bounds by reference; the current point comes from XValue and
        ' YValue separately.
        tvData.GetDataRange(dXMin, dXMax, dYMin, dYMax)
        dXValue = tvData.XValue
        dYValue = tvData.YValue
        ' Time scales show the OA date values converted to Date; every other type is formatted
        ' with the pattern CTVHelper returns for that type.
        If nType = enumScaleTypes.tsTime Then
            Dim dXMinDateTime As Date = Date.FromOADate(dXMin)
            Dim dXMaxDateTime As Date = Date.FromOADate(dXMax)
            Dim dXValueDateTime As Date = Date.FromOADate(dXValue)
            txtXDataMin.Text = dXMinDateTime
            txtXDataMax.Text = dXMaxDateTime
            txtCurXData.Text = dXValueDateTime
        Else
            txtXDataMin.Text = Format(dXMin, sFormat)
            txtXDataMax.Text = Format(dXMax, sFormat)
            txtCurXData.Text = Format(dXValue, sFormat)
        End If
        Dim tvYScale As CTVYScale = tvCurve.YScale
        nIndex = tvYScale.Index
        ' Y values are always formatted as decimals, whatever the Y scale type is.
        sFormat = tvHelper.GetFormat(enumScaleTypes.tsDecimal)
        txtYDataMin.Text = Format(dYMin, sFormat)
        txtYDataMax.Text = Format(dYMax, sFormat)
        txtCurYData.Text = Format(dYValue, sFormat)
        txtCurState.Text = tvData.State
    End Sub

    ''' <summary>
    ''' Shows the value under a ruler: nothing is done for rsNoRuler, a vertical ruler is read on
    ''' the selected curve's X scale into txtRulerXData, any other style on its Y scale into
    ''' txtRulerYData.
    ''' </summary>
    Public Sub TriggerRuler(ByVal tvRuler As CTVRuler)
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim idx As Integer = cboCurve1.SelectedIndex
        Dim tvHelper As New CTVHelper
        If tvRuler.ViewType = enumRulerStyle.rsNoRuler Then
            Exit Sub
        End If
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(idx)
        Dim dRulerVal As Double = 0.0
        Dim nIndex As Integer = 0
        Dim bDate As Boolean
        Dim nType As Integer = 0
        Dim sFormat As String = CStr(0)
        If tvRuler.ViewType = enumRulerStyle.rsVerticalRuler Then
            Dim tvXScale As CTVXScale = tvCurve.XScale
            nIndex = tvXScale.Index
            Dim tvXScale2 As CTVXScale = m_Trend.GetXScale(nIndex)
            dRulerVal = tvRuler.GetScValue(tvXScale2, bDate, 0)
            nType = tvXScale2.Type
            sFormat = tvHelper.GetFormat(nType)
            ' Time X scales display the OA date as a Date, other types use the format for the
            ' scale type.
            If nType = enumScaleTypes.tsTime Then
                Dim dateTime As Date = Date.FromOADate(dRulerVal)
                txtRulerXData.Text = dateTime
            Else
                txtRulerXData.Text = Format(dRulerVal, sFormat)
            End If
        Else
            Dim tvYScale As CTVYScale = tvCurve.YScale
            nIndex = tvYScale.Index
            Dim tvYScale2 As CTVYScale = m_Trend.GetYScale(nIndex)
            dRulerVal = tvRuler.GetScValue(tvYScale2, bDate, 0)
            nType = tvYScale2.Type
            sFormat = tvHelper.GetFormat(nType)
            txtRulerYData.Text = Format(dRulerVal, sFormat)
        End If
    End Sub

    ''' <summary>
    ''' Switching curves reloads both the limit panel and the data readouts for the new selection.
    ''' </summary>
    Private Sub cboCurve1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboCurve1.SelectedIndexChanged
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        UpdateDlg()
        Trigger()
    End Sub

    Private Sub chkState_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkState.CheckedChanged
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        chkStateClick()
    End Sub

    ''' <summary>
    ''' Opens the line state dialog modally for the selected curve; this handler returns only after
    ''' it is closed.
    ''' </summary>
    Private Sub cmdLineStates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLineStates.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim dlg As New CfrmLineState
        dlg.InitializeDialog(m_Trend, nIndex)
        dlg.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Setting SelectedIndex raises SelectedIndexChanged; before InitializeDialog that handler
    ''' returns at its m_Trend guard.
    ''' </summary>
    Private Sub frmCurve_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cboCurve1.SelectedIndex = 0
        cboCurve2.SelectedIndex = 0
        cboTestFunc.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Writes every edit straight to the curve. Text that CLng cannot parse, including an empty
    ''' box, makes UpdateDlg write the stored step back, which raises this event once more with a
    ''' valid value.
    ''' </summary>
    Private Sub txtSymbolStep_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSymbolStep.TextChanged
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim idx As Integer = cboCurve1.SelectedIndex
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(idx)
        Try
            Dim lSymbolStep As Long = CLng(txtSymbolStep.Text)
            tvCurve.SymbolStep = lSymbolStep
        Catch e2 As Exception
            UpdateDlg()
        End Try
    End Sub

    ''' <summary>
    ''' Appends txtCount generated points to the selected curve. X continues from the curve's
    ''' current XValue when it already has data, otherwise starts at now; every point gets the state
    ''' typed in txtState.
    ''' </summary>
    Private Sub cmdAddData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAddData.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim idx As Integer = cboCurve1.SelectedIndex
        Dim xValues(0 To cMaxSize) As Object
        Dim yValues(0 To cMaxSize) As Object
        ' This Long array is passed to AddData as an Object and read element by element there.
        Dim eValues(0 To cMaxSize) As Long
        Try

            Dim lStates As Long
            Dim nCount As Long = CLng(txtCount.Text)
            Dim tvCurve As CTVCurve = m_Trend.GetCurve(idx)
            Dim tvData As CTVData = tvCurve.Data
            Dim tvXScale As CTVXScale = m_Trend.GetXScale(0)
            Dim dStart As Double = 0.0
            ' Example: a curve whose current X is some OA date D gets new points generated from D,
            ' so repeated clicks extend the curve instead of restarting at now.
            If tvData.GetXDataCount() > 0 Then
                dStart = tvData.XValue
            Else
                Dim aktDatumUndZeit As Date = Date.Now
                dStart = aktDatumUndZeit.ToOADate
            End If
            CreateTestData(idx, xValues, yValues, dStart, nCount)
            Dim nIndex As Object = 0
            lStates = 0
            ' nIndex is an Object, so the loop runs late-bound and is cast back to Integer for
            ' indexing; txtState is parsed anew on each pass.
            For nIndex = 0 To nCount - 1
                lStates = CLng(txtState.Text)
                eValues(CType(nIndex, Integer)) = lStates
            Next nIndex
            AddData(idx, xValues, yValues, eValues, m_bIsState, nCount, True)
        Catch ex As Exception
            Trigger()
        End Try
    End Sub

    ''' <summary>
    ''' Overwrites txtCount points of the selected curve, beginning at data index txtStart, with
    ''' fresh test data starting at now; Y is replaced without states and errors are swallowed
    ''' without a refresh.
    ''' </summary>
    Private Sub cmdRplData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRplData.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim idx As Integer = cboCurve1.SelectedIndex
        Dim xValues(0 To cMaxSize) As Object
        Dim yValues(0 To cMaxSize) As Object
        Try
            Dim lStart As Long = CLng(txtStart.Text)
            Dim nCount As Long = CLng(txtCount.Text)
            Dim aktDatumuId As Date = Date.Now
            Dim dStart As Double = aktDatumuId.ToOADate()
            CreateTestData(idx, xValues, yValues, dStart, nCount)
            Dim tvCurve As CTVCurve = m_Trend.GetCurve(idx)
            Dim tvData As CTVData = tvCurve.Data
            ' Inclusive bounds give nCount+1 slots, and the loop below fills every one of them.
            Dim dXData(0 To nCount) As Double
            Dim dYData(0 To nCount) As Double
            Dim nIndex As Integer = 0
            For nIndex = 0 To nCount
                dXData(nIndex) = CType(xValues(nIndex), [Double])
                dYData(nIndex) = CType(yValues(nIndex), [Double])
            Next nIndex
            ' lStart is cast to Integer; a value beyond the Integer range throws
            ' OverflowException, which the Catch swallows.
            tvData.ReplaceXData(CType(lStart, Integer), dXData, nCount)
            tvData.ReplaceYData(CType(lStart, Integer), dYData, Nothing, False, CType(nCount, Integer))
        Catch e2 As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Raises the data limit by 32, e.g. 256 becomes 288; the button is only enabled while the
    ''' limit is nonzero.
    ''' </summary>
    Private Sub cmdIncrease_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdIncrease.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
        Dim tvData As CTVData = tvCurve.Data
        Dim lValue As Long = 0
        lValue = tvData.MaxDataSets
        lValue += 32
        tvData.MaxDataSets = lValue
        UpdateDlg()
    End Sub

    ''' <summary>
    ''' Lowers the data limit by 32; going from 32 to 0 puts the curve into the unlimited state, and
    ''' UpdateDlg then disables both step buttons.
    ''' </summary>
    Private Sub cmdDecrease_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDecrease.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
        Dim tvData As CTVData = tvCurve.Data
        Dim lValue As Long = 0
        lValue = tvData.MaxDataSets
        lValue -= 32
        tvData.MaxDataSets = lValue
        UpdateDlg()
    End Sub

    ''' <summary>
    ''' Toggles between unlimited (0) and a limit of 256; any nonzero limit, e.g. 288, goes back to
    ''' 0.
    ''' </summary>
    Private Sub cmdUnlimited_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUnlimited.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
        Dim tvData As CTVData = tvCurve.Data
        Dim lValue As Long = 0
        lValue = tvData.MaxDataSets
        If (lValue = 0) Then
            lValue = 256
        Else
            lValue = 0
        End If
        tvData.MaxDataSets = lValue
        UpdateDlg()
    End Sub

    ''' <summary>
    ''' Swaps the Priority of the curves chosen in the two combos; picking the same curve in both
    ''' leaves it unchanged. No readout is refreshed.
    ''' </summary>
    Private Sub cmdExchangePriority_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdExchangePriority.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex1 As Integer = cboCurve1.SelectedIndex
        Dim nIndex2 As Integer = cboCurve2.SelectedIndex
        Dim tvCurve1 As CTVCurve = m_Trend.GetCurve(nIndex1)
        Dim tvCurve2 As CTVCurve = m_Trend.GetCurve(nIndex2)
        Dim lValue As Integer = 0
        lValue = tvCurve1.Priority
        tvCurve1.Priority = tvCurve2.Priority
        tvCurve2.Priority = lValue
    End Sub

    ''' <summary>
    ''' Removes all data points of the selected curve and refreshes the counts, which then show -1.
    ''' </summary>
    Private Sub cmdDeleteCurve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDeleteCurve.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
        Dim tvData As CTVData = tvCurve.Data
        tvData.DeleteData()
        Trigger()
    End Sub

    ''' <summary>
    ''' Writes the hit index, or -1, to txtPos, where cmdFindNext_Click takes its starting point. A
    ''' hit moves the ruler on X scale 0, by value when chkByValue is checked, otherwise by scale
    ''' position.
    ''' </summary>
    Private Sub cmdFindFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFindFirst.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim lPos As Long = 0
        Dim dXPos As Double = 0.0
        Dim dYPos As Double = 0.0
        lPos = FindFirstYValue(nIndex, dXPos, dYPos)
        txtPos.Text = CStr(lPos)
        If lPos = -1 Then
            Exit Sub
        End If
        If chkByValue.Checked Then
            SetRulerByValue(0, dXPos)
            Return
        End If
        SetRulerByPos(0, dXPos)
    End Sub

    ''' <summary>
    ''' Continues the search one past the index in txtPos; e.g. "-1" left by a failed first search
    ''' makes this start at 0. On no match txtPos keeps its old value, so the next click repeats the
    ''' same search.
    ''' </summary>
    Private Sub cmdFindNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFindNext.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim lPos As Long = 0
        lPos = CLng(txtPos.Text)
        Dim dXPos As Double = 0.0
        Dim dYPos As Double = 0.0
        lPos = FindNextYValue(nIndex, (lPos + 1), dXPos, dYPos)
        If lPos = -1 Then
            Exit Sub
        End If
        txtPos.Text = CStr(lPos)
        If chkByValue.Checked Then
            SetRulerByValue(0, dXPos)
            Return
        End If
        SetRulerByPos(0, dXPos)
    End Sub

    ''' <summary>
    ''' Passes the capture request straight to the selected curve.
    ''' </summary>
    Private Sub cmdCapture_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCapture.Click
        If m_Trend Is Nothing Then
            Exit Sub
        End If
        Dim nIndex As Integer = cboCurve1.SelectedIndex
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(nIndex)
        tvCurve.Capture()
    End Sub

    ''' <summary>
    ''' Replaces the data of curve 0 with 13 linear points 30 minutes apart from utcStart, converted
    ''' to local time, with values 0, 10, ... 120, then sets the range of X scale 0 to span them.
    ''' </summary>
    Private Sub AddData(ByVal utcStart As Date)
        Dim trCurve As CTVCurve = m_Trend.GetCurve(0)
        trCurve.TypeTrendCurve = enumCurveTypes.tcLinear
        Dim trData As CTVData = trCurve.Data
        Dim lstDate As New List(Of Date)
        Dim lstValues As New List(Of Double)
        For i As Integer = 0 To 12
            lstDate.Add(utcStart.AddMinutes(i * 30).ToLocalTime())
            lstValues.Add(i * 10)
        Next
        trData.DeleteData()
        ' Here Y is added before X, the reverse of the other AddData.
        trData.AddYData(lstValues.ToArray, Nothing, False, lstValues.Count)
        trData.AddXData(lstDate.ToArray, lstDate.Count)
        Dim trXScale As CTVXScale = m_Trend.GetXScale(0)
        ' If the new start lies before the current max, min is moved first; otherwise max is moved
        ' first. Either way min does not exceed max between the two assignments.
        If lstDate(0) < trXScale.Range.ActualMaxDateTime Then
            trXScale.Range.ActualMinDateTime = lstDate(0)
            trXScale.Range.ActualMaxDateTime = lstDate((lstDate.Count - 1))
        Else
            trXScale.Range.ActualMaxDateTime = lstDate((lstDate.Count - 1))
            trXScale.Range.ActualMinDateTime = lstDate(0)
        End If
    End Sub

    ''' <summary>
    ''' Demo: 20 curves, curve 15 shown with three state styles and seven points whose states select
    ''' those styles, all set between LockUpdate True and False.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        m_Trend.LockUpdate = True
        m_Trend.Curves = 20
        m_Trend.CurveButtons = enumCurveButtons.cbTop
        Dim tvCurve As CTVCurve = m_Trend.GetCurve(15)
        tvCurve.Enabled = True
        tvCurve.Visible = True
        Dim tvYScale = tvCurve.YScale
        tvYScale.Enabled = True
        tvYScale.Visible = True
        Dim tvData As CTVData = tvCurve.Data
        tvCurve.DrawSymbolAlways = True
        tvCurve.DrawSymbolWithCurveColor = True
        ' Set to 3 before styles 0 to 2 are fetched below.
        tvCurve.StateStylesCount = 3    'Anzahl der definierten STATESTYLES
        ''''''''''''''Einrichten der Statestyle'''''''''''''''''''''''''
        Dim tvStateStyle As CTVStateStyle = tvCurve.GetStateStyle(0)
        ' The codes 100, 101 and 102 match the nStates entries below, so each point is drawn with
        ' the style of its state.
        tvStateStyle.State = 100
        Dim tvLineStyle As CTVLineStyle = tvStateStyle.LineStyle
        tvLineStyle.Color = Color.FromArgb(0, 255, 0, 0)
        tvLineStyle.Style = Drawing2D.DashStyle.Solid
        tvLineStyle.Width = 0

        tvStateStyle = tvCurve.GetStateStyle(1)
        tvStateStyle.State = 101
        tvLineStyle = tvStateStyle.LineStyle
        tvLineStyle.Color = Color.FromArgb(0, 255, 0)
        tvLineStyle.Style = Drawing2D.DashStyle.Solid
        tvLineStyle.Width = 1

        tvStateStyle = tvCurve.GetStateStyle(2)
        tvStateStyle.State = 102
        tvLineStyle = tvStateStyle.LineStyle
        tvLineStyle.Color = Color.FromArgb(0, 0, 255)
        tvLineStyle.Style = Drawing2D.DashStyle.Solid
        tvLineStyle.Width = 3
        '
        'Öffnungsbereich einstellen:
        '
        Dim dTime As Double = Now.ToOADate()
        Dim tvXScale As CTVXScale = tvCurve.XScale
        Dim tvRange As CTVRange = tvXScale.Range
        ' In OA date units one day is 1.0, so 5/(60*24) is five minutes; the view spans from five
        ' minutes before now to five minutes after.
        tvRange.ActualMax = dTime + (5 / (60 * 24))
        tvRange.ActualMin = dTime - (5 / (60 * 24))

        ' Eight slots are declared but only the first seven are handed to the data below.
        Dim dTimes(0 To 7) As Double
        Dim dValues(0 To 7) As Double
        Dim nStates(0 To 7) As Integer
        dTime = Now.ToOADate()
        Dim lIndex As Integer = 0

        dValues(lIndex) = 10
        ' 60/(60*60*24) of a day is one minute; the points lie 60, 120, 180, 240, 300, 500 and 700
        ' seconds after now.
        dTimes(lIndex) = dTime + (60 / (60 * 60 * 24))
        nStates(lIndex) = 100

        lIndex = lIndex + 1
        dValues(lIndex) = 10
        dTimes(lIndex) = dTime + (120 / (60 * 60 * 24))
        nStates(lIndex) = 101

        lIndex = lIndex + 1
        dValues(lIndex) = 0
        dTimes(lIndex) = dTime + (180 / (60 * 60 * 24))
        nStates(lIndex) = 102

        lIndex = lIndex + 1
        dValues(lIndex) = 0
        dTimes(lIndex) = dTime + (240 / (60 * 60 * 24))
        nStates(lIndex) = 100

        lIndex = lIndex + 1
        dValues(lIndex) = 10
        dTimes(lIndex) = dTime + (300 / (60 * 60 * 24))
        nStates(lIndex) = 100

        ' No state is set for the last two points, so they keep the default 0.
        lIndex = lIndex + 1
        dValues(lIndex) = 90
        dTimes(lIndex) = dTime + (500 / (60 * 60 * 24))

        lIndex = lIndex + 1
        dValues(lIndex) = 70
        dTimes(lIndex) = dTime + (700 / (60 * 60 * 24))

        tvData.AddXData(dTimes, 7)
        tvData.AddYData(dValues, nStates, True, 7)
        tvCurve.SymbolStep = 1
        m_Trend.LockUpdate = False
    End Sub

    ''' <summary>
    ''' Places Y scales 0 to 5 in the left scale group of pane 0, ordered by index, each with height
    ''' 17.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim idx As Integer
        For idx = 0 To 5
            Dim tYScale As CTVYScale = m_Trend.GetYScale(idx)
            Dim tPosition As CTVPosition = tYScale.Position
            '(ScaleGroup, startPane, startOrder, height)
            tPosition.SetPosition(enumScaleGroup.sgLeft, 0, idx, 17)
        Next
        For idx = 0 To 5
            Dim tYScale As CTVYScale = m_Trend.GetYScale(idx)
            Dim tPosition As CTVPosition = tYScale.Position
            tPosition.SetPosition(enumScaleGroup.sgLeft, 0, idx, 17)
        Next
    End Sub

    ''' <summary>
    ''' Demo like Button1 without state styles: curve 15 bound to Y scale 0, symbol tcOct, seven
    ''' points within twelve minutes after now, added with isState False.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim tCurve As CTVCurve, tXScale As CTVXScale, tYScale As CTVYScale, tData As CTVData
        Dim dValues() As Double, dTimes() As Double, nStates() As Integer
        Dim dTime As Double, tRange As CTVRange
        Dim idx As Integer, nMax As Integer
        m_Trend.CurveButtons = enumCurveButtons.cbTop
        m_Trend.Curves = 20
        '
        'the associated properties are set separately for each trending curve
        '
        tCurve = m_Trend.GetCurve(15)
        tCurve.YScale = m_Trend.GetYScale(0)
        tCurve.Enabled = True
        tCurve.Visible = True
        tCurve.Symbol.Value = enumCurveSymbols.tcOct
        tData = tCurve.Data        'Datenobjekt vom Trend-Objekt ausgelesen
        '
        'Öffnungsbereich einstellen:
        '
        dTime = Now().ToOADate()
        tXScale = tCurve.XScale
        tRange = tXScale.Range
        tRange.ActualMax = dTime + 5 / (60 * 24)
        tRange.ActualMin = dTime - 5 / (60 * 24)
        ' ReDim(7) gives eight elements, indices 0 to 7; nStates stays all zero.
        ReDim dValues(7)
        ReDim dTimes(7)
        ReDim nStates(7)
        dTime = Now().ToOADate()
        idx = 0
        dValues(idx) = 10
        dTimes(idx) = dTime + 60 / (60 * 60 * 24)
        idx = idx + 1
        dValues(idx) = 10
        dTimes(idx) = dTime + 120 / (60 * 60 * 24)
        idx = idx + 1
        dValues(idx) = 0
        dTimes(idx) = dTime + 180 / (60 * 60 * 24)
        idx = idx + 1
        dValues(idx) = 0
        dTimes(idx) = dTime + 240 / (60 * 60 * 24)
        idx = idx + 1
        dValues(idx) = 10
        dTimes(idx) = dTime + 300 / (60 * 60 * 24)
        idx = idx + 1
        dValues(idx) = 90
        dTimes(idx) = dTime + 500 / (60 * 60 * 24)
        idx = idx + 1
        dValues(idx) = 70
        dTimes(idx) = dTime + 700 / (60 * 60 * 24)
        tData.AddXData(dTimes, 7)
        tData.AddYData(dValues, nStates, False, 7)
        tCurve.SymbolStep = 1           'Alle Punkte der Kurve mit einem Kreis markieren
    End Sub

    ''' <summary>
    ''' Demo: 20 curves each bound to its own Y scale with 10 random points one minute apart from
    ''' now; curve 18 is then drawn red, width 3, with symbol factor 3.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' These arrays have 11 slots, of which 10 are passed, and they are reused for every curve,
        ' so each curve gets the same times with new random values.
        Dim dTimes(10), dValues(10) As Double
        Dim nStates(10) As Integer
        Dim dTime As Double = Now().ToOADate()
        Dim r As New Random()
        m_Trend.Curves = 20
        m_Trend.YScales = 20
        m_Trend.CurveButtons = enumCurveButtons.cbScale
        For nI As Integer = 0 To 19
            Dim tCurve As CTVCurve = m_Trend.GetCurve(CShort(nI))
            Dim tYScale As CTVYScale = m_Trend.GetYScale(nI)
            tYScale.Enabled = True
            tYScale.Visible = True
            tCurve.YScale = tYScale
            tCurve.Enabled = True
            tCurve.Visible = True
            Dim tData As CTVData = tCurve.Data
            For nJ As Integer = 0 To 9
                ' 60*nJ seconds over 86400 seconds per day; e.g. nJ 9 gives 0.00625, nine minutes
                ' after now.
                dTimes(nJ) = dTime + CDbl(60 * nJ) / 86400
                ' Random.Next(100) returns 0 through 99.
                dValues(nJ) = r.Next(100)
            Next
            tData.AddXData(dTimes, 10)
            tData.AddYData(dValues, nStates, False, 10)
            tCurve.SymbolStep = 1
        Next
        Dim externEinzigeKurve As CTVCurve = m_Trend.GetCurve(18)
        externEinzigeKurve.LineStyle.Color = System.Drawing.Color.Red  ' Kurvenfarbe
        externEinzigeKurve.LineStyle.Width = 3                         ' Kurvendicke
        externEinzigeKurve.Symbol.Factor = 3                         ' Symbolgröße
    End Sub

    ''' <summary>
    ''' Print job whose only page shows oBitmap.
    ''' </summary>
    Private WithEvents PrintDocument As New System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Draws oBitmap unscaled at the top-left corner of the page margins, ends the job after this
    ''' page and disposes the bitmap, so a new one must be assigned before printing again.
    ''' </summary>
    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) _
    Handles PrintDocument.PrintPage
        Dim graphicsHandle As Graphics = e.Graphics
        graphicsHandle.DrawImageUnscaled(oBitmap, e.MarginBounds.X, e.MarginBounds.Y)
        e.HasMorePages = False
        'Dispose the bitmap on the end of the pages.
        oBitmap.Dispose()
    End Sub
    ''' <summary>
    ''' Image printed by PrintDocument_PrintPage; it must be set before printing starts and is
    ''' disposed after each printed page.
    ''' </summary>
    Private oBitmap As Bitmap
End Class
