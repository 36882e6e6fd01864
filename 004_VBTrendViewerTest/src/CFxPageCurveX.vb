' Shows the settings of one curve of a trend viewer control as rows of an editable grid, and
' writes the edited grid back onto that curve. ReadTrendData appends section subtotal rows and one
' tab-separated row per setting, and it attaches pipe-separated choice lists to the selectable
' rows. WriteTrendData walks the same rows with a running row counter and converts each value cell
' back into a curve, line style, symbol, data, fill, scale or ruler property. The two methods
' share the row layout by position only, so a row added, removed or moved in one must be mirrored
' in the other. UpdatePropertyPage chooses the curve, and InitializeClass must build the y-scale
' choice string before the page is filled.
Imports trendviewer = TrendViewer3.Net20


''' <summary>
''' property page Curve
''' </summary>
Public Class CFxPageCurveX : Inherits CFxPageTrend


#Region "   Private "

    ''' <summary>
    ''' current curve index
    ''' </summary>
    Private m_CurCurve As Integer = 0

    ''' <summary>
    ''' curves y scale combo box columns
    ''' </summary>
    Private m_StrComboYScaleColumns As String = String.Empty


    ''' <summary>
    ''' Auxiliary variable for saving the index of the original y-axis on which the curve was.
    ''' </summary>
    Private m_OldYScale As Integer = 0


    ''' <summary>
    ''' initialize YScale combo box string
    ''' </summary>
    ''' <param name="trendObj">TrendViewer control</param>
    Private Sub InitCombosYScale(ByRef trendObj As trendviewer.TrendViewer)
        ' Builds the choice list for the Related YScale row. With the fixed count of 10 the result
        ' is "1.Y-Scale|2.Y-Scale|...|10.Y-Scale", and a count above 32 would be cut to 32. If an
        ' exception occurs, the catch keeps whatever part of the string was built so far.
        Try
            '--- y scale
            Dim iCnt As Integer = 10
            Dim i As Integer
            ' The field is reset first, so calling InitializeClass again rebuilds the list instead
            ' of appending to the old one.
            m_StrComboYScaleColumns = String.Empty
            If iCnt > 32 Then iCnt = 32
            For i = 1 To iCnt
                ' Str puts a leading space before positive numbers, so Trim turns " 3" into "3"
                ' and the item reads "3.Y-Scale".
                m_StrComboYScaleColumns += Trim(Str(i)) + ".Y-Scale"
                ' The pipe is added only between items, so the list ends without a trailing
                ' separator.
                If i < iCnt Then m_StrComboYScaleColumns += "|"
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads all trend data and show them
    ''' </summary>
    ''' <returns>False if something fails</returns>
    Protected Overrides Function ReadTrendData() As Boolean
        ' Fills the grid from top to bottom for the curve at m_CurCurve. sizeRow holds the grid
        ' index of the last row added. Each AddCustomSubtotal is followed by one increment for the
        ' subtotal row, and each AddItem by one increment for that item. The SetRowInformation and
        ' TextMatrix calls after an item therefore address that item's own row.
        Try
            ' Returns False before anything is added to the grid when the page has not been
            ' initialized.
            If IsNotInitialized() = True Then
                Return False
            End If

            ' get current curve
            Dim curve As TrendViewer3.Net20.CTVCurve = m_TrendViewer.GetCurve(CShort(m_CurCurve))
            Dim lineStyle As TrendViewer3.Net20.CTVLineStyle = curve.LineStyle
            Dim symbol As TrendViewer3.Net20.CTVSymbol = curve.Symbol
            Dim auxLineStyle As TrendViewer3.Net20.CTVLineStyle = curve.AuxLineStyle
            Dim data As TrendViewer3.Net20.CTVData = curve.Data
            Dim ruler As TrendViewer3.Net20.CTVRuler = curve.Ruler
            Dim lineStyleRuler As TrendViewer3.Net20.CTVLineStyle = ruler.LineStyle
            Dim fill As TrendViewer3.Net20.CTVFillStyle = curve.FillStyle
            Dim xScale As TrendViewer3.Net20.CTVXScale = curve.XScale
            Dim yScale As TrendViewer3.Net20.CTVYScale = curve.YScale
            ' Starts at 0 so that the first subtotal, placed at row 1, is counted by the increment
            ' that follows it.
            Dim sizeRow As Integer = 0

            Dim strValue As String = String.Empty   ' value string

            Dim param As String = String.Empty

            ' Accessibility
            AddCustomSubtotal("Accessibility", Color.Gray, 1, 1)

            ' enable

            sizeRow += 1

            param = "Enabled"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(curve.Enabled)

            ' Each row begins with a tab, which leaves the first cell empty. The cells that follow
            ' are name, value, an editor code, an empty cell and the description. Code 1 rows
            ' mostly get a choice list through SetRowInformation, code 2 rows are colors that also
            ' fill column 4, and code 0 rows take typed text. Enabled lands on row 2.
            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Activates or deactivates the curve.")

            sizeRow += 1

            ' The True/False list is attached to Enabled at row 2, the row counted just above.
            SetRowInformation(sizeRow, "True|False")

            ' Visible

            param = "Visible"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(curve.Visible)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Curve is visible or hidden.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            ' Moveable

            param = "Moveable"

            strValue = "NOT IMPLEMENTED"

            ' The move type is shown as text from GetCurveMoveTypesStr; WriteTrendData maps row 4
            ' back with GetCurveMoveTypesVal.
            strValue = CTrendSettingsConverter.GetCurveMoveTypesStr(curve.Moveable)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Curve is moveable.")

            sizeRow += 1

            SetRowInformation(sizeRow, "mcNone|mcAll|mcCurve|mcPoints")

            '###########################################################################################
            'Appearance
            '###########################################################################################

            AddCustomSubtotal("Appearance", Color.Gray, sizeRow + 1, 1)

            sizeRow += 1

            ' LineStyle Color

            param = "Color"

            strValue = "NOT IMPLEMENTED"

            ' The color becomes display text through m_ColorView; WriteTrendData turns row 6 back
            ' into a color with ConvertFromString.
            strValue = m_ColorView.ConvertToString(lineStyle.Color)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 2 & vbTab & vbTab & "Color of the curve.")

            sizeRow += 1

            ' Column 4 of this color row gets the same converted string that is shown in column 2.
            m_VsFlex.TextMatrix(sizeRow, 4) = strValue

            ' LineStyle Width

            param = "Width"

            strValue = "NOT IMPLEMENTED"

            strValue = lineStyle.Width

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the line width of the curve.")

            sizeRow += 1

            ' LineStyle Style

            param = "Style"

            strValue = "NOT IMPLEMENTED"

            ' The style text read here is turned back into a style by GetLineStyleObj when the
            ' grid is written.
            strValue = CTrendSettingsConverter.GetLineStyleStr(lineStyle.Style)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the line style of the curve.")

            sizeRow += 1

            ' The choices are generated from the DashStyle enumeration rather than listed by hand.
            SetRowInformation(sizeRow, CTrendSettingsConverter.GetStyleComboBoxStr(Of System.Drawing.Drawing2D.DashStyle))

            ' LineStyle DashPattern

            param = "DashPattern"

            strValue = "NOT IMPLEMENTED"

            ' The dash pattern float array is shown as one string; WriteTrendData rebuilds the
            ' array with GetStringFromFloatArray from row 9.
            strValue = CTrendSettingsConverter.GetFloatArrayStr(lineStyle.DashPattern)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the custom line style dash patterns.")

            sizeRow += 1

            ' Symbol

            param = "Symbol"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetCurveSymbolsStr(symbol.Value)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the curve symbol of the curve.")

            sizeRow += 1

            ' A fixed list of symbol names for row 10; the cell text is mapped back through
            ' GetCurveSymbolsVal.
            SetRowInformation(sizeRow, "symNoSymbol|symTriangle|symSquare|symRhomb|symCircle|symPlusCross|symXCross|symAsterisk|symSquarePlusCross|symSquareXCross|symRhombPlusCross|symCirclePlusCross|symCircleXCross")

            ' Symbol Factor

            param = "Symbol Size Factor"

            strValue = "NOT IMPLEMENTED"

            ' The factor is a number placed into the string by implicit conversion; WriteTrendData
            ' reads row 11 back through ValueMatrix.
            strValue = symbol.Factor

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Setzt den Skalierungsfaktor des jeweiligen Kurvensymbols gegenüber der verwendeten Schriftgröße")

            sizeRow += 1

            param = "User Symbol"

            strValue = "NOT IMPLEMENTED"

            ' The user symbol is shown and written back as plain text, row 12, with no choice
            ' list.
            strValue = curve.UserSymbol

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the line style of the curve.")

            sizeRow += 1

            Dim nStep As Integer = 0

            param = "Step"

            ' Symbol Step
            nStep = curve.SymbolStep

            ' The symbol step is copied into nStep first and then converted to text for row 13.
            strValue = "NOT IMPLEMENTED"

            strValue = nStep

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the distance between two curve symbols.")

            sizeRow += 1

            ' The step row offers two special entries, -1 marked as automatic and 0 marked as
            ' none.
            SetRowInformation(sizeRow, "-1: (auto)|0: (none)")

            'DrawSymbolAlways

            param = "DrawSymbolAlways"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(curve.DrawSymbolAlways)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Draw cuve symbols always.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            'DrawSymbolWithCurveColor

            param = "DrawSymbolWithCurveColor"

            strValue = "NOT IMPLEMENTED"

            ' Row 15 is the last Appearance item, so the next subtotal follows at row 16.
            strValue = CTrendSettingsConverter.GetBoolStr(curve.DrawSymbolWithCurveColor)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Draw cuve symbols only with curve color.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            '################################################################################################
            'Auxiliary Lines
            '################################################################################################

            AddCustomSubtotal("Auxiliary Lines", Color.Gray, sizeRow + 1, 1)

            ' The Auxiliary Lines subtotal is row 16, so AuxLine 1 becomes row 17 and AuxLine 2
            ' row 18.
            sizeRow += 1

            ' Upper auxiliary line

            param = "AuxLine 1"

            strValue = "NOT IMPLEMENTED"

            ' Each auxiliary value is fetched by the enum member of its line, first and then
            ' second.
            strValue = curve.GetAuxValue(TrendViewer3.Net20.enumCurveAuxLine.crvAuxLineFirst)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the upper auxiliary lines.")

            sizeRow += 1

            ' Lower auxiliary line
            param = "AuxLine 2"

            strValue = "NOT IMPLEMENTED"

            strValue = curve.GetAuxValue(TrendViewer3.Net20.enumCurveAuxLine.crvAuxLineSecond)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the lower auxiliary lines.")

            sizeRow += 1

            ' Visible
            param = "Visible"

            strValue = "NOT IMPLEMENTED"

            ' A single Visible row, row 19, stands for both auxiliary lines. Its value is read
            ' from the first line only, and WriteTrendData applies it to both.
            strValue = CTrendSettingsConverter.GetBoolStr(curve.GetAuxVisible(TrendViewer3.Net20.enumCurveAuxLine.crvAuxLineFirst))

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines whether the auxiliary lines of a specified curve should be displayed.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            ' Color
            param = "Color"

            strValue = "NOT IMPLEMENTED"

            strValue = m_ColorView.ConvertToString(auxLineStyle.Color)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 2 & vbTab & vbTab & "Color of the curve auxiliary lines.")

            sizeRow += 1

            ' Here column 4 receives the integer from ToArgb, not the display string used in the
            ' curve color row.
            m_VsFlex.TextMatrix(sizeRow, 4) = auxLineStyle.Color.ToArgb

            ' Width
            param = "Width"

            strValue = "NOT IMPLEMENTED"

            strValue = auxLineStyle.Width

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the line width of the curve auxiliary lines.")

            sizeRow += 1

            ' LineStyle Style

            param = "Style"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetLineStyleStr(auxLineStyle.Style)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the line style of the curve auxiliary lines.")

            sizeRow += 1

            ' The auxiliary line style list is built from DashStyle in the same way as the curve
            ' style row.
            SetRowInformation(sizeRow, CTrendSettingsConverter.GetStyleComboBoxStr(Of System.Drawing.Drawing2D.DashStyle))

            ' LineStyle DashPattern

            param = "DashPattern"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetFloatArrayStr(auxLineStyle.DashPattern)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the custom line style dash patterns.")

            sizeRow += 1

            '#################################################################################################
            'Calibrate
            '#################################################################################################

            AddCustomSubtotal("Calibrate", Color.Gray, sizeRow + 1, 1)

            ' The Calibrate subtotal is row 24, so XGain, XOffset, YGain and YOffset fill rows 25
            ' to 28.
            sizeRow += 1

            ' XGain

            param = "XGain"

            strValue = "NOT IMPLEMENTED"

            ' Gains and offsets come from the curve's data object and are shown as numbers
            ' converted to text.
            strValue = data.XGain

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "X - strengthening.")

            sizeRow += 1

            ' XOffset

            param = "XOffset"

            strValue = "NOT IMPLEMENTED"

            strValue = data.XOffset

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "X - shift.")

            sizeRow += 1

            ' YGain

            param = "YGain"

            strValue = "NOT IMPLEMENTED"

            strValue = data.YGain

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Y - strengthening.")

            sizeRow += 1

            ' YOffset

            param = "YOffset"

            strValue = "NOT IMPLEMENTED"

            strValue = data.YOffset

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Y - shift.")

            sizeRow += 1


            '#################################################################################################
            'Envelope Curve
            '#################################################################################################

            AddCustomSubtotal("Envelope Curve", Color.Gray, sizeRow + 1, 1)

            ' The Envelope Curve subtotal is row 29, and its five items occupy rows 30 to 34.
            sizeRow += 1

            ' Envelope 

            param = "Display"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(curve.Envelope)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Activates or deactivates the envelope curve.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            ' EnvelopeThreshold 

            param = "Threshold"

            strValue = "NOT IMPLEMENTED"

            ' Threshold and bandwidth, rows 31 and 32, are shown as numbers without a choice list.
            strValue = curve.EnvelopeThreshold

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the threshold envelope curve is to be displayed.")

            sizeRow += 1

            ' Defines the bandwidth to draw a envelope or average curve

            param = "BandWidth"

            strValue = "NOT IMPLEMENTED"

            strValue = curve.BandWidth

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the bandwidth to draw a envelope od average curve.")

            sizeRow += 1

            'Display Average

            param = "Display Average"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(curve.Average)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines whether an average curve is to be displayed instead of a normal curve.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            'Display Average with Threshold

            param = "Display Average with Threshold"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(curve.AverageWithThreshold)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines whether an average curve is to be displayed instead of a normal curve when a defined number of data points is displayed.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            '#################################################################################################
            'Flood
            '#################################################################################################

            AddCustomSubtotal("Flood", Color.Gray, sizeRow + 1, 1)

            ' The Flood subtotal is row 35, so Flood Style is row 36 and Related Value row 37.
            sizeRow += 1

            param = "Flood Style"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetCurvenumFloodStyleStr(curve.FloodStyle)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the flood style.")

            sizeRow += 1

            ' These three entries must match what GetCurvenumFloodStyleVal accepts when row 36 is
            ' written back.
            SetRowInformation(sizeRow, "none|value|curve")

            ' Flood YValue

            param = "Related Value"

            strValue = "NOT IMPLEMENTED"

            strValue = curve.FloodYValue

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Related x-value of flood curve.")

            sizeRow += 1

            param = "Related Curve"

            strValue = "NOT IMPLEMENTED"

            ' A related curve is read only in curve flood style. For any other style, row 38 shows
            ' -1 instead of reading FloodCurve.
            If curve.FloodStyle = TrendViewer3.Net20.CCurveData.enumFloodStyle.fSCurve Then
                strValue = curve.FloodCurve.Index
            Else
                strValue = -1
            End If

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Related curve of flood curve.")

            sizeRow += 1

            'Fill Style

            ' FillStyle Color

            param = "Color"

            strValue = "NOT IMPLEMENTED"

            strValue = m_ColorView.ConvertToString(fill.Color)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 2 & vbTab & vbTab & "Defines the filling Color for the display of the envelope curve.")

            sizeRow += 1

            ' The fill color row, row 39, also stores the ARGB integer in column 4, converted to a
            ' string with CType.
            m_VsFlex.TextMatrix(sizeRow, 4) = CType(fill.Color.ToArgb, String)

            ' FillStyle Solid

            param = "Solid"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(fill.Solid)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the filling style (solid or hatch) for the display of the envelope/flood curve.")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            ' FillStyle HatchStyle

            param = "HatchStyle"

            strValue = "NOT IMPLEMENTED"

            ' Enum.GetName gives the member name of the hatch style. WriteTrendData parses that
            ' name back with Enum.Parse, so the cell must hold an exact member name.
            strValue = System.Enum.GetName(GetType(Drawing2D.HatchStyle), fill.HatchStyle)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the hatch style for the display of the envelope/flood curve.")

            sizeRow += 1

            SetRowInformation(sizeRow, CTrendSettingsConverter.GetStyleComboBoxStr(Of System.Drawing.Drawing2D.HatchStyle))

            ' Priority

            param = "Priority"

            strValue = "NOT IMPLEMENTED"

            ' Priority is row 42, the last Flood item, before the Miscellaneous subtotal at row
            ' 43.
            strValue = curve.Priority

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Priorität der gefluteten Kurve")

            sizeRow += 1

            '#################################################################################################
            'Miscellaneous
            '#################################################################################################

            AddCustomSubtotal("Miscellaneous", Color.Gray, sizeRow + 1, 1)

            sizeRow += 1

            'Text
            param = "Text"

            strValue = "NOT IMPLEMENTED"

            ' The curve text is row 44 and is copied back unchanged.
            strValue = curve.Text

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Description of the curve.")

            sizeRow += 1

            'Related XScale

            param = "Related XScale"

            strValue = "NOT IMPLEMENTED"

            ' The x-scale index is shown as one of the two entries listed below; row 45 is mapped
            ' back with GetXScalesVal.
            strValue = CTrendSettingsConverter.GetXScalesStr(xScale.Index)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Assigns one of the two x-scales to the curve.")

            sizeRow += 1

            SetRowInformation(sizeRow, "1.X-Scale|2.X-Scale")

            'Related YScale

            param = "Related YScale"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetYScalesStr(yScale.Index)
            ' The index is converted to display text and back to a value, and the result is kept
            ' in m_OldYScale. WriteTrendData compares against it to decide whether the
            ' interpolation style is written.
            m_OldYScale = CTrendSettingsConverter.GetYScalesVal(strValue)
            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Assigns one of the two y-scales to the curve.")

            sizeRow += 1

            ' Uses the list built by InitCombosYScale, which is why InitializeClass has to run
            ' before the page is filled.
            SetRowInformation(sizeRow, m_StrComboYScaleColumns)

            'MaxDataSets

            param = "Maximum Datasets"

            strValue = "NOT IMPLEMENTED"

            strValue = -1

            ' The maximum dataset count, row 47, is read back through ValueMatrix.
            strValue = data.MaxDataSets

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the maximum number of curve points that are possible for a curve in the dataset.")

            sizeRow += 1

            'TypeTrendCurve

            param = "Interpolation Style"

            strValue = "NOT IMPLEMENTED"

            ' Interpolation style is row 48. Its text is mapped back by GetInterpolStyleVal,
            ' subject to the y-scale check in WriteTrendData.
            strValue = CTrendSettingsConverter.GetInterpolStyleStr(curve.TypeTrendCurve)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines how the curve points are to be connected.")

            sizeRow += 1

            SetRowInformation(sizeRow, "linear|steps right|centered steps|steps left|binary")

            ' ZoneNames
            param = "TimeZone Name"

            strValue = "NOT IMPLEMENTED"

            strValue = data.TimeZoneName

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Defines the timezone for the x-Values in time format.")

            sizeRow += 1

            ' The time zone choices for row 49 come from the zones the control reports, joined by
            ' GetTimeZoneArrayStr.
            Dim arrTexts() As String = m_TrendViewer.SystemTimeZones

            SetRowInformation(sizeRow, CTrendSettingsConverter.GetTimeZoneArrayStr(arrTexts))

            ' ###########################################################################################
            'Ruler
            ' ###########################################################################################

            AddCustomSubtotal("Ruler", Color.Gray, sizeRow + 1, 1)

            ' The Ruler subtotal is row 50, so the ruler items occupy rows 51 to 57.
            sizeRow += 1

            ' Visible 

            param = "Visible"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(ruler.Visible)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Schaltet die interaktive Bedienung des Lineals durch die Maus ein bzw. aus")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            ' customstyle

            param = "Use Custom Ruler Style"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetBoolStr(ruler.CustomStyle)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Ein- bzw. Ausschalten des benutzerdefinierten Linealstils")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            param = "Rulerview synch"

            strValue = "NOT IMPLEMENTED"

            ' RulerViewSync belongs to the curve, not to the ruler object, although it is listed
            ' in this section as row 53.
            strValue = CTrendSettingsConverter.GetBoolStr(curve.RulerViewSync)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Ein- bzw. Ausschalten des benutzerdefinierten Linealstils")

            sizeRow += 1

            SetRowInformation(sizeRow, "True|False")

            ' LineStyleRuler Color

            param = "Color"

            strValue = "NOT IMPLEMENTED"

            strValue = m_ColorView.ConvertToString(lineStyleRuler.Color)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 2 & vbTab & vbTab & "Farbe für das benutzerdefinierte Lineal")

            sizeRow += 1

            ' As with the curve color, column 4 of the ruler color row receives the converted
            ' color string.
            m_VsFlex.TextMatrix(sizeRow, 4) = strValue

            ' LineStyleRuler Width

            param = "Width"

            strValue = "NOT IMPLEMENTED"

            strValue = lineStyleRuler.Width

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Breite des benutzerdefinierten Lineals")

            sizeRow += 1

            ' LineStyleRuler Style

            param = "Style"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetLineStyleStr(lineStyleRuler.Style)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 1 & vbTab & vbTab & "Legt den Linienstil des benutzerdefinierten Lineals fest")

            sizeRow += 1

            SetRowInformation(sizeRow, CTrendSettingsConverter.GetStyleComboBoxStr(Of System.Drawing.Drawing2D.DashStyle))

            ' LineStyleRuler DashPattern

            param = "DashPattern"

            strValue = "NOT IMPLEMENTED"

            strValue = CTrendSettingsConverter.GetFloatArrayStr(lineStyleRuler.DashPattern)

            m_VsFlex.AddItem(vbTab & param & vbTab & strValue & vbTab & 0 & vbTab & vbTab & "Defines the custom line style dash patterns.")

            sizeRow += 1


            ' The last item, the ruler DashPattern, sits at row 57, which is the final row
            ' WriteTrendData reads.
            Return True
        Catch ex As Exception

            ' Any exception, from the control or a converter, ends filling with False. Rows
            ' already appended stay in the grid.
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Copies grid values back onto the current curve by row position only. k follows the layout
    ''' ReadTrendData produced, and bare increments step over the subtotal rows. Setters run in grid
    ''' order, so a conversion that throws, such as non-numeric text assigned to a numeric property,
    ''' returns False with the earlier properties already changed.
    ''' </summary>
    Protected Overrides Function WriteTrendData() As Boolean
        Try

            ' If not initialized, close
            If IsNotInitialized() = True Then
                ' return false
                Return False
            End If

            ' get current curve
            Dim curve As TrendViewer3.Net20.CTVCurve = m_TrendViewer.GetCurve(CShort(m_CurCurve))

            Dim Lstyle As TrendViewer3.Net20.CTVLineStyle = curve.LineStyle
            Dim symbol As TrendViewer3.Net20.CTVSymbol = curve.Symbol

            Dim auxLineStyle As TrendViewer3.Net20.CTVLineStyle = curve.AuxLineStyle
            Dim data As TrendViewer3.Net20.CTVData = curve.Data
            Dim ruler As TrendViewer3.Net20.CTVRuler = curve.Ruler
            Dim lineStyleRuler As TrendViewer3.Net20.CTVLineStyle = ruler.LineStyle
            Dim fill As TrendViewer3.Net20.CTVFillStyle = curve.FillStyle
            Dim xScale As TrendViewer3.Net20.CTVXScale = curve.XScale
            Dim yScale As TrendViewer3.Net20.CTVYScale = curve.YScale
            ' k starts on the Accessibility subtotal at row 1, and the increment moves it to
            ' Enabled at row 2.
            Dim k As Integer = 1
            k = k + 1
            ' enable
            curve.Enabled = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1
            ' Visible
            curve.Visible = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1
            ' Moveable
            curve.Moveable = CTrendSettingsConverter.GetCurveMoveTypesVal(m_VsFlex.TextMatrix(k, 2))
            ' These two steps move past Moveable at row 4 and over the Appearance subtotal at row
            ' 5, so line color is read from row 6.
            k = k + 1
            k = k + 1

            '----------------------------------------------------------------------
            '           Appearance
            '----------------------------------------------------------------------


            ' LineStyle Color
            Lstyle.Color() = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(k, 2))
            ' Width at row 7 is assigned straight from the cell text by implicit conversion. Text
            ' that is not a number throws, and the method returns False.
            k = k + 1

            ' LineStyle Width 
            Lstyle.Width() = m_VsFlex.TextMatrix(k, 2)
            k = k + 1

            ' LineStyle Style 
            Lstyle.Style() = CTrendSettingsConverter.GetLineStyleObj(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            ' LineStyle DashPattern 
            Lstyle.DashPattern() = CTrendSettingsConverter.GetStringFromFloatArray(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            ' Symbol Value
            symbol.Value() = CTrendSettingsConverter.GetCurveSymbolsVal(m_VsFlex.TextMatrix(k, 2))
            ' Rows 11 and 13 are read with ValueMatrix, while User Symbol at row 12 is taken as
            ' raw text.
            k = k + 1

            ' Symbol factor
            symbol.Factor() = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            'Symbol UserSymbol               
            curve.UserSymbol = m_VsFlex.TextMatrix(k, 2)
            k = k + 1

            'SymbolStep
            curve.SymbolStep() = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            'DrawSymbolAlways
            curve.DrawSymbolAlways() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            'DrawSymbolWithCurveColor
            curve.DrawSymbolWithCurveColor() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            ' k reaches 16, the Auxiliary Lines subtotal, and the bare increment after it moves on
            ' to AuxLine 1 at row 17.
            k = k + 1

            '----------------------------------------------------------------------
            '           Auxiliary Lines
            '----------------------------------------------------------------------

            ' auxiliary line
            k = k + 1

            'AuxLineUpper
            curve.SetAuxValue(TrendViewer3.Net20.enumCurveAuxLine.crvAuxLineFirst, m_VsFlex.ValueMatrix(k, 2))
            k = k + 1

            'AuxLineLower
            curve.SetAuxValue(TrendViewer3.Net20.enumCurveAuxLine.crvAuxLineSecond, m_VsFlex.ValueMatrix(k, 2))
            k = k + 1

            ' Visible
            curve.SetAuxVisible(TrendViewer3.Net20.enumCurveAuxLine.crvAuxLineFirst, CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2)))
            ' The same Visible cell, row 19, is applied to the second auxiliary line as well,
            ' keeping both lines in step.
            curve.SetAuxVisible(TrendViewer3.Net20.enumCurveAuxLine.crvAuxLineSecond, CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2)))
            k = k + 1

            ' LineStyle Color
            auxLineStyle.Color() = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            ' LineStyle Width
            auxLineStyle.Width() = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            ' LineStyle Style 
            auxLineStyle.Style() = CTrendSettingsConverter.GetLineStyleObj(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            'LineStyle DashPattern 
            auxLineStyle.DashPattern() = CTrendSettingsConverter.GetStringFromFloatArray(m_VsFlex.TextMatrix(k, 2))
            ' Row 24, the Calibrate subtotal, is skipped by the next increment, and XGain is read
            ' from row 25.
            k = k + 1

            '----------------------------------------------------------------------
            '           Calibrate
            '----------------------------------------------------------------------

            ' Calibrate
            k = k + 1

            ' XGain
            data.XGain() = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            ' XOffset
            data.XOffset() = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            ' YGain
            data.YGain() = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            'YOffset
            data.YOffset() = m_VsFlex.ValueMatrix(k, 2)
            ' Row 29, the Envelope Curve subtotal, is skipped, and Display is read from row 30.
            k = k + 1

            '----------------------------------------------------------------------
            '           Envelope Curve
            '----------------------------------------------------------------------

            k = k + 1

            ' Envelope
            curve.Envelope() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            ' Threshold and bandwidth, rows 31 and 32, are assigned from raw cell text by implicit
            ' conversion.
            k = k + 1

            'EnvelopeThreshold
            curve.EnvelopeThreshold = m_VsFlex.TextMatrix(k, 2)
            k = k + 1

            'BandWidth
            curve.BandWidth = m_VsFlex.TextMatrix(k, 2)
            k = k + 1

            'Average

            curve.Average() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            'AverageWithThreshold
            curve.AverageWithThreshold() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            ' Row 35, the Flood subtotal, is skipped, and flood style is read from row 36.
            k = k + 1

            '----------------------------------------------------------------------
            '           Flood 
            '----------------------------------------------------------------------

            k = k + 1

            'FloodStyle
            curve.FloodStyle() = CTrendSettingsConverter.GetCurvenumFloodStyleVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            'FloodYValue
            curve.FloodYValue() = m_VsFlex.ValueMatrix(k, 2)
            ' FloodStyle was assigned just above, so the check below sees the edited style. The
            ' Related Curve cell, row 38, is used only for curve flooding and is ignored for the
            ' other styles.
            k = k + 1

            'FloodCurve
            If curve.FloodStyle = TrendViewer3.Net20.CCurveData.enumFloodStyle.fSCurve Then
                ' The cell number is taken as a curve index for GetCurve; CShort throws for values
                ' outside the Int16 range.
                Dim c As Integer = m_VsFlex.ValueMatrix(k, 2)
                Dim curveRelated As TrendViewer3.Net20.CTVCurve = m_TrendViewer.GetCurve(CShort(c))
                curve.FloodCurve = curveRelated
            End If
            k = k + 1

            ' FillColor
            fill.Color() = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            ' Solid
            fill.Solid() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            ' Hatchstyle
            fill.HatchStyle() = [System].Enum.Parse(GetType(Drawing2D.HatchStyle), m_VsFlex.TextMatrix(k, 2))
            ' Enum.Parse needs a member name of HatchStyle, case-sensitive by default. Other text
            ' throws ArgumentException, and the method returns False.
            k = k + 1

            'priority
            curve.Priority() = m_VsFlex.ValueMatrix(k, 2)
            ' Row 43, the Miscellaneous subtotal, is skipped, and Text is read from row 44.
            k = k + 1

            '----------------------------------------------------------------------
            '           Miscellaneous
            '----------------------------------------------------------------------

            k = k + 1

            'Text
            curve.Text() = m_VsFlex.TextMatrix(k, 2)
            k = k + 1

            'Related XScale
            xScale = m_TrendViewer.GetXScale(CTrendSettingsConverter.GetXScalesVal(m_VsFlex.TextMatrix(k, 2)))
            ' The combo text at row 45 is mapped to a scale index, and the scale object the
            ' control returns is attached to the curve.
            curve.XScale() = xScale
            k = k + 1

            'Related YScale
            yScale = m_TrendViewer.GetYScale(CTrendSettingsConverter.GetYScalesVal(m_VsFlex.TextMatrix(k, 2)))
            ' Y keeps the index of the newly chosen y-scale for the interpolation check further
            ' down.
            Dim Y As Integer = yScale.Index
            curve.YScale() = yScale
            k = k + 1

            'MaxDataSets
            data.MaxDataSets = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            'TypeTrendCurve
            If m_OldYScale = Y Then
                ' The interpolation style at row 48 is applied only when Y equals the value
                ' recorded by ReadTrendData. After a y-scale change in the same edit, this cell is
                ' not applied.
                curve.TypeTrendCurve() = CTrendSettingsConverter.GetInterpolStyleVal(m_VsFlex.TextMatrix(k, 2))
            End If
            k = k + 1

            ' ZoneNames
            data.TimeZoneName() = m_VsFlex.TextMatrix(k, 2)
            ' Row 50, the Ruler subtotal, is skipped, and ruler Visible is read from row 51.
            k = k + 1


            '----------------------------------------------------------------------
            '           Ruler
            '----------------------------------------------------------------------

            k = k + 1

            'ruler : Visible
            ruler.Visible() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1


            'ruler : CustomStyle
            ruler.CustomStyle() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            ' RulerViewSync at row 53 is set on the curve, matching where ReadTrendData took it
            ' from.
            k = k + 1

            ' RulerViewSync
            curve.RulerViewSync() = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(k, 2))
            k = k + 1


            ' LineStyleRuler Color
            lineStyleRuler.Color() = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            ' LineStyleRuler Width
            lineStyleRuler.Width() = m_VsFlex.ValueMatrix(k, 2)
            k = k + 1

            ' LineStyleRuler Style 
            lineStyleRuler.Style() = CTrendSettingsConverter.GetLineStyleObj(m_VsFlex.TextMatrix(k, 2))
            k = k + 1

            'LineStyleRuler DashPattern 
            lineStyleRuler.DashPattern() = CTrendSettingsConverter.GetStringFromFloatArray(m_VsFlex.TextMatrix(k, 2))
            ' k ends at 58, one past the last row the page lays out.
            k = k + 1

            ' update properties 
            UpdatePropertyPage(m_CurCurve)

            ' The page has been rebuilt through UpdatePropertyPage for the same curve index. The
            ' refresh result does not change the value returned here.
            Return True

        Catch ex As Exception

            ' When the method returns False, properties set before the failing row remain on the
            ' curve and no refresh takes place.
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Shadows hides the base InitializeClass, so this version runs only when it is called through
    ''' a CFxPageCurveX reference. It builds the y-scale choice string first and then passes every
    ''' argument on to the base class.
    ''' </summary>
    Public Shadows Function InitializeClass(ByRef VSFlexCtrl As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, _
ByRef colorDlg As System.Windows.Forms.ColorDialog, _
ByRef fontDlg As System.Windows.Forms.FontDialog, _
ByRef openFileDlg As System.Windows.Forms.OpenFileDialog, _
ByRef trendObj As trendviewer.TrendViewer) As Boolean

        Try
            '  Initialize combo boxes gets the combobox strings of the trend viewer options
            InitCombosYScale(trendObj)
            ' The base result becomes the return value. An exception in either step returns False
            ' instead.
            Return MyBase.InitializeClass(VSFlexCtrl, colorDlg, fontDlg, openFileDlg, trendObj)
        Catch ex As Exception
            Return False
        End Try

    End Function

#End Region


#Region "   Public "

    ''' <summary>
    ''' Initialize property page, set inits to member variables
    ''' </summary>
    ''' <param name="subItemIndex">CurveIndex</param>
    Public Overrides Function UpdatePropertyPage(ByVal subItemIndex As Integer) As Boolean
        ' Selects the curve the page shows. The index is stored in m_CurCurve, which both
        ' ReadTrendData and WriteTrendData read, and InitPropPage then rebuilds the page. When the
        ' page is not initialized, the stored index stays unchanged and False is returned.
        Try
            ' If not initialized, close
            If IsNotInitialized() = True Then
                ' return false
                Return False
            End If

            ' update inits
            m_CurCurve = subItemIndex

            ' init property page
            Return InitPropPage()
        Catch ex As Exception
            ' An exception while storing the index or rebuilding the page is reported only as
            ' False.
            Return False
        End Try

    End Function

#End Region

End Class
