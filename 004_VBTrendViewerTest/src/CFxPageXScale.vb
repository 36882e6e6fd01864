' Shows the settings of one x-scale of the trend viewer as rows in an editable grid, and copies
' edited values from that grid back onto the scale. UpdatePropertyPage picks the scale index and
' hands off to the base page's InitPropPage. ReadTrendData fetches that scale through GetXScale
' and appends one row per property under gray subtotal headings. WriteTrendData fetches the same
' scale again and reads column 2 back by fixed row indexes. The two methods share m_CurScale and
' an implicit row layout (headings at rows 1, 4, 7, 15, 27, 29 and 38), so any row added, removed
' or moved in one must be mirrored in the other.
Option Strict On
Option Explicit On
Imports C1.Win.C1FlexGrid.Classic
Imports C1.Win.C1FlexGrid
Imports TrendViewer3.Net20
Imports System.Drawing.Drawing2D

''' <summary>
''' TrendControl-Testklasse zum Testen der X-Scales
''' Mit Hilfe dieser Klasse wird ein FlexGrid benutzt, um die Eigenschaften der
''' X-Scales zu bearbeiten.
''' </summary>
Public Class CFxPageXScale
	Inherits CFxPageTrend

       ''' <summary>
       ''' Index of the x-scale being edited. UpdatePropertyPage sets it, and both ReadTrendData and
       ''' WriteTrendData pass it to GetXScale after narrowing it to Integer. It starts at 0, so the
       ''' first scale is used until another index is set.
       ''' </summary>
       Private m_CurScale As Long = 0
       Public Sub New()
       End Sub

       ''' <summary>
       ''' Accepts only the indexes 0 and 1, so for example 2 or -1 make it return False. The
       ''' comparison cannot realistically throw, so the Catch branch only guards the same False
       ''' result.
       ''' </summary>
       Private Function IsValidXScaleId() As Boolean
           Try
               'We have no methods to check the count of all existing x-scales. We just assume
               'that two of them exist.
               Return m_CurScale >= 0 And m_CurScale <= 1
           Catch ex As Exception
               Return False
           End Try
       End Function


       ''' <summary>
       ''' Erzeugt die Daten für die Tabelle im Grid
       ''' </summary>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Protected Overrides Function ReadTrendData() As Boolean
           ' Fills the grid with one row per x-scale property, in a fixed order that
           ' WriteTrendData depends on. Each row is appended with AddItem, and choice lists are
           ' attached afterwards by row index. It returns True only when every row was added.
           Dim iRow As Int32
           Dim sRowName As String
           Dim sValue As String
           Dim bValue As Boolean
           Dim value As Double
           Dim iValue As Int32
           Dim lVal As Int64
           Dim objScale As CTVXScale
           Dim lineStyle As CTVLineStyle
           Dim pos As CTVPosition
           Dim r As CTVRange
           Dim timeZones As String()
           Try
               ' With no trend viewer or grid ready there is nothing to read, so no rows are added
               ' and the caller sees False.
               If IsNotInitialized() Then Return False
               ' The line style, range and position objects are read once here and reused for all
               ' the rows below.
               objScale = m_TrendViewer.GetXScale( _
                       CType(m_CurScale, Integer))
               lineStyle = objScale.AuxLineStyle
               r = objScale.Range
               pos = objScale.Position
               ' iRow tracks the grid index of the row just appended, so SetRowInformation and
               ' TextMatrix can address that row. Some blocks raise it before AddItem and some
               ' after, but after each block it equals the index of the last added row.
               iRow = 0
               sRowName = System.String.Empty
               sValue = System.String.Empty
               iValue = 0

               ' =============================================================================================
               AddCustomSubtotal("Accessibility", Color.Gray, 1, 1)
               ' =============================================================================================

               'Enabled
               iRow = iRow + 1
               bValue = False
               sRowName = "Enabled"
               bValue = objScale.Enabled
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetBoolStr(bValue)
               ' AddItem splits the string at tabs into columns. Column 0 is empty, column 1 holds
               ' the name, column 2 the value (the column WriteTrendData reads), column 3 a
               ' numeric code, column 4 is empty and column 5 holds the help text.
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                  CStr(1) & vbTab & vbTab & "Activates or deactivates an x-scale.")
               'Rowinformation setzen
               iRow = iRow + 1
               ' Trace: the Accessibility heading sits at row 1, the Enabled row is appended as
               ' row 2, and iRow becomes 2 here, so the True|False list is attached to the Enabled
               ' row.
               Call SetRowInformation(iRow, "True|False")

               'Visible
               sRowName = "Visible"
               bValue = objScale.Visible
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetBoolStr(bValue)
               ' Code 1 in column 3 is used on each row that also receives a SetRowInformation
               ' choice list, as here for Visible at row 3.
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Display or hide the x-scale.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "True|False")

               ' =============================================================================================
               AddCustomSubtotal("Appearance", Color.Gray, iRow + 1, 1)
               ' =============================================================================================

               'Color
               iRow = iRow + 1
               ' The Appearance heading went in at iRow + 1 = 4, and iRow is now 4, so ForeColor
               ' is appended as row 5. WriteTrendData skips heading rows with +2 steps.
               sRowName = "ForeColor"
               sValue = "NOT IMPLEMENTED"
               sValue = m_ColorView.ConvertToString(objScale.ForeColor)
               ' Code 2 in column 3 appears only on the two color rows, and both also copy the
               ' color string into column 4.
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(2) & vbTab & vbTab & "Color of the x-scale.")
               iRow = iRow + 1
               ' After the increment iRow is 5, the ForeColor row, so column 4 gets the same color
               ' text that sits in column 2.
               m_VsFlex.TextMatrix(iRow, 4) = sValue

               'AuxLines (Color)
               sRowName = "AuxLinesColor"
               sValue = "NOT IMPLEMENTED"
               sValue = m_ColorView.ConvertToString(lineStyle.Color)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(2) & vbTab & vbTab & "Defines the color of the auxiliary lines " _
                       & "for the individual x-scale.")
               'Editor und Valuelist (Color)
               iRow = iRow + 1
               ' iRow is now 6, the AuxLinesColor row, which gets the same column 4 copy as
               ' ForeColor.
               m_VsFlex.TextMatrix(iRow, 4) = sValue

               ' =============================================================================================
               AddCustomSubtotal("Auxiliary Lines", Color.Gray, iRow + 1, 1)
               ' =============================================================================================

               'AuxLines
               iRow = iRow + 1
               iValue = 0
               'Type
               sRowName = "Format"
               ' The enum value is passed as an Integer, and the converter turns it into the text
               ' that the Classic|Grid list below offers.
               iValue = CType(objScale.AuxLine, Integer)
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetXScaleAuxTypeStr(iValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Defines the format of auxiliary lines for the y-scale.")
               'Rowinformation setzen
               iRow = iRow + 1
               ' Row 8, the auxiliary line format, gets the two-entry choice list. WriteTrendData
               ' turns that text back through GetXScaleAuxTypeVal.
               Call SetRowInformation(iRow, "Classic|Grid")

               'Width
               sRowName = "Width"
               sValue = "NOT IMPLEMENTED"
               ' Width at row 9 is a free text row with code 0 and no choice list, so iRow is not
               ' raised after it. The Style block raises it before appending instead.
               sValue = CStr(lineStyle.Width)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & _
                       "Defines the line width of the auxiliary lines for the x-scale.")

               ' ''Vorgang:
               ' ''Tab mit dem Wert GridBase benutzen. In Style wird der Wert als leerer String übergeben.
               ' ''Mit Ereignis CellChanged-Ereignis wird der Wert des Styles bestimmt, ab diesen Punkt
               ' ''ist auch Multi-Line aktiv und auch die LineStyle-Vorschau sichtbar. Dabei muss aber
               ' ''jeweils erst danach der Tab-Wert auf GridBase gesetzt werden, da sonst der Wert leer
               ' ''ist. Vergleich auch bei den Varianten von Color und LineStyle.
               'Style
               iRow = iRow + 1
               sRowName = "Style"
               iValue = CType(lineStyle.Style, Integer)
               sValue = "NOT IMPLEMENTED"
               ' The stored style is cast through Integer to DashStyle so that the converter can
               ' name it.
               sValue = CTrendSettingsConverter.GetLineStyleStr(CType(iValue, DashStyle))
               ' ------------------------------------------------------
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Defines the line style of the x-scale-auxiliary lines.")
               'Rowinformation setzen
               iRow = iRow + 1
               ' Row 10 gets a choice list that the converter builds for the DashStyle type, not a
               ' fixed literal like the other lists.
               Call SetRowInformation(iRow, CTrendSettingsConverter.GetStyleComboBoxStr(Of System.Drawing.Drawing2D.DashStyle)())

               'DashPattern
               sRowName = "DashPattern"
               sValue = "NOT IMPLEMENTED"
               ' The dash pattern float array is shown as a single string. WriteTrendData parses
               ' row 11 back with GetStringFromFloatArray.
               sValue = CTrendSettingsConverter.GetFloatArrayStr(lineStyle.DashPattern)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Defines the custom line style dash patterns.")

               'Start
               iRow = iRow + 1
               sRowName = "Start"
               sValue = "NOT IMPLEMENTED"
               ' AuxStart, AuxStep and AuxCount fill rows 12, 13 and 14 as plain code-0 text rows.
               sValue = CStr(objScale.AuxStart)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Defines the starting value for redrawing the auxiliary lines.")

               'Step
               iRow = iRow + 1
               value = 0
               sRowName = "Step"
               sValue = "NOT IMPLEMENTED"
               value = objScale.AuxStep
               sValue = CStr(value)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Defines the step width of between auxiliary lines.")

               'Count
               iRow = iRow + 1
               lVal = 0
               sRowName = "Number"
               ' AuxCount is held in an Int64 here. WriteTrendData narrows it to Int32 when
               ' writing it back.
               lVal = objScale.AuxCount
               sValue = "NOT IMPLEMENTED"
               sValue = CStr(lVal)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Defines the number of auxiliary lines that are to be drawn.")
               ' This brings iRow to 14, the Count row, so the Display heading is inserted at 15.
               iRow = iRow + 1

               ' =============================================================================================
               AddCustomSubtotal("Display", Color.Gray, iRow + 1, 1)
               ' =============================================================================================

               'DataRangeEnabled
               iRow = iRow + 1
               sRowName = "DataRange Enabled"
               bValue = objScale.DataRangeEnabled
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetBoolStr(bValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & _
                       "Activates the display of the current data interval in the overview bar.")
               'Rowinformation setzen
               iRow = iRow + 1
               ' Row 16, DataRange Enabled, gets the True|False list.
               Call SetRowInformation(iRow, "True|False")

               'Min
               sRowName = "Minimum Displayrange"
               sValue = "NOT IMPLEMENTED"
               ' For time scales the minimum is formatted through m_DateTime; for any other type
               ' it is shown as a plain number.
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   sValue = m_DateTime.ConvertToString(r.Min)
               Else
                   sValue = CStr(r.Min)
               End If
               ' Time scale range rows carry code 5 in column 3 and other types carry 0. That is
               ' the only difference between the two AddItem calls.
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(5) & vbTab & vbTab & _
                     "Highest or lowest value that the upper limits or the lower limits can have as well as" _
                           & " minimum resolution that can be displayed by the scale division.")
               Else
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(0) & vbTab & vbTab & _
                     "Highest or lowest value that the upper limits or the lower limits can have as well as" _
                           & " minimum resolution that can be displayed by the scale division.")
               End If

               'Max
               iRow = iRow + 1
               sRowName = "Maximum Displayrange"
               sValue = "NOT IMPLEMENTED"
               ' Maximum Displayrange at row 18 follows the same time-or-number split as the
               ' minimum.
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   sValue = m_DateTime.ConvertToString(r.Max)
               Else
                   sValue = CStr(r.Max)
               End If
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(5) & vbTab & vbTab & _
                     "Highest or lowest value that the upper limits or the lower limits can have as well as" _
                           & " minimum resolution that can be displayed by the scale division.")
               Else
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(0) & vbTab & vbTab & _
                     "Highest or lowest value that the upper limits or the lower limits can have as well as" _
                       & " minimum resolution that can be displayed by the scale division.")
               End If

               'Resolution
               iRow = iRow + 1
               sRowName = "Resolution"
               sValue = "NOT IMPLEMENTED"
               ' Resolution at row 19 is always numeric text, whatever the scale type.
               sValue = CStr(objScale.Res)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & _
                 "Highest or lowest value that the upper limits or the lower limits can have as well as" _
                       & " minimum resolution that can be displayed by the scale division.")

               'ActualMin
               iRow = iRow + 1
               sRowName = "Initial Minimum Displayrange"
               sValue = "NOT IMPLEMENTED"
               ' ActualMin and ActualMax fill rows 20 and 21 and use the same time-or-number split
               ' on r.
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   sValue = m_DateTime.ConvertToString(r.ActualMin)
               Else
                   sValue = CStr(r.ActualMin)
               End If
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(5) & vbTab & vbTab & _
                     "Limits of the currently displayed scale range. " & _
                           "A value or a point of time is entered depending on the scale type.")
               Else
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(0) & vbTab & vbTab & _
                     "Limits of the currently displayed scale range. " & _
                           "A value or a point of time is entered depending on the scale type.")
               End If

               'ActualMax
               iRow = iRow + 1
               sRowName = "Initial Maximum Displayrange"
               sValue = "NOT IMPLEMENTED"
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   sValue = m_DateTime.ConvertToString(r.ActualMax)
               Else
                   sValue = CStr(r.ActualMax)
               End If
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(5) & vbTab & vbTab & _
                     "Limits of the currently displayed scale range. " _
                           & "A value or a point of time is entered depending on the scale type.")
               Else
                   m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                           CStr(0) & vbTab & vbTab & _
                     "Limits of the currently displayed scale range. " _
                           & "A value or a point of time is entered depending on the scale type.")
               End If

               'SecGrid
               iRow = iRow + 1
               sRowName = "Sec Grid"
               sValue = "NOT IMPLEMENTED"
               ' SecGrid and DivGrid fill rows 22 and 23 as free text. WriteTrendData converts
               ' them to Int32.
               sValue = CStr(objScale.SecGrid)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Defines the sub-ticks of x-scale.")


               'DivGrid
               iRow = iRow + 1
               sRowName = "Div Grid"
               sValue = "NOT IMPLEMENTED"
               sValue = CStr(objScale.DivGrid)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Defines the sub-ticks of x-scale.")

               'TickVisible
               iRow = iRow + 1
               sRowName = "Min/Max Value Visible"
               sValue = "NOT IMPLEMENTED"
               ' The row labelled Min/Max Value Visible shows LegendDateVisible, and
               ' WriteTrendData writes row 24 back into that same property.
               sValue = CTrendSettingsConverter.GetBoolStr(objScale.LegendDateVisible)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Activates or deactivates min/max scale value labels.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "True|False")

               'Modulo360Degrees
               sRowName = "Modulo360 Degrees"
               sValue = "NOT IMPLEMENTED"
               ' Modulo360 ------------------------------------------------------
               sValue = CTrendSettingsConverter.GetBoolStr(objScale.Modulo360Degrees)
               ' Modulo360 Degrees is appended as row 25 without a prior increment, because the
               ' increment after the previous block already left iRow at 24.
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Modulo360 Degrees")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "True|False")

               'Type of x-scale
               sRowName = "Scale Type"
               iValue = CType(objScale.Type, Integer)
               sValue = "NOT IMPLEMENTED"
               ' Scale Type at row 26 is shown as text from the converter. Its list offers four
               ' entries that GetXScaleTypeVal maps back.
               sValue = CTrendSettingsConverter.GetXScaleTypeStr(iValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab _
                       & "Select the data type of the x-scale.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "Decimal Scale|Angle Scale|Logarithmic Scale|Time Scale")

               ' =============================================================================================
               AddCustomSubtotal("Interaction", Color.Gray, iRow + 1, 1)
               ' =============================================================================================

               'Interactive
               iRow = iRow + 1
               sRowName = "Mouse Enabled"
               ' After the Interaction heading at 27, Mouse Enabled is appended as row 28.
               bValue = objScale.Interactive
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetBoolStr(bValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & _
                       "Activates (TRUE) or deactivates (FALSE) " _
                       & "the interactive modification of the display range of the x-scale via mouse application.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "True|False")


               ' =============================================================================================
               AddCustomSubtotal("Miscellaneous", Color.Gray, iRow + 1, 1)
               ' =============================================================================================

               'Time Scale
               iRow = iRow + 1
               sRowName = "Absolute Time"
               sValue = "NOT IMPLEMENTED"
               ' After the Miscellaneous heading at 29, Absolute Time becomes row 30.
               sValue = CTrendSettingsConverter.GetBoolStr(objScale.AbsoluteTime)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "A time scale is either displayed with a date and time" _
                       & " or with a time span.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "True|False")


               'Text
               sRowName = "Text"
               sValue = "NOT IMPLEMENTED"
               ' The scale text is shown as is at row 31 and written back unchanged.
               sValue = objScale.Text
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Scale text for the description of the x-scale.")

               'Text Alignment
               iRow = iRow + 1
               sRowName = "Text Align"
               iValue = CType(objScale.TextAlign, Integer)
               sValue = "NOT IMPLEMENTED"
               ' Text Align at row 32 goes through an Integer to the converter, and its list
               ' offers center, left and right.
               sValue = CTrendSettingsConverter.GetTextAlignStr(iValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "The alignement of x-scale text.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "center|left|right")

               'Mirrored
               sRowName = "Mirrored"
               bValue = objScale.Mirrored
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetBoolStr(bValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Mirrors the x-Scale.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "True|False")

               'FollowMode
               sRowName = "Followmode"
               ' Mirrored is row 33 and Followmode is row 34, and each gets a True|False list.
               bValue = objScale.FollowMode
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetBoolStr(bValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Defines whether the Control processes in follow mode.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "True|False")

               'Margin Width Factor Left (x-Scale)
               sRowName = "Margin Width Factor Left"
               sValue = "NOT IMPLEMENTED"
               ' The left and right margin factors are read separately by enumMargins and fill
               ' rows 35 and 36.
               sValue = CStr(objScale.GetMarginFactor(enumMargins.rmLeft))
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Enlarge and/or reduce left x-scale edge " _
                       & "around the factor")

               'Margin Width Factor Right (x-Scale)
               iRow = iRow + 1
               sRowName = "Margin Width Factor Right"
               sValue = "NOT IMPLEMENTED"
               sValue = CStr(objScale.GetMarginFactor(enumMargins.rmRight))
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(0) & vbTab & vbTab & "Enlarge and/or reduce right x-scale edge " _
                       & "around the factor")

               'Timezone
               iRow = iRow + 1
               sRowName = "TimeZone Name"
               sValue = "NOT IMPLEMENTED"
               sValue = objScale.TimeZoneName
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab & "Defines the timezone for a DateTime scale.")
               'Rowinformation setzen
               iRow = iRow + 1
               ' The time zone choices come from the viewer's SystemTimeZones at the moment the
               ' page is built, joined by the converter into a list for row 37.
               timeZones = m_TrendViewer.SystemTimeZones
               Call SetRowInformation(iRow, CTrendSettingsConverter.GetTimeZoneArrayStr(timeZones))

               ' =============================================================================================
               AddCustomSubtotal("Position", Color.Gray, iRow + 1, 1)
               ' =============================================================================================

               'Group of x-scale
               iRow = iRow + 1
               sRowName = "Group"
               ' After the Position heading at 38, the position group is shown at row 39 with a
               ' top|bottom list.
               iValue = CType(pos.Group, Integer)
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetXScalePosGroupStr(iValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab _
                       & "Defines the group that is to be displayed in the x-scale.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "top|bottom")

               'Row of x-scale Group
               sRowName = "Row"
               ' pos.Row is converted to text such as 1.Row or 2.Row for row 40.
               iValue = pos.Row
               sValue = "NOT IMPLEMENTED"
               sValue = CTrendSettingsConverter.GetXScalePosRowStr(iValue)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                       CStr(1) & vbTab & vbTab _
                       & "Defines the column in which the scale is to be displayed.")
               'Rowinformation setzen
               iRow = iRow + 1
               Call SetRowInformation(iRow, "1.Row|2.Row")

               'Priority
               sRowName = "Priority"
               sValue = "NOT IMPLEMENTED"
               ' Priority at row 41 is a free numeric row with no choice list.
               sValue = CStr(objScale.Priority)
               m_VsFlex.AddItem(vbTab & sRowName & vbTab & sValue & vbTab & _
                  CStr(0) & vbTab & vbTab & "Changes the priority.")

               ' This leaves iRow at 41, one past the final row count that WriteTrendData reaches
               ' before its own last increment.
               iRow = iRow + 1

               Return True
           Catch ex As Exception
               ' Any exception ends the build with False, and rows already appended stay in the
               ' grid.
               Return False
           End Try
       End Function
       ''' <summary>
       ''' Aufruf nach Editiervorgang im Grid
       ''' </summary>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Protected Overrides Function WriteTrendData() As Boolean
           ' Reads column 2 of every property row and assigns the value to the current x-scale in
           ' the same order ReadTrendData wrote the rows. Heading rows are skipped with +2 steps.
           ' Assignments run one at a time, so an exception leaves the earlier properties already
           ' applied.
           Dim iRow As Int32
           ' Column 2 is the value column filled by ReadTrendData. The name, code, color copy and
           ' help columns are never read back.
           Const iCol As Int32 = 2
           Dim bValue As Boolean
           Dim value As Double
           Dim iValue As Int32
           Dim lVal As Int64
           Dim sValue As String
           Dim objScale As CTVXScale
           Dim lineStyle As CTVLineStyle
           Dim pos As CTVPosition
           Dim r As CTVRange
           Try
               ' Without an initialized viewer and grid nothing is written and the result is
               ' False.
               If IsNotInitialized() Then Return False
               objScale = m_TrendViewer.GetXScale( _
                       CType(m_CurScale, Integer))
               lineStyle = objScale.AuxLineStyle ' wg. Neukopie immer auffrischen
               r = objScale.Range ' wg. Neukopie immer auffrischen
               pos = objScale.Position

               'Enabled
               iRow = 1
               ' Trace: the Accessibility heading is row 1, so iRow starts at 1 and the first
               ' value read is Enabled at row 2.
               iRow = iRow + 1
               bValue = False
               sValue = String.Empty
               iValue = 0
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               ' Boolean rows hold the text made by GetBoolStr, and GetBoolVal reads that text
               ' back.
               bValue = CTrendSettingsConverter.GetBoolVal(sValue)
               objScale.Enabled = bValue

               'Visible
               iRow = iRow + 1
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               bValue = CTrendSettingsConverter.GetBoolVal(sValue)
               objScale.Visible = bValue


               'Color
               iRow = iRow + 2 ' eine Zeile auslassen (Appearance-Titel)
               ' Row 5, ForeColor; row 4 is the Appearance heading.
               objScale.ForeColor = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(iRow, iCol))

               'AuxLines (Color)
               iRow = iRow + 1
               ' Row 6, the auxiliary line color, is applied to the lineStyle object fetched above
               ' rather than directly to objScale.
               lineStyle.Color = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(iRow, iCol))

               'AuxLines
               iRow = iRow + 2 ' eine Zeile auslassen (Auxiliary-Lines-Titel)
               'Type
               value = 0
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               ' Row 8 text, for example the Classic or Grid entry from the list, becomes an
               ' integer and then enumAuxLineTyp.
               iValue = CTrendSettingsConverter.GetXScaleAuxTypeVal(sValue)
               objScale.AuxLine = CType(iValue, enumAuxLineTyp)

               'Width
               iRow = iRow + 1
               value = m_VsFlex.ValueMatrix(iRow, iCol)
               ' CType from Double to Int16 rounds to the nearest even value on a tie, so 2.5
               ' becomes 2 and 3.5 becomes 4. A value outside the Int16 range throws, which lands
               ' in the Catch and returns False.
               lineStyle.Width = CType(value, Int16)

               'Style
               iRow = iRow + 1
               ' Row 10 style text is turned back into a style by the converter.
               lineStyle.Style = CTrendSettingsConverter.GetLineStyleObj(CStr(m_VsFlex.TextMatrix(iRow, iCol)))

               'DashPattern
               iRow = iRow + 1
               ' Row 11 dash pattern text is parsed back into the pattern by
               ' GetStringFromFloatArray.
               lineStyle.DashPattern = CTrendSettingsConverter.GetStringFromFloatArray(CStr(m_VsFlex.TextMatrix(iRow, iCol)))

               'Start
               iRow = iRow + 1
               value = m_VsFlex.ValueMatrix(iRow, iCol)
               ' Rows 12 and 13 are taken numerically through ValueMatrix rather than as text.
               objScale.AuxStart = value

               'Step
               iRow = iRow + 1
               value = m_VsFlex.ValueMatrix(iRow, iCol)
               objScale.AuxStep = value

               'Count
               iRow = iRow + 1
               lVal = 0
               ' Row 14 goes through Int64 and then Int32, so a count above Int32.MaxValue throws
               ' in the second conversion and the method returns False.
               lVal = CType(m_VsFlex.ValueMatrix(iRow, iCol), Int64)
               objScale.AuxCount = CType(lVal, Int32)

               'DataRangeEnabled
               iRow = iRow + 2 ' eine Zeile auslassen (Display-Titel)
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               ' Row 16; row 15 is the Display heading.
               objScale.DataRangeEnabled = CTrendSettingsConverter.GetBoolVal(sValue)

               'Min (Value oder Time)
               iRow = iRow + 1
               ' The branch tests the type already set on the scale, because the edited Scale Type
               ' at row 26 is written only further down. If the type is changed in the same edit,
               ' the range rows are still read with the old type's rules.
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   ' Time text is handed to m_DateTime together with r.Min as the target argument,
                   ' instead of being read numerically through ValueMatrix.
                   m_DateTime.ConvertFromString(m_VsFlex.TextMatrix(iRow, iCol), r.Min)
               Else
                   r.Min = m_VsFlex.ValueMatrix(iRow, iCol)
               End If

               'Max (Value oder Time)
               iRow = iRow + 1
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   m_DateTime.ConvertFromString(m_VsFlex.TextMatrix(iRow, iCol), r.Max)
               Else
                   r.Max = m_VsFlex.ValueMatrix(iRow, iCol)
               End If

               'Resolution
               iRow = iRow + 1
               value = m_VsFlex.ValueMatrix(iRow, iCol)
               ' Row 19, the resolution, is always taken as a number.
               objScale.Res = value

               'ActualMin
               iRow = iRow + 1
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   ' Rows 20 and 21 hold the initial display range and follow the same
                   ' time-or-number split as Min and Max.
                   m_DateTime.ConvertFromString(m_VsFlex.TextMatrix(iRow, iCol), r.ActualMin)
               Else
                   r.ActualMin = m_VsFlex.ValueMatrix(iRow, iCol)
               End If

               'ActualMax
               iRow = iRow + 1
               If (objScale.Type = enumScaleTypes.tsTime) Then
                   m_DateTime.ConvertFromString(m_VsFlex.TextMatrix(iRow, iCol), r.ActualMax)
               Else
                   r.ActualMax = m_VsFlex.ValueMatrix(iRow, iCol)
               End If

               'SecGrid
               iRow = iRow + 1
               ' Rows 22 and 23 are converted from Double to Int32, so fractional values are
               ' rounded and out-of-range values throw.
               iValue = CType(m_VsFlex.ValueMatrix(iRow, iCol), Int32)
               objScale.SecGrid = iValue

               'DivGrid
               iRow = iRow + 1
               iValue = CType(m_VsFlex.ValueMatrix(iRow, iCol), Int32)
               objScale.DivGrid = iValue

               'TickVisible
               iRow = iRow + 1
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               bValue = CTrendSettingsConverter.GetBoolVal(sValue)
               ' Row 24 writes back into LegendDateVisible, the property that ReadTrendData showed
               ' under the Min/Max label.
               objScale.LegendDateVisible = bValue

               'Modulo360Degrees
               iRow = iRow + 1
               ' Row 25.
               objScale.Modulo360Degrees = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(iRow, iCol))
               'Scaletype
               iRow = iRow + 1
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               iValue = CTrendSettingsConverter.GetXScaleTypeVal(sValue)
               ' Row 26, the scale type, is applied only after all the range rows above have been
               ' processed.
               objScale.Type = CType(iValue, enumScaleTypes)

               'Interactive
               iRow = iRow + 2 ' eine Zeile für Interactiontitle auslassen
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               bValue = CTrendSettingsConverter.GetBoolVal(sValue)
               ' Row 28; row 27 is the Interaction heading.
               objScale.Interactive = bValue

               'AbsoluteTime
               iRow = iRow + 2 ' eine Zeile für Miscellaneoustitle auslassen
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               bValue = CTrendSettingsConverter.GetBoolVal(sValue)
               ' Row 30; row 29 is the Miscellaneous heading.
               objScale.AbsoluteTime = bValue

               'Text
               iRow = iRow + 1
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               ' Row 31 is taken verbatim, so an empty cell sets empty scale text.
               objScale.Text = sValue

               'TextAlign
               iRow = iRow + 1
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               ' Row 32 text goes through the converter and is then cast to enumTextAlign.
               objScale.TextAlign = CType(CTrendSettingsConverter.GetTextAlignVal(sValue), enumTextAlign)

               'Mirrored
               iRow = iRow + 1
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               bValue = CTrendSettingsConverter.GetBoolVal(sValue)
               ' Rows 33 and 34, Mirrored and Followmode, use the same GetBoolVal conversion as
               ' the other boolean rows.
               objScale.Mirrored = bValue
               'Followmode
               iRow = iRow + 1
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               bValue = CTrendSettingsConverter.GetBoolVal(sValue)
               objScale.FollowMode = bValue

               'Margin Width Factor Left (x-Scale)
               iRow = iRow + 1
               value = m_VsFlex.ValueMatrix(iRow, iCol)
               ' Rows 35 and 36 set the left and right margin factors separately through
               ' SetMarginFactor.
               objScale.SetMarginFactor(enumMargins.rmLeft, value)

               'Margin Width Factor Right (x-Scale)
               iRow = iRow + 1
               value = m_VsFlex.ValueMatrix(iRow, iCol)
               objScale.SetMarginFactor(enumMargins.rmRight, value)

               'Timezone
               iRow = iRow + 1
               ' Row 37 passes the selected time zone name through as text, without conversion.
               objScale.TimeZoneName = m_VsFlex.TextMatrix(iRow, iCol)



               'GroupPosInfo
               iRow = iRow + 2 ' eine Zeile für Positiontitle auslassen
               'ScaleGroup
               Dim scaleGroup As Integer = 0
               ' Row 39; row 38 is the Position heading. The group is only converted here and
               ' applied below together with the row.
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               scaleGroup = CTrendSettingsConverter.GetXScalePosGroupVal(sValue)
               iRow = iRow + 1
               'TextRowPosition
               Dim groupstr As Integer = 0
               sValue = m_VsFlex.TextMatrix(iRow, iCol)
               ' Row 40 gives the text row inside the group.
               groupstr = CTrendSettingsConverter.GetXScalePosRowVal(sValue)
               iRow = iRow + 1
               ' Group and row come from rows 39 and 40, while the second and fourth arguments are
               ' the fixed values 0 and 100, whatever the grid holds.
               pos.SetPosition(CType(scaleGroup, enumScaleGroup),
                               0, CType(groupstr, Int16), 100)

               'Priority
               iValue = CType(m_VsFlex.ValueMatrix(iRow, iCol), Int32)
               ' Row 41, the last one read, sets Priority after conversion to Int32.
               objScale.Priority = iValue
               iRow = iRow + 1
               ' True means every row from 2 to 41 was read and assigned without an exception.
               Return True
           Catch ex As Exception
               ' An exception stops the write partway, so properties already assigned before the
               ' failing row keep their new values.
               Return False
           End Try
       End Function

       ''' <summary>
       ''' Switches the page to another x-scale and rebuilds it. It returns False when the page is
       ''' not ready or the index is not 0 or 1.
       ''' </summary>
       Public Overrides Function UpdatePropertyPage(ByVal subItemIndex As Integer) As Boolean
           Try
               If IsNotInitialized() Then Return False
               ' The index is stored before it is validated, so a rejected index such as 2 remains
               ' in m_CurScale after this method returns False.
               m_CurScale = subItemIndex
               If Not IsValidXScaleId() Then Return False
               ' Rebuilding the page is left to the base class's InitPropPage, and its result is
               ' returned directly.
               Return InitPropPage()
           Catch ex As Exception
               Return False
           End Try
       End Function

End Class
