' Fills a property grid with the trend control's general settings and writes edited grid values
' back to the control. ReadTrendData appends one tab-separated row per setting under four subtotal
' headings. WriteTrendData walks the same row indices in the same order, so the two must stay in
' step: adding, removing or moving a row in one needs the same change in the other. Values are
' converted to and from cell text through m_ColorView and CTrendSettingsConverter. The lasso
' choice is kept in a field between the two calls, because the control stores zooming and lasso
' together as one Zoom value.
Imports System.Drawing.Drawing2D
Imports TrendViewer3.Net20

Public Class CFxPageGeneral
    Inherits CFxPageTrend
    ''' <summary>
    ''' Lasso state captured by ReadTrendData and used by WriteTrendData to rebuild Zoom. The
    ''' control has no separate lasso property, so the last known choice has to survive between the
    ''' two calls.
    ''' </summary>
    Private m_LassoZoomActive As Boolean = False

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds the grid rows from the current control settings and returns True. Returns False if
    ''' the page is not initialized or any step throws. Row layout, with row 0 above the first
    ''' subtotal: Appearance subtotal 1, colors 2-5, Auxiliary Lines subtotal 6, aux-line rows 7-12,
    ''' Interaction subtotal 13, rows 14-18, Miscellaneous subtotal 19, rows 20-26.
    ''' </summary>
    Protected Overrides Function ReadTrendData() As Boolean
        Try
            If (IsNotInitialized()) Then
                Return False
            End If
            ' Fetched once and read for the aux lines' color, width, style and dash pattern.
            Dim trendAuxLineStyle As TrendViewer3.Net20.CTVLineStyle = m_TrendViewer.TrendAuxLineStyle
            ' rpos tracks the index of the most recently added row, counting each subtotal as one
            ' row, so TextMatrix and SetRowInformation can address the row just added. It is
            ' sometimes bumped before AddItem and sometimes after, but after each increment it
            ' equals the new row's index.
            Dim rpos As Integer = 0
            Dim grp As String = String.Empty
            Dim par As String = String.Empty
            ' layouts
            AddCustomSubtotal("Appearance", Color.Gray, 1, 1)
            ' loop
            'BackColor
            rpos += 1
            grp = "BackColor"
            par = "NOT IMPLEMENTED"
            par = m_ColorView.ConvertToString(m_TrendViewer.BackColor)
            ' Each row is tab-separated: column 0 empty, the name in column 1, the displayed value
            ' in column 2, and a code in column 3. The code is 2 on color rows, 1 on True/False
            ' and list rows, and 0 on free-text numbers. Column 4 is left empty and the
            ' description goes in column 5.
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 2 & vbTab & vbTab & "Background color of the Trend Control.")
            rpos += 1
            ' Column 4 of each color row keeps the ARGB integer as text beside the display string;
            ' for example, opaque white is stored as -1.
            m_VsFlex.TextMatrix(rpos, 4) = CStr(m_TrendViewer.BackColor.ToArgb())
            'ForeColor
            grp = "ForeColor"
            par = "NOT IMPLEMENTED"
            par = m_ColorView.ConvertToString(m_TrendViewer.ForeColor)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 2 & vbTab & vbTab & "Defines the forecolor of the Trend Control.")
            rpos += 1
            m_VsFlex.TextMatrix(rpos, 4) = CStr(m_TrendViewer.ForeColor.ToArgb())
            'TrendBackColor
            grp = "TrendBackColor"
            par = "NOT IMPLEMENTED"
            par = m_ColorView.ConvertToString(m_TrendViewer.TrendBackColor)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 2 & vbTab & vbTab & "Backcolor of the Trend Window.")
            rpos += 1
            m_VsFlex.TextMatrix(rpos, 4) = CStr(m_TrendViewer.TrendBackColor.ToArgb())
            'TrendAuxLinesColor
            Dim auxLineColor As Color = trendAuxLineStyle.Color
            grp = "TrendAuxLinesColor"
            par = "NOT IMPLEMENTED"
            par = m_ColorView.ConvertToString(auxLineColor)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 2 & vbTab & vbTab & "Defines the color of the auxiliary lines in the trend window.")
            rpos += 1
            m_VsFlex.TextMatrix(rpos, 4) = CStr(auxLineColor.ToArgb())
            'AuxLines
            AddCustomSubtotal("Auxiliary Lines", Color.Gray, rpos + 1, 1)
            'TrendAuxLinesStart
            ' layouts
            rpos += 1
            ' The aux-line numbers are plain text (code 0) and are parsed back with CShort on
            ' write, so they must fit in a Short.
            grp = "Start"
            par = "NOT IMPLEMENTED"
            par = CStr(m_TrendViewer.TrendAuxLinesStart)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 0 & vbTab & vbTab & "Defines the start value of the auxiliary lines in the trend window.")
            'TrendAuxLinesCount
            rpos += 1
            grp = "Count"
            par = "NOT IMPLEMENTED"
            par = CStr(m_TrendViewer.TrendAuxLinesCount)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 0 & vbTab & vbTab & "Defines the count of the auxiliary lines in the trend window.")
            'TrendAuxLinesStep
            rpos += 1
            grp = "Step in %"
            par = "NOT IMPLEMENTED"
            par = CStr(m_TrendViewer.TrendAuxLinesStep)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 0 & vbTab & vbTab & "Defines the step width of the Trend Window division by auxiliary lines in percentage to the height of the trend window.")
            'TrendAuxLinesWidth
            Dim lineWidth As Short = trendAuxLineStyle.Width
            rpos += 1
            grp = "Width"
            par = "NOT IMPLEMENTED"
            par = CStr(lineWidth)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 0 & vbTab & vbTab & "Defines the line width of the auxiliary lines of the Trend.")
            'TrendAuxLinesStyle
            Dim lineStyle As Integer = CInt(trendAuxLineStyle.Style)
            rpos += 1
            grp = "Style"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetLineStyleStr(CType(lineStyle, DashStyle))
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Defines the line style of the auxilary lines of the Trend.")
            rpos += 1
            SetRowInformation(rpos, CTrendSettingsConverter.GetStyleComboBoxStr(Of DashStyle)())
            'DashPattern
            grp = "DashPattern"
            par = "NOT IMPLEMENTED"
            ' The dash pattern is shown as the converter's text form of the float array and is
            ' parsed back by GetStringFromFloatArray in WriteTrendData.
            par = CTrendSettingsConverter.GetFloatArrayStr(trendAuxLineStyle.DashPattern)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 0 & vbTab & vbTab & "Defines the custom line style dash patterns.")
            rpos += 1
            'IN 
            ' layouts
            AddCustomSubtotal("Interaction", Color.Gray, rpos + 1, 1)
            ' rpos now points at the Interaction subtotal, row 13, so the Enabled row lands at 14.
            rpos += 1

            'Enabled
            grp = "Enabled"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.Interactive)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Activates or deactivates the interactive change of the display area via mouse control.")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            grp = "ReleaseKey"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.ReleaseKey)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Defines whether the interactive scale positioning can be activated or deactivated by mouse move.")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            'Zoom
            Dim isEnabled As Boolean = CInt(m_TrendViewer.Zoom) > 0
            grp = "Zooming"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetBoolStr(isEnabled)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Activates or deactivates the zoom or lasso zoom function of the Trend Window via which the portion displayed in the Trend Window can be adjusted directly using the mouse.")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            'Zoom
            m_LassoZoomActive = m_TrendViewer.Zoom = enumTrendZoom.tzLassoZoom
            grp = "Lasso Zoom"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetBoolStr(m_LassoZoomActive)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "If this property is set to TRUE lasso zoom is used within the trend window.")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            'Crosshair
            Dim crosshair As TrendViewer3.Net20.CTVCrosshair = m_TrendViewer.Crosshair
            grp = "Crosshair"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetBoolStr(crosshair.Enabled)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Activates or deactivates the crosshair function of the Trend Window")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            ' MISC
            ' layouts
            AddCustomSubtotal("Miscellaneous", Color.Gray, rpos + 1, 1)
            rpos += 1

            ' loop
            'Rotated
            grp = "Rotated"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.Rotated)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Vertical orientation of the x-scale with the scale minimum at the bottom. This type of Trend can be produced by setting Rotated to TRUE.")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            'StripChartsStyle
            grp = "Strip Chart Style"
            par = "NOT IMPLEMENTED"
            ' The strip style enum is passed to the converter as an Integer. The list offers codes
            ' 0 to 3, and GetStripChartStyleVal turns the chosen text back into a number on write.
            par = CTrendSettingsConverter.GetStripChartStyleStr(CInt(m_TrendViewer.StripChartsStyle))
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "This property is provided to reconfigure the Trend Control such that strip charts can be displayed.")
            rpos += 1
            SetRowInformation(rpos, "0 - No strip charts|1 - strip charts at the left|2 - strip charts at the right|3 - strip charts at both sides")
            'Orientation
            Dim trendWindowOrientation As Integer = 0
            grp = "Orientation mode"
            ' Orientation is taken as an Integer for the converter, and the two list entries are
            ' the names the converter reads back in WriteTrendData.
            trendWindowOrientation = m_TrendViewer.Orientation
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetOrientationStr(trendWindowOrientation)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Defines the orientation of the trend window.")
            rpos += 1
            SetRowInformation(rpos, "Classic|Fixed curve window")
            '  TrendWindow

            Dim trendLeft As Integer, trendTop As Integer, trendWidth As Integer, trendHeight As Integer
            ' GetTrendWindow returns the window rectangle through the four variables. The raw
            ' integers go straight into column 2 of rows 23-26, and WriteTrendData reads them back
            ' with ValueMatrix.
            m_TrendViewer.GetTrendWindow(trendLeft, trendTop, trendWidth, trendHeight)
            grp = "Trend Window left"
            m_VsFlex.AddItem(vbTab & grp & vbTab & trendLeft & vbTab & 1 & vbTab & vbTab & "Defines the orientation of the trend window.")
            rpos += 1
            grp = "Trend Window top"
            m_VsFlex.AddItem(vbTab & grp & vbTab & trendTop & vbTab & 1 & vbTab & vbTab & "Defines the orientation of the trend window.")
            rpos += 1
            grp = "Trend Window width"
            m_VsFlex.AddItem(vbTab & grp & vbTab & trendWidth & vbTab & 1 & vbTab & vbTab & "Defines the orientation of the trend window.")
            rpos += 1
            grp = "Trend Window height"
            m_VsFlex.AddItem(vbTab & grp & vbTab & trendHeight & vbTab & 1 & vbTab & vbTab & "Defines the orientation of the trend window.")
            rpos += 1
            ' rpos ends at 26, the Trend Window height row.
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies grid column 2 back to the control in the row order ReadTrendData produced. rpos
    ''' starts at 1, the Appearance subtotal, and each later subtotal row is skipped with a bare
    ''' increment. Properties are assigned one by one, so a failure partway returns False with the
    ''' earlier properties already changed; CShort on non-numeric text or on a value above 32767 is
    ''' one such failure.
    ''' </summary>
    Protected Overrides Function WriteTrendData() As Boolean
        Try
            If (IsNotInitialized()) Then
                Return False
            End If
            Dim trendAuxLineStyle As TrendViewer3.Net20.CTVLineStyle = m_TrendViewer.TrendAuxLineStyle
            Dim rpos As Integer = 1
            ' loop
            'BackColor
            rpos += 1
            m_TrendViewer.BackColor = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(rpos, 2))
            'ForeColor
            rpos += 1
            m_TrendViewer.ForeColor = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(rpos, 2))
            'TrendBackColor
            rpos += 1
            m_TrendViewer.TrendBackColor = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(rpos, 2))
            'TrendAuxLinesColor
            rpos += 1
            trendAuxLineStyle.Color = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(rpos, 2))
            ' layouts
            rpos += 1
            'AuxLinesStart
            rpos += 1
            ' Row 7; the bare increment before it stepped over the Auxiliary Lines subtotal at row
            ' 6.
            m_TrendViewer.TrendAuxLinesStart = CShort(m_VsFlex.TextMatrix(rpos, 2))
            ' loop
            'TrendAuxLinesCount
            rpos += 1
            m_TrendViewer.TrendAuxLinesCount = CShort(m_VsFlex.TextMatrix(rpos, 2))
            'TrendAuxLinesStep
            rpos += 1
            m_TrendViewer.TrendAuxLinesStep = CShort(m_VsFlex.TextMatrix(rpos, 2))
            'TrendAuxLinesWidth
            rpos += 1
            trendAuxLineStyle.Width = CShort(m_VsFlex.TextMatrix(rpos, 2))
            'TrendAuxLinesStyle
            rpos += 1
            trendAuxLineStyle.Style = CTrendSettingsConverter.GetLineStyleObj(m_VsFlex.TextMatrix(rpos, 2))
            'DashPattern
            rpos += 1
            ' Parses the dash text back into the pattern, the reverse of the GetFloatArrayStr call
            ' on read.
            trendAuxLineStyle.DashPattern = CTrendSettingsConverter.GetStringFromFloatArray(m_VsFlex.TextMatrix(rpos, 2))
            ' IN
            ' layouts
            rpos += 1
            ' loop
            'Enabled
            rpos += 1
            ' Row 14, just after the Interaction subtotal at row 13.
            m_TrendViewer.Interactive = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            'ReleaseKey
            rpos += 1
            m_TrendViewer.ReleaseKey = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            'Zoom
            rpos += 1
            ' Zoom is set in two passes. First the Zooming row is combined with the lasso flag
            ' left by the previous read or write. Then the Lasso Zoom row replaces the flag, and
            ' if Zoom is above zero (the same test ReadTrendData uses), Zoom is set again with the
            ' new flag. Example: Zooming True and Lasso Zoom changed from False to True gives
            ' tzZoom first and tzLassoZoom second. Otherwise the lasso choice is only kept in the
            ' field.
            Dim isZoomEnabled As Boolean = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            m_TrendViewer.Zoom = IIf(isZoomEnabled, IIf(m_LassoZoomActive, enumTrendZoom.tzLassoZoom, enumTrendZoom.tzZoom), enumTrendZoom.tzNoZoom)
            rpos += 1
            m_LassoZoomActive = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            If CInt(m_TrendViewer.Zoom) > 0 Then
                ' set lasso once again
                m_TrendViewer.Zoom = IIf(m_LassoZoomActive, enumTrendZoom.tzLassoZoom, enumTrendZoom.tzZoom)
            End If
            'Crosshair
            Dim crosshair As TrendViewer3.Net20.CTVCrosshair = m_TrendViewer.Crosshair
            rpos += 1
            crosshair.Enabled = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            ' MISC
            ' layouts
            rpos += 1
            ' loop
            'Rotated
            rpos += 1
            ' Row 20, just after the Miscellaneous subtotal at row 19.
            m_TrendViewer.Rotated = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            'StripChartsStyle
            rpos += 1
            m_TrendViewer.StripChartsStyle = CType(CTrendSettingsConverter.GetStripChartStyleVal(m_VsFlex.TextMatrix(rpos, 2)), enumStripChartsStyle)
            'Orientation
            Dim trendWinOrientation As String = String.Empty
            rpos += 1
            trendWinOrientation = m_VsFlex.TextMatrix(rpos, 2)
            ' The orientation text is turned back into a number by the converter and narrowed to
            ' Short for the control.
            m_TrendViewer.Orientation = CType(CTrendSettingsConverter.GetOrientationVal(trendWinOrientation), Short)
            ' Left
            'TrendWindowLeft
            Dim trendLeft As Integer, trendTop As Integer, trendWidth As Integer, trendHeight As Integer
            rpos += 1
            ' The window values are read numerically through ValueMatrix and collected first,
            ' because SetTrendWindow takes all four at once.
            trendLeft = CInt(m_VsFlex.ValueMatrix(rpos, 2))
            'Top
            rpos += 1
            trendTop = CInt(m_VsFlex.ValueMatrix(rpos, 2))
            'Width
            rpos += 1
            trendWidth = CInt(m_VsFlex.ValueMatrix(rpos, 2))
            'Height
            rpos += 1
            trendHeight = CInt(m_VsFlex.ValueMatrix(rpos, 2))
            rpos += 1
            m_TrendViewer.SetTrendWindow(trendLeft, trendTop, trendWidth, trendHeight)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
