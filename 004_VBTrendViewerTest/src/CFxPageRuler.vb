' Shows the trend control's ruler settings in the property grid and writes edits back.
' ReadTrendData lays out rows under three subtotals, and WriteTrendData reads column 2 of the same
' rows in the same order, so both need matching changes if a row is added or moved. Visibility and
' custom style are set on the ruler itself, while color, width, style and dash pattern are set on
' its line style object.
Imports System.Drawing.Drawing2D
Imports TrendViewer3.Net20

Public Class CFxPageRuler
    Inherits CFxPageTrend

    ''' <summary>
    ''' Row layout: Accessibility subtotal 1, Enabled 2, Appearance subtotal 3, RulerColor 4,
    ''' Miscellaneous subtotal 5, then Custom Ruler Style 6, Line Width 7, Line Style 8 and
    ''' DashPattern 9. Returns False if the page is not initialized or on any exception.
    ''' </summary>
    Protected Overrides Function ReadTrendData() As Boolean
        Try
            If (IsNotInitialized()) Then
                Return False
            End If
            Dim trendRuler As CTVRuler = m_TrendViewer.Ruler
            Dim rulerLineStyle As TrendViewer3.Net20.CTVLineStyle = trendRuler.LineStyle
            Dim rpos As Integer = 0
            Dim grp As String = String.Empty
            Dim par As String = String.Empty
            ' layouts
            AddCustomSubtotal("Accessibility", Color.Gray, 1, 1)
            ' loop
            '  Visible
            rpos += 1
            grp = "Enabled"
            par = "NOT IMPLEMENTED"
            ' The Enabled row shows and sets the ruler's Visible property.
            par = CTrendSettingsConverter.GetBoolStr(trendRuler.Visible)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Activates or deactivates the interactive use of the ruler via mouse application.")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            ' layouts
            AddCustomSubtotal("Appearance", Color.Gray, rpos + 1, 1)
            ' loop
            'RulerColor
            rpos += 1
            grp = "RulerColor"
            par = "NOT IMPLEMENTED"
            par = m_ColorView.ConvertToString(rulerLineStyle.Color)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 2 & vbTab & vbTab & "Defines the background color of the data window as well as the display window for the ruler.")
            rpos += 1
            ' Column 4 of the color row receives the same display string as column 2, not an ARGB
            ' integer as on the general page.
            m_VsFlex.TextMatrix(rpos, 4) = par
            ' layouts
            AddCustomSubtotal("Miscellaneous", Color.Gray, rpos + 1, 1)
            'CustomStyle
            rpos += 1
            grp = "Custom Ruler Style"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetBoolStr(trendRuler.CustomStyle)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Activates or deactivates the user-defined ruler style.")
            rpos += 1
            SetRowInformation(rpos, "True|False") '  sets object type
            'RulerLineWidth
            grp = "Line Width"
            par = "NOT IMPLEMENTED"
            par = CStr(rulerLineStyle.Width)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Defines the line width of the user-defined ruler.")
            'RulerLineStyle
            rpos += 1
            grp = "Line Style"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetLineStyleStr(rulerLineStyle.Style)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 1 & vbTab & vbTab & "Defines the line style of the user-defined ruler.")
            rpos += 1
            SetRowInformation(rpos, CTrendSettingsConverter.GetStyleComboBoxStr(Of DashStyle)())
            'DashPattern
            grp = "DashPattern"
            par = "NOT IMPLEMENTED"
            par = CTrendSettingsConverter.GetFloatArrayStr(rulerLineStyle.DashPattern)
            m_VsFlex.AddItem(vbTab & grp & vbTab & par & vbTab & 0 & vbTab & vbTab & "Defines the custom line style dash patterns.")
            rpos += 1
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads rows 2, 4, 6, 7, 8 and 9, stepping over subtotal rows 3 and 5 with bare increments
    ''' from a start of 1. A failed conversion returns False after the earlier properties have
    ''' already been set.
    ''' </summary>
    Protected Overrides Function WriteTrendData() As Boolean
        Try
            If (IsNotInitialized()) Then
                Return False
            End If
            Dim trendRuler As CTVRuler = m_TrendViewer.Ruler
            Dim rulerLineStyle As TrendViewer3.Net20.CTVLineStyle = trendRuler.LineStyle
            Dim rpos As Integer = 1
            ' layouts
            'VISIBLE
            rpos += 1
            trendRuler.Visible = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            ' layouts
            rpos += 1
            'RulerColor
            rpos += 1
            rulerLineStyle.Color = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(rpos, 2))
            ' layouts
            rpos += 1
            'CustomStyle
            rpos += 1
            trendRuler.CustomStyle = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(rpos, 2))
            'RulerLineWidth
            rpos += 1
            ' The width is read numerically through ValueMatrix and narrowed with CShort, which
            ' throws for values outside the Short range.
            rulerLineStyle.Width = CShort(m_VsFlex.ValueMatrix(rpos, 2))
            'RulerLineStyle
            rpos += 1
            rulerLineStyle.Style = CTrendSettingsConverter.GetLineStyleObj(m_VsFlex.TextMatrix(rpos, 2))
            'DashPattern
            rpos += 1
            ' Parses the dash text back into the pattern, the reverse of GetFloatArrayStr on read.
            rulerLineStyle.DashPattern = CTrendSettingsConverter.GetStringFromFloatArray(m_VsFlex.TextMatrix(rpos, 2))
            rpos += 1
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
