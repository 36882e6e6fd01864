' Shows the trend viewer's general scale settings as rows of an editable grid and writes the
' edited rows back to the viewer. ReadTrendData appends group headings and setting rows in a fixed
' order, turning colors, booleans and the text alignment into strings. WriteTrendData walks the
' same rows by index and converts each column 2 cell back. The two methods share no row map, only
' the order, so any row added, removed or moved in one must be mirrored in the other. The font is
' not carried through the grid but through the shared font dialog, via ExchangeFont.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports TrendViewer3.Net20


Public Class CFxPageScaleGeneral
    Inherits CFxPageTrend

    ''' <summary>
    ''' Viewer font captured by ReadTrendData and passed to the base class font dialog;
    ''' WriteTrendData takes the font from that dialog, not from this field.
    ''' </summary>
    Protected m_Font As Font = Nothing

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Fills the grid and returns False if no viewer is set or anything throws; rows added before
    ''' an exception stay in the grid. Each AddItem string is tab separated: an empty column 0, the
    ''' name in column 1, the value in column 2, a number in column 3 (2 for color rows, 1 for rows
    ''' given a choice list, 0 for plain numbers, 3 for the font name), an empty column 4 and the
    ''' description in column 5.
    ''' </summary>
    Protected Overrides Function ReadTrendData() As Boolean
        Try
            If IsNotInitialized() = True Then
                Return False
            End If


            Dim SC0 As CTVXScale = m_TrendViewer.GetXScale(0)
            Dim SC1 As CTVXScale = m_TrendViewer.GetXScale(1)

            ' row tracks the index of the row AddItem just appended. This assumes only row 0
            ' exists before the first heading: the Appearance heading is requested at row 1 and
            ' the first color row becomes 2, the numbering WriteTrendData relies on.
            Dim row As Integer = 0

            Dim itemText As String = String.Empty
            Dim itemSetting As String = String.Empty

            AddCustomSubtotal("Appearance", Color.Gray, 1, 1)
            row += 1
            itemText = "OVBarsBackColor"
            itemSetting = "NOT IMPLEMENTED"
            ' Colors are stored as converter strings, so WriteTrendData and ShowColorDialog can
            ' parse them back with ConvertFromString.
            itemSetting = m_ColorView.ConvertToString(m_TrendViewer.OvBarsBackColor)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 2 & vbTab & vbTab & "Backcolor of the overview bar or color of the bar that displays the data interval (data scale) or the time interval (time scale).")
            row += 1
            ' The color string is also copied into column 4 of the same row; only column 2 is read
            ' back on write.
            m_VsFlex.TextMatrix(row, 4) = itemSetting

            itemText = "OVBarsRangeColor"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = m_ColorView.ConvertToString(m_TrendViewer.OvBarsRangeColor)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 2 & vbTab & vbTab & "Backcolor of the overview bar or color of the bar that displays the data interval (data scale) or the time interval (time scale).")
            row += 1
            m_VsFlex.TextMatrix(row, 4) = itemSetting


            ' The heading goes at row+1, the position the next append would take; with row at 3
            ' here it becomes row 4, and Overview Bars becomes row 5.
            AddCustomSubtotal("Miscellaneous", Color.Gray, row + 1, 1)
            row += 1
            itemText = "Overview Bars"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.OverviewBars)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Activates (TRUE) or deactivates (FALSE) the overview bars of the scales.")
            row += 1
            ' Gives the row the choice list True|False; on write the cell text is parsed back with
            ' GetBoolVal.
            SetRowInformation(row, "True|False")

            itemText = "Legends"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.ScaleLegends)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Activates (TRUE) or deactivates (FALSE) legends of all scales.")
            row += 1
            SetRowInformation(row, "True|False")

            itemText = "Automatic Scale Management"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.AutoScaleVisibility)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Activating and deactivating the automatic management for the scale visibility.")
            row += 1
            SetRowInformation(row, "True|False")

            itemText = "Only Horizontal Data Text"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.HorizontalScText)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Horizontal description of horizontally arranged scales.")
            row += 1
            SetRowInformation(row, "True|False")

            Dim horizontalTextAlign As Integer = 0
            itemText = "Horizontal Text Align"
            ' The integer alignment is shown through GetHTextAlignStr and offered as Grid or Text;
            ' WriteTrendData maps the chosen string back with GetHTextAlignVal.
            horizontalTextAlign = m_TrendViewer.HorizontalScTextAlign
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetHTextAlignStr(horizontalTextAlign)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "The alignement of horizontal scale text.")
            row += 1
            SetRowInformation(row, "Grid|Text")


            itemText = "Scale Width Factor"
            itemSetting = "NOT IMPLEMENTED"
            ' The numeric factor is converted implicitly to text here. On write it is read with
            ' ValueMatrix, so the cell must hold a number, and these rows get no choice list.
            itemSetting = m_TrendViewer.ScaleWidthFactor
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 0 & vbTab & vbTab & "Is used for enlarging all vertically arranged scales by the specified factor.")
            row += 1

            itemText = "Margin Width Factor Left"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = m_TrendViewer.GetMarginFactor(enumMargins.rmLeft)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 0 & vbTab & vbTab & "Margin Width Factor Left.")
            row += 1

            itemText = "Margin Width Factor Top"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = m_TrendViewer.GetMarginFactor(enumMargins.rmTop)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 0 & vbTab & vbTab & "Margin Width Factor Top.")
            row += 1

            itemText = "Margin Width Factor Right"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = m_TrendViewer.GetMarginFactor(enumMargins.rmRight)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 0 & vbTab & vbTab & "Margin Width Factor Right.")
            row += 1

            itemText = "Margin Width Factor Bottom"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = m_TrendViewer.GetMarginFactor(enumMargins.rmBottom)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 0 & vbTab & vbTab & "Margin Width Factor Bottom.")
            row += 1

            itemText = "Followmode Buttons"
            itemSetting = "NOT IMPLEMENTED"
            ' Only X scale 0 is shown, but WriteTrendData applies this one cell to both X scales 0
            ' and 1.
            itemSetting = CTrendSettingsConverter.GetBoolStr(SC0.FollowModeButton)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Definiert, ob die Bedien- und Anzeigeknöpfe für den Folgemodus der x-Skalen angezeigt werden sollen")
            row += 1
            SetRowInformation(row, "True|False")


            itemText = "Docking Scales"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.DockingScales)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Defines whether the interactive scale positioning can be activated or deactivated by mouse move." & _
                             "When the interactive scale positioning is activated the move button for each scale is displayed.")
            row += 1
            SetRowInformation(row, "True|False")

            itemText = "Data Windows"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.DataWindows)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Defines whether the data windows are to be opened to display trend data, like scale values and curve descriptions.")
            row += 1
            SetRowInformation(row, "True|False")


            ' After Data Windows at row 17, the Font heading lands at 18, the name row at 19 and
            ' Fixed Font at 20.
            AddCustomSubtotal("Font", Color.Gray, row + 1, 1)

            row += 1
            m_Font = m_TrendViewer.Font
            itemText = "Name"
            itemSetting = "NOT IMPLEMENTED"

            itemSetting = m_Font.Name
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 3 & vbTab & vbTab & "Defines the font used.")
            row += 1


            ' Loads the viewer font into the font dialog, so WriteTrendData still gets the current
            ' font back even if the user never opens the dialog.
            ExchangeFont(m_Font, False)

            itemText = "Fixed Font"
            itemSetting = "NOT IMPLEMENTED"
            itemSetting = CTrendSettingsConverter.GetBoolStr(m_TrendViewer.FixedFont)
            m_VsFlex.AddItem(vbTab & itemText & vbTab & itemSetting & vbTab & 1 & vbTab & vbTab & "Deactivates the automatic scaling of the font size.")
            row += 1
            SetRowInformation(row, "True|False")

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Applies the grid to the viewer by fixed row index, mirroring ReadTrendData. Returns False if
    ''' no viewer is set or anything throws; in that case the settings already assigned stay
    ''' applied.
    ''' </summary>
    Protected Overrides Function WriteTrendData() As Boolean
        Try
            If IsNotInitialized() = True Then
                Return False
            End If

            Dim SC0 As CTVXScale = m_TrendViewer.GetXScale(0)
            Dim SC1 As CTVXScale = m_TrendViewer.GetXScale(1)

            ' Starting at 1 skips the Appearance heading, and each bare increment between groups
            ' steps over a heading row. For example, after Data Windows at 17 the next two
            ' increments pass the Font heading at 18 and reach the name row at 19.
            Dim row As Integer = 1
            Dim font As Font
            Dim str As String


            ''''''''<Appearance>

            row += 1
            ' Parses the string that ReadTrendData or ShowColorDialog put in column 2.
            m_TrendViewer.OvBarsBackColor = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(row, 2))
            row += 1
            m_TrendViewer.OvBarsRangeColor = m_ColorView.ConvertFromString(m_VsFlex.TextMatrix(row, 2))
            row += 1

            ''''''''<Miscellaneous>

            row += 1
            ' add Overview Bars
            m_TrendViewer.OverviewBars = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1
            m_TrendViewer.ScaleLegends = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1
            m_TrendViewer.AutoScaleVisibility = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1
            m_TrendViewer.HorizontalScText = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1
            str = ""
            str = m_VsFlex.TextMatrix(row, 2)
            m_TrendViewer.HorizontalScTextAlign = CTrendSettingsConverter.GetHTextAlignVal(str)
            row += 1
            ' ValueMatrix reads the cell as a number for the scale width and for the four margin
            ' factors below.
            m_TrendViewer.ScaleWidthFactor = m_VsFlex.ValueMatrix(row, 2)
            row += 1
            m_TrendViewer.SetMarginFactor(enumMargins.rmLeft, m_VsFlex.ValueMatrix(row, 2))
            row += 1
            m_TrendViewer.SetMarginFactor(enumMargins.rmTop, m_VsFlex.ValueMatrix(row, 2))
            row += 1
            m_TrendViewer.SetMarginFactor(enumMargins.rmRight, m_VsFlex.ValueMatrix(row, 2))
            row += 1
            m_TrendViewer.SetMarginFactor(enumMargins.rmBottom, m_VsFlex.ValueMatrix(row, 2))
            row += 1
            SC0.FollowModeButton = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            SC1.FollowModeButton = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1
            m_TrendViewer.DockingScales = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1
            m_TrendViewer.DataWindows = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1


            ''''''''<Font>
            row += 1
            ' The font comes from the font dialog, not from the name cell in row 19: it is either
            ' the font ReadTrendData passed in or the one chosen in ShowFontDialog.
            font = Nothing
            ExchangeFont(font, True)
            m_TrendViewer.Font = font
            row += 1
            m_TrendViewer.FixedFont = CTrendSettingsConverter.GetBoolVal(m_VsFlex.TextMatrix(row, 2))
            row += 1

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
