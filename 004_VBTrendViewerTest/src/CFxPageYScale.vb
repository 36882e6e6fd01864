' Shows the settings of one y-scale of a TrendViewer as rows of a C1 FlexGrid property page, and
' writes edited rows back to that scale. UpdatePropertyPage picks the scale index, checks that it
' lies in 0..9, and hands off to the base class's InitPropPage. ReadTrendData fills the grid under
' group subtotal rows, and WriteTrendData walks the same row numbers to copy column 2 back into
' the scale and its aux line style, range and position objects. InitializeClass builds the column
' choice list before the base initialization, and both read and write return False if the page is
' not initialized.
Imports TrendViewer3.Net20
Imports C1.Win.C1FlexGrid.Classic

Public Class CFxPageYScale
	Inherits CFxPageTrend

	''' <summary>
	''' Pipe-separated choice list for the Position Column row, built by InitCombosYScale; it stays
	''' empty until InitializeClass runs.
	''' </summary>
	Private m_StrComboYScaleColumns As String = String.Empty
	''' <summary>
	''' Index of the y-scale shown on the page, passed to GetYScale by both read and write; set by
	''' UpdatePropertyPage.
	''' </summary>
	Private m_CurScale As Int64 = 0

	''' <summary>
	''' Builds the Column choice list as numbered entries joined by pipes, with no trailing pipe;
	''' for rows = 3 it would yield 1.Column|2.Column|3.Column.
	''' </summary>
	Private Sub InitCombosYScale(ByRef trendObj As TrendViewer)
		Try

			Dim rows As Int32
			Dim curRow As Int32

			rows = 10

			' Reset first so that a second call does not append to the list from an earlier call.
			m_StrComboYScaleColumns = String.Empty

			' Caps the entry count at 32; with rows set to 10 the list ends at 10.Column.
			If rows > 32 Then
				rows = 32
			End If
			For curRow = 1 To rows
				' Str puts a leading space before positive numbers, and Trim removes it, so entry
				' 1 reads 1.Column rather than having a space before the digit.
				m_StrComboYScaleColumns = m_StrComboYScaleColumns + Trim(Str(curRow)) + ".Column"
				If curRow < rows Then
					m_StrComboYScaleColumns = m_StrComboYScaleColumns + "|"
				End If
			Next
		Catch ex As Exception

		End Try
	End Sub


	'*************************************************************************************************
	' Function:		IsValidYScaleId()
	'
	' Description:	Checks if the currently selected y scale id is valid
	'
	' Parameters:	void
	'
	' Returns:		bool true if id is valid, else false
	'
	'*************************************************************************************************
	Private Function IsValidYScaleId() As Boolean
		Dim temp As Boolean
		Try
			' True only for indices 0 through 9, so 10 or -1 gives False; And evaluates both
			' comparisons, which has no side effect here.
			temp = CBool(m_CurScale >= 0 And m_CurScale <= 9)
			Return temp

		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Appends one grid row per property in a fixed order, with i holding the grid index of the
	''' last added row so SetRowInformation and TextMatrix target that row. Each AddItem text is
	''' tab-separated into columns 0 to 5: empty, property name, value text, a kind code, an empty
	''' column and a help text. The first subtotal lands at row 1 and the first property at row 2.
	''' WriteTrendData relies on this exact order and count, so any row added or moved here must be
	''' mirrored there.
	''' </summary>
	Protected Overrides Function ReadTrendData() As Boolean

		Dim i As Int32
		Dim idx As Int32
		Dim subtext As String
		Dim boolVal As Boolean
		Dim intVal As Int32
		Dim intVal2 As Int32
		Dim intVal3 As Int32
		Dim curYScale As CTVYScale
		Dim curAuxLine As CTVLineStyle
		Dim curPos As CTVPosition
		Dim curRange As CTVRange
		Dim strText As String

		Try

			If IsNotInitialized() Then
				Return False
			End If

			' The scale and its aux line style, range and position sub-objects are fetched once
			' and read field by field below.
			curYScale = m_TrendViewer.GetYScale(CInt(m_CurScale))
			curAuxLine = curYScale.AuxLineStyle
			curRange = curYScale.Range
			curPos = curYScale.Position

			i = 0
			subtext = String.Empty
			strText = String.Empty
			intVal = 0

			' Group header at row 1; every later subtotal is placed at i + 1, the row after the
			' last property, and i is then advanced past it.
			AddCustomSubtotal("Accessibility", Color.Gray, 1, 1)
			i += 1				  'tvy003
			subtext = "Enabled"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetBoolStr(curYScale.Enabled)
			' Column 3 carries a kind code: rows that get a choice list from SetRowInformation
			' carry 1, color rows carry 2, and most free-entry numbers carry 0.
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Activates or deactivates an y-scale.")
			i += 1
			' i now equals the row just added (2), so the True|False list attaches to the Enabled
			' row.
			SetRowInformation(i, "True|False")
			subtext = "Visible"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetBoolStr(curYScale.Visible)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Display or hide the y-scale.")
			i += 1
			SetRowInformation(i, "True|False")

			AddCustomSubtotal("Appearance", Color.Gray, i + 1, 1)
			i += 1
			subtext = "ForeColor"
			strText = "NOT IMPLEMENTED"
			strText = m_ColorView.ConvertToString(curYScale.ForeColor)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(2) & vbTab & vbTab & "Color of the y-scale.")
			i += 1
			' Color rows also copy their color text into column 4 of the same row.
			m_VsFlex.TextMatrix(CInt(i), 4) = strText
			subtext = "AuxLinesColor"
			strText = "NOT IMPLEMENTED"
			strText = m_ColorView.ConvertToString(curAuxLine.Color)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(2) & vbTab & vbTab & "Defines the color of the auxiliary lines for the individual y-scale.")
			i += 1
			m_VsFlex.TextMatrix(CInt(i), 4) = strText

			AddCustomSubtotal("Auxiliary Lines", Color.Gray, i + 1, 1)
			i += 1
			intVal = -1
			subtext = "Format"
			' The aux line enum is passed to the converter as its integer value; WriteTrendData
			' casts the converter's result back to enumAuxLineTyp.
			intVal = CInt(curYScale.AuxLine)
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetYScaleAuxTypeStr(intVal)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Defines the format of auxiliary lines for the y-scale.")
			i += 1
			SetRowInformation(i, "Classic|Grid")

			subtext = "Width"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curAuxLine.Width)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Defines the line width of the auxiliary lines for the y-scale.")
			i += 1

			subtext = "Style"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetLineStyleStr(curAuxLine.Style)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Defines the line style of the y-scale-auxiliary lines.")
			i += 1
			' The style choices come from the converter's generic helper over DashStyle instead of
			' a fixed list.
			SetRowInformation(i, CTrendSettingsConverter.GetStyleComboBoxStr(Of System.Drawing.Drawing2D.DashStyle)())

			subtext = "DashPattern"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetFloatArrayStr(curAuxLine.DashPattern)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Defines the custom line style dash patterns.")
			i += 1

			subtext = "Start"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curYScale.AuxStart)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Defines the starting value for redrawing the auxiliary lines.")
			i += 1

			subtext = "Step"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curYScale.AuxStep)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Defines the step width of between auxiliary lines.")
			i += 1

			subtext = "Number"
			intVal = 0
			intVal = curYScale.AuxCount
			strText = "NOT IMPLEMENTED"
			strText = CStr(intVal)
			' Number carries kind 1 but gets no SetRowInformation call, so no choice list is
			' attached to it.
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Defines the number of auxiliary lines that are to be drawn.")
			i += 1

			AddCustomSubtotal("Display", Color.Gray, i + 1, 1)
			i += 1
			boolVal = False
			subtext = "DataRange Enabled"
			boolVal = curYScale.DataRangeEnabled
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetBoolStr(boolVal)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Activates the display of the current data interval in the overview bar.The data interval is defined by the properties YScDataRangeMax and YScDataRangeMin.")
			i += 1
			SetRowInformation(i, "True|False")

			subtext = "Minimum Displayrange"
			strText = "NOT IMPLEMENTED"
			' Minimum and maximum come from the range's Min and Max, while the two Initial rows
			' below read ActualMin and ActualMax.
			strText = CStr(curRange.Min)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Highest or lowest value that the upper limits or the lower limits can have as well as minimum resolution that can be displayed by the scale division.")
			i += 1

			subtext = "Maximum Displayrange"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curRange.Max)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Highest or lowest value that the upper limits or the lower limits can have as well as minimum resolution that can be displayed by the scale division.")
			i += 1

			subtext = "Resolution"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curYScale.Res)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Highest or lowest value that the upper limits or the lower limits can have as well as minimum resolution that can be displayed by the scale division.")
			i += 1

			subtext = "Initial Minimum Displayrange"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curRange.ActualMin)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Limits of the currently displayed scale range. A value or a point of time is entered depending on the scale type.")
			i += 1

			subtext = "Initial Maximum Displayrange"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curRange.ActualMax)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Limits of the currently displayed scale range. A value or a point of time is entered depending on the scale type.")
			i += 1

			subtext = "Sec Grid"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curYScale.SecGrid)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Defines the sub-ticks of y-scale.")
			i += 1

			subtext = "Div Grid"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curYScale.DivGrid)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Defines the sub-ticks of y-scale.")
			i += 1

			subtext = "Modulo360 Degrees"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetBoolStr(curYScale.Modulo360Degrees)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Modulo360 Degrees.")
			i += 1
			SetRowInformation(i, "True|False")

			subtext = "Scale Type"
			intVal = CInt(curYScale.Type)
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetYScaleTypeStr(intVal)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Select the data type of the y-scale.")
			i += 1
			SetRowInformation(i, "Decimal Scale|Angle Scale|Logarithmic Scale")

			AddCustomSubtotal("Interaction", Color.Gray, i + 1, 1)
			i += 1
			subtext = "Mouse Enabled"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetBoolStr(curYScale.Interactive)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Activates (TRUE) or deactivates (FALSE) the interactive modification of the display range of the y-scale via mouse application.")
			i += 1
			SetRowInformation(i, "True|False")

			AddCustomSubtotal("Miscellaneous", Color.Gray, i + 1, 1)
			i += 1
			subtext = "Text"
			strText = "NOT IMPLEMENTED"
			strText = curYScale.Text
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Scale text for the description of the y-scale.")
			i += 1

			subtext = "Text Align"
			intVal = CInt(curYScale.TextAlign)
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetTextAlignStr(intVal)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "The alignement of y-scale text.")
			i += 1
			SetRowInformation(i, "center|left|right")

			subtext = "Mirrored"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetBoolStr(curYScale.Mirrored)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Mirrors the y-Scale.")
			i += 1
			SetRowInformation(i, "True|False")

			subtext = "Margin Width Factor Top"
			strText = "NOT IMPLEMENTED"
			' Top and bottom margin factors are read through GetMarginFactor with an enumMargins
			' key; WriteTrendData uses SetMarginFactor with the same keys.
			strText = CStr(curYScale.GetMarginFactor(enumMargins.rmTop))
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Enlarge and/or reduce left y-scale edge around the factor.")
			i += 1

			subtext = "Margin Width Factor Bottom"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curYScale.GetMarginFactor(enumMargins.rmBottom))
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Enlarge and/or reduce right y-scale edge around the factor.")
			i += 1

			AddCustomSubtotal("Position", Color.Gray, i + 1, 1)
			i += 1
			'Use temp vars to retrieve data
			intVal = 0
			intVal2 = 0
			intVal3 = 0
			idx = 0
			' GetPosition supplies group, column, row and size through its four arguments in that
			' order, and SetPosition in WriteTrendData takes them back in the same order; idx
			' carries the size shown in the Size row.
			curPos.GetPosition(intVal, intVal2, intVal3, idx)
			subtext = "Group"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetYScalePosGroupStr(intVal)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Group position of a y-scale.")
			i += 1
			SetRowInformation(i, "left|right")

			subtext = "Column"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetYScalePosColumnStr(intVal2)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Column position of a y-scale.")
			i += 1
			' Uses the Column list built by InitCombosYScale during InitializeClass.
			SetRowInformation(i, m_StrComboYScaleColumns)

			subtext = "Row"
			strText = "NOT IMPLEMENTED"
			strText = CTrendSettingsConverter.GetYScalePosRowStr(intVal3)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(1) & vbTab & vbTab & "Row position of a y-scale.")
			i += 1
			' The Row choices are a fixed list of ten entries.
			SetRowInformation(i, "1.Row|2.Row|3.Row|4.Row|5.Row|6.Row|7.Row|8.Row|9.Row|10.Row")

			subtext = "Size"
			strText = "NOT IMPLEMENTED"
			strText = CStr(idx)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "y-scale height in percent of the Trend Window border.")
			i += 1

			subtext = "Priority"
			strText = "NOT IMPLEMENTED"
			strText = CStr(curYScale.Priority)
			m_VsFlex.AddItem(vbTab & subtext & vbTab & strText & vbTab & CStr(0) & vbTab & vbTab & "Changes the priority.")
			i += 1
			' Reached only when every property was read; an exception returns False and leaves the
			' rows added so far in the grid.
			Return True

		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Reads column 2 of each property row back into the scale. i advances by one per property and
	''' by an extra one to skip each group subtotal row, so the row numbers match ReadTrendData
	''' exactly. Boolean and enum rows go through the converter's text-to-value functions, and
	''' numeric rows through ValueMatrix. Values are assigned as they are read, so an exception
	''' midway returns False with the earlier properties already changed.
	''' </summary>
	Protected Overrides Function WriteTrendData() As Boolean
		Try

			If IsNotInitialized() Then
				Return False
			End If

			Dim i As Int32
			Dim idx As Int32
			Dim subtext As String
			Dim intVal As Int32
			Dim intVal2 As Int32
			Dim intVal3 As Int32
			Dim curYScale As CTVYScale
			Dim curAuxLine As CTVLineStyle
			Dim curPos As CTVPosition
			Dim curRange As CTVRange

			curYScale = m_TrendViewer.GetYScale(CInt(m_CurScale))
			curAuxLine = curYScale.AuxLineStyle
			curRange = curYScale.Range
			curPos = curYScale.Position

			' Starts at the Accessibility subtotal on row 1; the next increment lands on Enabled
			' at row 2.
			i = 1
			i += 1				  'tvy003
			curYScale.Enabled = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(i, 2))

			i += 1
			curYScale.Visible = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(i, 2))

			' The double increment skips the Appearance subtotal at row 4 and lands on ForeColor
			' at row 5.
			i += 1
			i += 1
			curYScale.ForeColor = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(i, 2))

			i += 1
			curAuxLine.Color = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(i, 2))

			i += 1
			i += 1
			subtext = String.Empty
			intVal = 0
			subtext = m_VsFlex.TextMatrix(i, 2)
			intVal = CTrendSettingsConverter.GetYScaleAuxTypeVal(subtext)
			curYScale.AuxLine = CType(intVal, enumAuxLineTyp)

			i += 1
			' Width is narrowed to Short, so a cell value outside Short's range makes CShort throw
			' and the write returns False.
			curAuxLine.Width = CShort(m_VsFlex.ValueMatrix(i, 2))

			i += 1
			curAuxLine.Style = CTrendSettingsConverter.GetLineStyleObj(m_VsFlex.TextMatrix(i, 2))

			i += 1
			' The converter turns the pattern text shown by ReadTrendData back into the dash
			' pattern.
			curAuxLine.DashPattern = CTrendSettingsConverter.GetStringFromFloatArray(m_VsFlex.TextMatrix(i, 2))

			i += 1
			curYScale.AuxStart = CType(m_VsFlex.ValueMatrix(CInt(i), 2), Double)

			i += 1
			curYScale.AuxStep = CType(m_VsFlex.ValueMatrix(CInt(i), 2), Double)

			i += 1
			intVal = CInt(m_VsFlex.ValueMatrix(CInt(i), 2))
			curYScale.AuxCount = intVal

			i += 1
			i += 1
			subtext = m_VsFlex.TextMatrix(CInt(i), 2)
			curYScale.DataRangeEnabled = CTrendSettingsConverter.GetBoolVal(subtext)

			i += 1
			curRange.Min = CType(m_VsFlex.ValueMatrix(CInt(i), 2), Double)

			i += 1
			curRange.Max = CType(m_VsFlex.ValueMatrix(CInt(i), 2), Double)

			i += 1
			curYScale.Res = CType(m_VsFlex.ValueMatrix(CInt(i), 2), Double)

			i += 1
			curRange.ActualMin = CType(m_VsFlex.ValueMatrix(CInt(i), 2), Double)

			i += 1
			curRange.ActualMax = CType(m_VsFlex.ValueMatrix(CInt(i), 2), Double)

			i += 1
			intVal = CInt(m_VsFlex.ValueMatrix(CInt(i), 2))
			curYScale.SecGrid = intVal

			i += 1
			intVal = CInt(m_VsFlex.ValueMatrix(CInt(i), 2))
			curYScale.DivGrid = intVal

			i += 1
			curYScale.Modulo360Degrees = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(CInt(i), 2))

			i += 1
			subtext = m_VsFlex.TextMatrix(CInt(i), 2)
			intVal = CTrendSettingsConverter.GetYScaleTypeVal(subtext)
			curYScale.Type = CType(intVal, enumScaleTypes)

			i += 1
			i += 1
			curYScale.Interactive = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(CInt(i), 2))

			i += 1
			i += 1
			curYScale.Text = m_VsFlex.TextMatrix(CInt(i), 2)

			i += 1
			subtext = m_VsFlex.TextMatrix(CInt(i), 2)
			curYScale.TextAlign = CType(CTrendSettingsConverter.GetTextAlignVal(subtext), enumTextAlign)

			i += 1
			curYScale.Mirrored = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(CInt(i), 2))

			i += 1
			' The margin factor is converted from the cell text with CType to Double, so
			' non-numeric text throws and the write returns False with the earlier rows already
			' applied.
			curYScale.SetMarginFactor(enumMargins.rmTop, CType(m_VsFlex.TextMatrix(CInt(i), 2), Double))

			i += 1
			curYScale.SetMarginFactor(enumMargins.rmBottom, CType(m_VsFlex.TextMatrix(CInt(i), 2), Double))

			i += 1
			i += 1
			'Use temp vars to retrieve data
			intVal = 0
			intVal2 = 0
			intVal3 = 0
			idx = 0
			' Group, column and row are turned back into integers from their choice-list text
			' before being passed to SetPosition.
			intVal = CTrendSettingsConverter.GetYScalePosGroupVal(m_VsFlex.TextMatrix(CInt(i), 2))

			i += 1
			intVal2 = CTrendSettingsConverter.GetYScalePosColumnVal(m_VsFlex.TextMatrix(CInt(i), 2))

			i += 1
			intVal3 = CTrendSettingsConverter.GetYScalePosRowVal(m_VsFlex.TextMatrix(CInt(i), 2))

			i += 1
			idx = CInt(m_VsFlex.ValueMatrix(CInt(i), 2))

			' i moves to the Priority row before SetPosition is called, so the position is applied
			' only after all four of its rows have been read.
			i += 1
			curPos.SetPosition(CType(intVal, enumScaleGroup), CShort(intVal2), CShort(intVal3), idx)

			' Priority is read from the row reached by the increment above.
			intVal = CInt(m_VsFlex.ValueMatrix(CInt(i), 2))
			curYScale.Priority = CInt(intVal)

			i += 1
			Return True

		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' Builds the Column choice list first, then runs the base initialization with the same grid,
	''' dialogs and viewer, so the list is in place before anything fills the page. Returns the base
	''' result, or False on an exception.
	''' </summary>
	Public Overloads Function InitializeClass(ByRef VSFlexCtrl As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic, ByRef colorDlg As System.Windows.Forms.ColorDialog, ByRef fontDlg As System.Windows.Forms.FontDialog, ByRef openFileDlg As System.Windows.Forms.OpenFileDialog, ByRef trendObj As TrendViewer) As Boolean
		Try
			InitCombosYScale(trendObj)
			Return MyBase.InitializeClass(VSFlexCtrl, colorDlg, fontDlg, openFileDlg, trendObj)

		Catch ex As Exception
			Return False
		End Try

	End Function

	''' <summary>
	''' Stores the requested scale index before validating it. An index outside 0..9 returns False
	''' without refilling the page; otherwise the result of the base InitPropPage is returned.
	''' </summary>
	Public Overrides Function UpdatePropertyPage(ByVal subItemIndex As Integer) As Boolean
		Try
			If IsNotInitialized() Then
				Return False
			End If

			m_CurScale = subItemIndex

			If (IsValidYScaleId() = False) Then
				Return False
			End If

			Return InitPropPage()

		Catch ex As Exception
			Return False
		End Try
	End Function

End Class
