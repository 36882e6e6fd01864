' Converts trend viewer settings between integer codes or .NET enum values and the option texts
' shown to users, and between number or text arrays and delimited strings. The cStrCombo constants
' hold each option list as one pipe-delimited string. Each Get...Str method turns a code into its
' text, and the matching Get...Val method turns that text back into the code. Every member is
' Shared, so no state is kept between calls and the methods can be called in any order. The Select
' Case lookups never raise on bad input; they fall back to a default entry or to a sentinel such
' as -1 or an "Invalid" text.
Imports TrendViewer

''' <summary>
''' Holds only Shared methods and Const fields, so callers use it without creating an instance.
''' </summary>
Public NotInheritable Class CTrendSettingsConverter


 ''' <summary>
 ''' Each cStrCombo constant is one pipe-delimited list of option texts. Several Get...Str methods
 ''' pick entries out of these constants by splitting on "|", so reordering a constant changes what
 ''' they return. The other Get...Str methods and all Get...Val methods repeat the texts as
 ''' literals, and those literals must be kept matching the constants by hand.
 ''' </summary>
 Public Const cStrComboBool As String = "True|False"
 ''' <summary>
 ''' Each entry starts with its own code ("0 - ", "1 - " and so on), and GetStripChartStyleVal
 ''' matches these full texts, including that prefix.
 ''' </summary>
 Public Const cStrComboStripChartStyle As String = "0 - No strip charts|1 - strip charts at the left|2 - strip charts at the right|3 - strip charts at both sides"
 Public Const cStrComboLanguage As String = "English|French|German|Italian|Spanish"
 Public Const cStrComboXScaleType As String = "Decimal Scale|Angle Scale|Logarithmic Scale|Time Scale"
 Public Const cStrComboXScaleAuxType As String = "Classic|Grid"
 Public Const cStrComboXScales As String = "1.X-Scale|2.X-Scale"
 Public Const cStrComboXScalePosRow As String = "1.Row|2.Row"
 Public Const cStrComboXScalePosGroup As String = "top|bottom"
 Public Const cStrComboYScalePosGroup As String = "left|right"
 Public Const cStrComboYScaleType As String = "Decimal Scale|Angle Scale|Logarithmic Scale"
 Public Const cStrComboYScaleAuxType As String = "Classic|Grid"
 ''' <summary>
 ''' These three lists have ten entries each, but GetYScalesStr, GetYScalePosRowStr and
 ''' GetYScalePosColumnStr build their text arithmetically, so they can produce texts beyond these
 ''' lists; for example, column index 20 gives "21.Column".
 ''' </summary>
 Public Const cStrComboYScales As String = "1.Y-Scale|2.Y-Scale|3.Y-Scale|4.Y-Scale|5.Y-Scale|6.Y-Scale|7.Y-Scale|8.Y-Scale|9.Y-Scale|10.Y-Scale"
 Public Const cStrComboYScalePosColumn As String = "1.Column|2.Column|3.Column|4.Column|5.Column|6.Column|7.Column|8.Column|9.Column|10.Column"
 Public Const cStrComboYScalePosRow As String = "1.Row|2.Row|3.Row|4.Row|5.Row|6.Row|7.Row|8.Row|9.Row|10.Row"
 Public Const cStrComboInterpolStyle As String = "linear|steps right|centered steps|steps left|binary"
 Public Const cStrComboCurveButtonPos As String = "none|on top|on scales"
 Public Const cStrComboCurveRangeFillMode As String = "none|dithered|hatched"
 Public Const cStrComboCurvenumFloodStyle As String = "none|value|curve"
 ''' <summary>
 ''' Only two step values have texts: -1 for automatic and 0 for none.
 ''' </summary>
 Public Const cStrComboCurveStyleStep As String = "-1: (auto)|0: (none)"
 ''' <summary>
 ''' A symbol's position in this list is its code plus one, because symNoSymbol has code -1; for
 ''' example, symCircle is at position 4 and has code 3.
 ''' </summary>
 Public Const cStrComboCurveSymbols As String = "symNoSymbol|symTriangle|symSquare|symRhomb|symCircle|symPlusCross|symXCross|symAsterisk|symSquarePlusCross|symSquareXCross|symRhombPlusCross|symCirclePlusCross|symCircleXCross"
 Public Const cStrComboCurveMove As String = "mcNone|mcAll|mcCurve|mcPoints"
 Public Const cStrComboCurveNumbers As String = "cnCurve1|cnCurve2|cnCurve3|cnCurve4|cnCurve5|cnCurve6|cnCurve7|cnCurve8|cnCurve9|cnCurve10"
 Public Const cStrComboRulerTypes As String = "rlNoRuler|rlVert|rlHoriz"
 Public Const cStrComboTextAlign As String = "center|left|right"
 Public Const cStrComboHTextAlign As String = "Grid|Text"
 Public Const cStrComboOrientation As String = "Classic|Fixed curve window"
 ''' <summary>
 ''' The order of this list matches the indices used by GetTrendCursorStr.
 ''' </summary>
 Public Const cStrComboTrendCursor As String = "tcStandard|tcTVRuler|tcTHRuler|tcScLButton|tcScRButton|tcScMButton|tcTLButton|tcTRButton|tcTMButton"


 ''' <summary>
 ''' Both Boolean branches assign a value, so the initial empty string is never returned. The texts
 ''' match cStrComboBool and the labels in GetBoolVal.
 ''' </summary>
 Public Overloads Shared Function GetBoolStr(ByVal index As Boolean) As String
  Dim value As String = [String].Empty
  Select Case index
   Case False
    value = "False"
    Exit Select
   Case True
    value = "True"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Returns the enum member name; for example, DashStyle.Dot gives "Dot". For a number that is not
 ''' defined in DashStyle, Enum.GetName returns Nothing.
 ''' </summary>
 Public Overloads Shared Function GetLineStyleStr(ByVal style As System.Drawing.Drawing2D.DashStyle) As String

  Return [Enum].GetName(GetType(System.Drawing.Drawing2D.DashStyle), style)


 End Function

 ''' <summary>
 ''' Reverses GetLineStyleStr. Enum.Parse is called without ignoreCase, so the name must match
 ''' exactly. It also accepts numeric text such as "2", and it throws ArgumentException for an
 ''' unknown name.
 ''' </summary>
 Public Overloads Shared Function GetLineStyleObj(ByVal name As String) As System.Drawing.Drawing2D.DashStyle

  Return DirectCast([Enum].Parse(GetType(System.Drawing.Drawing2D.DashStyle), name), System.Drawing.Drawing2D.DashStyle)


 End Function

 ''' <summary>
 ''' Builds a combo list from the enum member names, in enum value order; for DashStyle this gives
 ''' "Solid|Dash|Dot|DashDot|DashDotDot|Custom". If T is not an enum, Enum.GetNames throws, and the
 ''' Catch returns an empty string.
 ''' </summary>
 Public Overloads Shared Function GetStyleComboBoxStr(Of T)() As String
  Dim result As String = String.Empty
  Try
   Dim t_Type As Type = GetType(T)
   Dim styleNames As Array = [Enum].GetNames(t_Type)

   For Each value As String In styleNames

    ' The separator is added only after the first name, so the result has no leading or trailing
    ' pipe.
    If result <> String.Empty Then
     result += "|"
    End If

    result += value
   Next
   Return result
  Catch ex As Exception
   Return String.Empty
  End Try
 End Function

 ''' <summary>
 ''' Codes 0 to 6 map to texts that begin with their own code. Any other code gives "0 - solid",
 ''' which GetFillStyleVal reads back as 0.
 ''' </summary>
 Public Overloads Shared Function GetFillStyleStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "0 - solid"
    Exit Select
   Case 1
    value = "1 - horizontal"
    Exit Select
   Case 2
    value = "2 - vertical"
    Exit Select
   Case 3
    value = "3 - fdiagonal"
    Exit Select
   Case 4
    value = "4 - bdiagonal"
    Exit Select
   Case 5
    value = "5 - cross"
    Exit Select
   Case 6
    value = "6 - diagcross"
    Exit Select
   Case Else
    value = "0 - solid"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Splits the constant again in each case and takes the entry at the code's position; for example,
 ''' 2 gives "2 - strip charts at the right". Any code outside 0 to 3 gives entry 0.
 ''' </summary>
 Public Overloads Shared Function GetStripChartStyleStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = CStrComboStripChartStyle.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboStripChartStyle.Split("|".ToCharArray())(1)
    Exit Select
   Case 2
    value = CStrComboStripChartStyle.Split("|".ToCharArray())(2)
    Exit Select
   Case 3
    value = CStrComboStripChartStyle.Split("|".ToCharArray())(3)
    Exit Select
   Case Else
    value = CStrComboStripChartStyle.Split("|".ToCharArray())(0)
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 4 give English, French, German, Italian and Spanish, in the order of
 ''' cStrComboLanguage. Any other code gives English.
 ''' </summary>
 Public Overloads Shared Function GetLanguageStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = CStrComboLanguage.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboLanguage.Split("|".ToCharArray())(1)
    Exit Select
   Case 2
    value = CStrComboLanguage.Split("|".ToCharArray())(2)
    Exit Select
   Case 3
    value = CStrComboLanguage.Split("|".ToCharArray())(3)
    Exit Select
   Case 4
    value = CStrComboLanguage.Split("|".ToCharArray())(4)
    Exit Select
   Case Else
    value = CStrComboLanguage.Split("|".ToCharArray())(0)
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Code 0 gives "1.X-Scale" and code 1 gives "2.X-Scale"; any other code falls back to the first
 ''' entry.
 ''' </summary>
 Public Overloads Shared Function GetXScalesStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = CStrComboXScales.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboXScales.Split("|".ToCharArray())(1)
    Exit Select
   Case Else
    value = CStrComboXScales.Split("|".ToCharArray())(0)
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 3 come from cStrComboXScaleType. Any other code gives "Invalid Scale", which is not
 ''' in that list; GetXScaleTypeVal maps it to -1.
 ''' </summary>
 Public Overloads Shared Function GetXScaleTypeStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = CStrComboXScaleType.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboXScaleType.Split("|".ToCharArray())(1)
    Exit Select
   Case 2
    value = CStrComboXScaleType.Split("|".ToCharArray())(2)
    Exit Select
   Case 3
    value = CStrComboXScaleType.Split("|".ToCharArray())(3)
    Exit Select
   Case Else
    value = "Invalid Scale"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Any code other than 0 or 1 gives "Invalid", which GetXScaleAuxTypeVal maps back to -1.
 ''' </summary>
 Public Overloads Shared Function GetXScaleAuxTypeStr(ByVal index As Integer) As String
  Dim value As String = String.Empty

  Select Case index
   Case 0
    value = CStrComboXScaleAuxType.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboXScaleAuxType.Split("|".ToCharArray())(1)
    Exit Select
   Case Else
    value = "Invalid"
    Exit Select
  End Select

  Return value
 End Function


 ''' <summary>
 ''' Unlike most lookups here, the fallback for an unknown code is entry 1, "bottom", not entry 0.
 ''' GetXScalePosGroupVal uses the same fallback.
 ''' </summary>
 Public Overloads Shared Function GetXScalePosGroupStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = CStrComboXScalePosGroup.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboXScalePosGroup.Split("|".ToCharArray())(1)
    Exit Select
   Case Else
    value = CStrComboXScalePosGroup.Split("|".ToCharArray())(1)
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Any code other than 0 or 1 gives "1.Row".
 ''' </summary>
 Public Overloads Shared Function GetXScalePosRowStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = CStrComboXScalePosRow.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboXScalePosRow.Split("|".ToCharArray())(1)
    Exit Select
   Case Else
    value = CStrComboXScalePosRow.Split("|".ToCharArray())(0)
    Exit Select
  End Select
  Return value
 End Function


 ''' <summary>
 ''' Builds the text from the code instead of looking it up: index 2 becomes Val(3), which CStr
 ''' turns into "3", giving "3.Y-Scale". There is no range check, so -1 gives "0.Y-Scale" and 12
 ''' gives "13.Y-Scale".
 ''' </summary>
 Public Overloads Shared Function GetYScalesStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  value = CStr(Val(index + 1)) & ".Y-Scale"
  Return value
 End Function

 ''' <summary>
 ''' Uses literals equal to the three entries of cStrComboYScaleType; Y scales have no "Time Scale".
 ''' Any other code gives "Invalid Scale", which GetYScaleTypeVal maps to -1.
 ''' </summary>
 Public Overloads Shared Function GetYScaleTypeStr(ByVal index As Integer) As String
  Dim value As String = String.[Empty]
  Select Case index
   Case 0
    value = "Decimal Scale"
    Exit Select
   Case 1
    value = "Angle Scale"
    Exit Select
   Case 2
    value = "Logarithmic Scale"
    Exit Select
   Case Else
    value = "Invalid Scale"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Any code other than 0 or 1 gives "Invalid", which GetYScaleAuxTypeVal maps to -1.
 ''' </summary>
 Public Overloads Shared Function GetYScaleAuxTypeStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = CStrComboYScaleAuxType.Split("|".ToCharArray())(0)
    Exit Select
   Case 1
    value = CStrComboYScaleAuxType.Split("|".ToCharArray())(1)
    Exit Select
   Case Else
    value = "Invalid"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Uses four codes: 0 top, 1 bottom, 2 left, 3 right. cStrComboYScalePosGroup lists only
 ''' "left|right", so in that list "left" is at position 0 even though its code here is 2. Any
 ''' unknown code gives "left".
 ''' </summary>
 Public Overloads Shared Function GetYScalePosGroupStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "top"
    Exit Select
   Case 1
    value = "bottom"
    Exit Select
   Case 2
    value = "left"
    Exit Select
   Case 3
    value = "right"
    Exit Select
   Case Else
    value = "left"
    Exit Select
  End Select
  Return value
 End Function


 ''' <summary>
 ''' Any index above 10 is reset to 0 before adding one; for example, 4 gives "5.Row" and 11 gives
 ''' "1.Row". Negative indices are not adjusted, so -1 gives "0.Row".
 ''' </summary>
 Public Overloads Shared Function GetYScalePosRowStr(ByVal index As Integer) As String

  Dim value As String = String.Empty

  If index > 10 Then
   index = 0
  End If
  value = (index + 1) & ".Row"
  Return value
 End Function

 ''' <summary>
 ''' Same scheme as the row text, but the reset threshold is 32: 5 gives "6.Column" and 33 gives
 ''' "1.Column".
 ''' </summary>
 Public Overloads Shared Function GetYScalePosColumnStr(ByVal index As Integer) As String

  Dim value As String = String.Empty
  If index > 32 Then
   index = 0
  End If
  value = (index + 1) & ".Column"
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 2 follow cStrComboCurveButtonPos; any other code gives "none".
 ''' </summary>
 Public Overloads Shared Function GetCurveButtonPosStr(ByVal index As Integer) As String
  Dim value As String = String.Empty

  Select Case index
   Case 0
    value = "none"
    Exit Select
   Case 1
    value = "on top"
    Exit Select
   Case 2
    value = "on scales"
    Exit Select
   Case Else
    value = "none"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 4 follow the order of cStrComboInterpolStyle; any other code gives "linear".
 ''' </summary>
 Public Overloads Shared Function GetInterpolStyleStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "linear"
    Exit Select
   Case 1
    value = "steps right"
    Exit Select
   Case 2
    value = "centered steps"
    Exit Select
   Case 3
    value = "steps left"
    Exit Select
   Case 4
    value = "binary"
    Exit Select
   Case Else
    value = "linear"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 2 follow cStrComboCurveRangeFillMode; any other code gives "none".
 ''' </summary>
 Public Overloads Shared Function GetCurveRangeFillModeStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "none"
    Exit Select
   Case 1
    value = "dithered"
    Exit Select
   Case 2
    value = "hatched"
    Exit Select
   Case Else
    value = "none"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 2 follow cStrComboCurvenumFloodStyle; any other code gives "none".
 ''' </summary>
 Public Overloads Shared Function GetCurvenumFloodStyleStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "none"
    Exit Select
   Case 1
    value = "value"
    Exit Select
   Case 2
    value = "curve"
    Exit Select
   Case Else
    value = "none"
    Exit Select
  End Select
  Return value
 End Function
 ''' <summary>
 ''' Only -1 has its own text. Every other code, positive ones included, gives "0: (none)", which
 ''' GetCurveStyleStepVal reads back as 0.
 ''' </summary>
 Public Overloads Shared Function GetCurveStyleStepStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case -1
    value = "-1: (auto)"
    Exit Select
   Case 0
    value = "0: (none)"
    Exit Select
   Case Else
    value = "0: (none)"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes start at -1 for symNoSymbol, so code 3 gives "symCircle". Any code outside -1 to 11 also
 ''' gives "symNoSymbol".
 ''' </summary>
 Public Overloads Shared Function GetCurveSymbolsStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case -1
    value = "symNoSymbol"
    Exit Select
   Case 0
    value = "symTriangle"
    Exit Select
   Case 1
    value = "symSquare"
    Exit Select
   Case 2
    value = "symRhomb"
    Exit Select
   Case 3
    value = "symCircle"
    Exit Select
   Case 4
    value = "symPlusCross"
    Exit Select
   Case 5
    value = "symXCross"
    Exit Select
   Case 6
    value = "symAsterisk"
    Exit Select
   Case 7
    value = "symSquarePlusCross"
    Exit Select
   Case 8
    value = "symSquareXCross"
    Exit Select
   Case 9
    value = "symRhombPlusCross"
    Exit Select
   Case 10
    value = "symCirclePlusCross"
    Exit Select
   Case 11
    value = "symCircleXCross"
    Exit Select
   Case Else
    value = "symNoSymbol"
    Exit Select
  End Select
  Return value
 End Function


 ''' <summary>
 ''' Curve names are one-based while codes are zero-based: code 0 gives "cnCurve1" and code 9 gives
 ''' "cnCurve10". Any other code gives "cnCurve1".
 ''' </summary>
 Public Overloads Shared Function GetCurveNumbersStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "cnCurve1"
    Exit Select
   Case 1
    value = "cnCurve2"
    Exit Select
   Case 2
    value = "cnCurve3"
    Exit Select
   Case 3
    value = "cnCurve4"
    Exit Select
   Case 4
    value = "cnCurve5"
    Exit Select
   Case 5
    value = "cnCurve6"
    Exit Select
   Case 6
    value = "cnCurve7"
    Exit Select
   Case 7
    value = "cnCurve8"
    Exit Select
   Case 8
    value = "cnCurve9"
    Exit Select
   Case 9
    value = "cnCurve10"
    Exit Select
   Case Else
    value = "cnCurve1"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 2 follow cStrComboRulerTypes; any other code gives "rlNoRuler".
 ''' </summary>
 Public Overloads Shared Function GetRulerTypesStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "rlNoRuler"
    Exit Select
   Case 1
    value = "rlVert"
    Exit Select
   Case 2
    value = "rlHoriz"
    Exit Select
   Case Else
    value = "rlNoRuler"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 3 follow cStrComboCurveMove; any other code gives "mcNone".
 ''' </summary>
 Public Overloads Shared Function GetCurveMoveTypesStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
    value = "mcNone"
    Exit Select
   Case 1
    value = "mcAll"
    Exit Select
   Case 2
    value = "mcCurve"
    Exit Select
   Case 3
    value = "mcPoints"
    Exit Select
   Case Else
    value = "mcNone"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 2 follow cStrComboTextAlign; any other code gives "center".
 ''' </summary>
 Public Overloads Shared Function GetTextAlignStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
     value = "center"
    Exit Select
   Case 1
     value = "left"
    Exit Select
   Case 2
     value = "right"
    Exit Select
   Case Else
     value = "center"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Code 1 gives "Text"; every other code gives "Grid".
 ''' </summary>
 Public Overloads Shared Function GetHTextAlignStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
     value = "Grid"
    Exit Select
   Case 1
     value = "Text"
    Exit Select
    Case Else
     value = "Grid"
        Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Code 1 gives "Fixed curve window"; every other code gives "Classic".
 ''' </summary>
 Public Overloads Shared Function GetOrientationStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
     value = "Classic"
    Exit Select
   Case 1
     value = "Fixed curve window"
    Exit Select
   Case Else
     value = "Classic"
    Exit Select
  End Select
  Return value
 End Function

 ''' <summary>
 ''' Codes 0 to 8 give the entries of cStrComboTrendCursor in order; any other code gives
 ''' "tcStandard".
 ''' </summary>
 Public Overloads Shared Function GetTrendCursorStr(ByVal index As Integer) As String
  Dim value As String = String.Empty
  Select Case index
   Case 0
     value = "tcStandard"
    Exit Select
   Case 1
     value = "tcTVRuler"
    Exit Select
   Case 2
     value = "tcTHRuler"
    Exit Select
   Case 3
     value = "tcScLButton"
    Exit Select
   Case 4
     value = "tcScRButton"
    Exit Select
   Case 5
     value = "tcScMButton"
    Exit Select
   Case 6
     value = "tcTLButton"
    Exit Select
   Case 7
     value = "tcTRButton"
    Exit Select
   Case 8
     value = "tcTMButton"
    Exit Select
   Case Else
     value = "tcStandard"
    Exit Select
  End Select
  Return value
 End Function


#Region "void"
 ''' <summary>
 ''' Any text that matches neither label, Nothing included, gives False.
 ''' </summary>
 Public Overloads Shared Function GetBoolVal(ByVal index As String) As Boolean
  Dim value As Boolean = False
  Select Case index
   Case "False"
    value = False
    Exit Select
   Case "True"
    value = True
    Exit Select
   Case Else
    value = False
    Exit Select
  End Select
  Return value
 End Function
  ''' <summary>
  ''' Matches numbered labels from "0 - solid" to "5 - invisible" and returns their codes 0 to 5. A
  ''' DashStyle name such as "Dash", as returned by GetLineStyleStr, matches no label and gives 0.
  ''' </summary>
  Public Overloads Shared Function GetLineStyleVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "0 - solid"
     value = 0
     Exit Select
    Case "1 - dash"
     value = 1
     Exit Select
    Case "2 - dot"
     value = 2
     Exit Select
    Case "3 - dashdot"
     value = 3
     Exit Select
    Case "4 - dashdotdot"
     value = 4
     Exit Select
    Case "5 - invisible"
     value = 5
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function
  ''' <summary>
  ''' Reverses GetFillStyleStr: each of the seven labels gives its code 0 to 6, and any other text
  ''' gives 0.
  ''' </summary>
  Public Overloads Shared Function GetFillStyleVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "0 - solid"
     value = 0
     Exit Select
    Case "1 - horizontal"
     value = 1
     Exit Select
    Case "2 - vertical"
     value = 2
     Exit Select
    Case "3 - fdiagonal"
     value = 3
     Exit Select
    Case "4 - bdiagonal"
     value = 4
     Exit Select
    Case "5 - cross"
     value = 5
     Exit Select
    Case "6 - diagcross"
     value = 6
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function
  ''' <summary>
  ''' Matches the full entries of cStrComboStripChartStyle, so "1 - strip charts at the left" gives
  ''' 1. A bare "1" is unknown and gives 0.
  ''' </summary>
  Public Overloads Shared Function GetStripChartStyleVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "0 - No strip charts"
     value = 0
     Exit Select
    Case "1 - strip charts at the left"
     value = 1
     Exit Select
    Case "2 - strip charts at the right"
     value = 2
     Exit Select
    Case "3 - strip charts at both sides"
     value = 3
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function
  ''' <summary>
  ''' Reverses GetLanguageStr; any unknown language name gives 0, English.
  ''' </summary>
  Public Overloads Shared Function GetLanguageVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "English"
     value = 0
     Exit Select
    Case "French"
     value = 1
     Exit Select
    Case "German"
     value = 2
     Exit Select
    Case "Italian"
     value = 3
     Exit Select
    Case "Spanish"
     value = 4
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function

  ''' <summary>
  ''' "1.X-Scale" gives 0 and "2.X-Scale" gives 1; any other text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetXScalesVal(ByVal index As String) As Integer
   Dim value As Integer = 0

   Select Case index
    Case "1.X-Scale"
     value = 0
     Exit Select
    Case "2.X-Scale"
     value = 1
     Exit Select

    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function

 ''' <summary>
 ''' Keeps the code as text and converts it once with Convert.ToInt32 at the end; every branch
 ''' overwrites the initial "0". "Time Scale" gives 3, and any unknown text, such as "Invalid
 ''' Scale", gives -1.
 ''' </summary>
 Public Overloads Shared Function GetXScaleTypeVal(ByVal index As String) As Integer
  Dim value As String = 0.ToString()
  Select Case index
    Case "Decimal Scale"
        value = (0).ToString()
        Exit Select
    Case "Angle Scale"
        value = (1).ToString()
        Exit Select
    Case "Logarithmic Scale"
        value = (2).ToString()
        Exit Select
    Case "Time Scale"
        value = (3).ToString()
        Exit Select
    Case Else
        value = (-1).ToString()
        Exit Select
  End Select
  Return Convert.ToInt32(value)
 End Function

 ''' <summary>
 ''' Same text-then-convert pattern: "Classic" gives 0, "Grid" gives 1, and any other text,
 ''' including "Invalid", gives -1.
 ''' </summary>
 Public Overloads Shared Function GetXScaleAuxTypeVal(ByVal index As String) As Integer
  Dim value As String = 0.ToString()
  Select Case index
    Case "Classic"
        value = (0).ToString()
        Exit Select
    Case "Grid"
        value = (1).ToString()
        Exit Select
    Case Else
        value = (-1).ToString()
        Exit Select
  End Select
  Return Convert.ToInt32(value)
    End Function

  ''' <summary>
  ''' Has no "Time Scale" case, so that text gives -1 here, as any unknown text does.
  ''' </summary>
  Public Overloads Shared Function GetYScaleTypeVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "Decimal Scale"
     value = 0
     Exit Select
    Case "Angle Scale"
     value = 1
     Exit Select
    Case "Logarithmic Scale"
     value = 2
     Exit Select
    Case Else
     value = -1
     Exit Select
   End Select
   Return value
  End Function

  ''' <summary>
  ''' "Classic" gives 0, "Grid" gives 1, and any other text gives -1.
  ''' </summary>
  Public Overloads Shared Function GetYScaleAuxTypeVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "Classic"
     value = 0
     Exit Select
    Case "Grid"
     value = 1
     Exit Select
    Case Else
     value = -1
     Exit Select
   End Select

   Return value

  End Function

  ''' <summary>
  ''' Any unknown text gives 1, matching the "bottom" fallback in GetXScalePosGroupStr.
  ''' </summary>
  Public Overloads Shared Function GetXScalePosGroupVal(ByVal index As String) As Integer
   Dim value As Integer = 0

   Select Case index
    Case "top"
     value = 0
     Exit Select
    Case "bottom"
     value = 1
     Exit Select
    Case Else
     value = 1
     Exit Select

   End Select

   Return value
  End Function

  ''' <summary>
  ''' "2.Row" gives 1; any other text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetXScalePosRowVal(ByVal index As String) As Integer
   Dim value As Integer = 0

   Select Case index
    Case "1.Row"
     value = 0
     Exit Select
    Case "2.Row"
     value = 1
     Exit Select
    Case Else
     value = 0
     Exit Select

   End Select

   Return value
  End Function

  ''' <summary>
  ''' Removes ".Y-Scale" and subtracts one from the remaining number: "3.Y-Scale" becomes "3", which
  ''' gives 2. If CInt raises, for example on "abc", On Error Resume Next skips the assignment, and
  ''' the function returns its default value of 0. "0.Y-Scale" gives -1.
  ''' </summary>
  Public Overloads Shared Function GetYScalesVal(ByVal index As String) As Integer
   Dim str As String = String.Empty
   str = Replace(index, ".Y-Scale", "")
   On Error Resume Next
   GetYScalesVal = CInt(str) - 1
  End Function

  ''' <summary>
  ''' Any unknown text gives 2, matching the "left" fallback in GetYScalePosGroupStr.
  ''' </summary>
  Public Overloads Shared Function GetYScalePosGroupVal(ByVal index As String) As Integer
   Dim value As Integer = 0

   Select Case index
    Case "top"
     value = 0
     Exit Select
    Case "bottom"
     value = 1
     Exit Select
    Case "left"
     value = 2
     Exit Select
    Case "right"
     value = 3
     Exit Select
    Case Else
     value = 2
     Exit Select
   End Select

   Return value
  End Function

  ''' <summary>
  ''' Same removal scheme as GetYScalesVal: "5.Row" gives 4, and text that CInt cannot convert
  ''' leaves the default return value of 0.
  ''' </summary>
  Public Overloads Shared Function GetYScalePosRowVal(ByVal index As String) As Integer
   Dim str As String = String.Empty
   str = Replace(index, ".Row", "")
   On Error Resume Next
   GetYScalePosRowVal = CInt(str) - 1

  End Function

  ''' <summary>
  ''' "6.Column" gives 5; text that CInt cannot convert gives 0, because the failed assignment is
  ''' skipped.
  ''' </summary>
  Public Overloads Shared Function GetYScalePosColumnVal(ByVal index As String) As Integer
   Dim str As String = String.Empty
   str = Replace(index, ".Column", "")
   On Error Resume Next
   GetYScalePosColumnVal = CInt(str) - 1
  End Function

  ''' <summary>
  ''' Every branch overwrites the initial -1, so the result is always 0, 1 or 2.
  ''' </summary>
  Public Overloads Shared Function GetCurveButtonPosVal(ByVal index As String) As Integer
   Dim value As Integer = -1
   Select Case index
    Case "none"
     value = 0
     Exit Select
    Case "on top"
     value = 1
     Exit Select
    Case "on scales"
     value = 2
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select

   Return value
  End Function
  ''' <summary>
  ''' Reverses GetInterpolStyleStr; any unknown text gives 0, linear.
  ''' </summary>
  Public Overloads Shared Function GetInterpolStyleVal(ByVal index As String) As Integer
   Dim value As Integer = 0

   Select Case index
    Case "linear"
     value = 0
     Exit Select
    Case "steps right"
     value = 1
     Exit Select
    Case "centered steps"
     value = 2
     Exit Select
    Case "steps left"
     value = 3
     Exit Select
    Case "binary"
     value = 4
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function
  ''' <summary>
  ''' Reverses GetCurveRangeFillModeStr; any unknown text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetCurveRangeFillModeVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "none"
     value = 0
     Exit Select
    Case "dithered"
     value = 1
     Exit Select
    Case "hatched"
     value = 2
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function

  ''' <summary>
  ''' Reverses GetCurvenumFloodStyleStr; any unknown text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetCurvenumFloodStyleVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "none"
     value = 0
     Exit Select
    Case "value"
     value = 1
     Exit Select
    Case "curve"
     value = 2
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function

  ''' <summary>
  ''' Only "-1: (auto)" gives -1; every other text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetCurveStyleStepVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "-1: (auto)"
     value = -1
     Exit Select
    Case "0: (none)"
     value = 0
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function
  ''' <summary>
  ''' "symNoSymbol" and any unknown text both give -1; the other names give 0 to 11, their position
  ''' in cStrComboCurveSymbols minus one.
  ''' </summary>
  Public Overloads Shared Function GetCurveSymbolsVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "symNoSymbol"
     value = -1
     Exit Select
    Case "symTriangle"
     value = 0
     Exit Select
    Case "symSquare"
     value = 1
     Exit Select
    Case "symRhomb"
     value = 2
     Exit Select
    Case "symCircle"
     value = 3
     Exit Select
    Case "symPlusCross"
     value = 4
     Exit Select
    Case "symXCross"
     value = 5
     Exit Select
    Case "symAsterisk"
     value = 6
     Exit Select
    Case "symSquarePlusCross"
     value = 7
     Exit Select
    Case "symSquareXCross"
     value = 8
     Exit Select
    Case "symRhombPlusCross"
     value = 9
     Exit Select
    Case "symCirclePlusCross"
     value = 10
     Exit Select
    Case "symCircleXCross"
     value = 11
     Exit Select
    Case Else
     value = -1
     Exit Select
   End Select
   Return value
  End Function

  ''' <summary>
  ''' Converts the one-based curve name to a zero-based code: "cnCurve10" gives 9. Any unknown text
  ''' gives 0.
  ''' </summary>
  Public Overloads Shared Function GetCurveNumbersVal(ByVal index As String) As Integer
   Dim value As Integer = 0
   Select Case index
    Case "cnCurve1"
     value = 0
     Exit Select
    Case "cnCurve2"
     value = 1
     Exit Select
    Case "cnCurve3"
     value = 2
     Exit Select
    Case "cnCurve4"
     value = 3
     Exit Select
    Case "cnCurve5"
     value = 4
     Exit Select
    Case "cnCurve6"
     value = 5
     Exit Select
    Case "cnCurve7"
     value = 6
     Exit Select
    Case "cnCurve8"
     value = 7
     Exit Select
    Case "cnCurve9"
     value = 8
     Exit Select
    Case "cnCurve10"
     value = 9
     Exit Select
    Case Else
     value = 0
     Exit Select
   End Select
   Return value
  End Function

  ''' <summary>
  ''' Builds the code as text and converts it with Convert.ToInt32; every branch assigns, so the
  ''' empty start value is never converted. Any unknown text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetRulerTypesVal(ByVal index As String) As Integer
   Dim value As String = String.Empty
   Select Case index
    Case "rlNoRuler"
     value = (0).ToString()
     Exit Select
    Case "rlVert"
     value = (1).ToString()
     Exit Select
    Case "rlHoriz"
     value = (2).ToString()
     Exit Select
    Case Else
     value = (0).ToString()
        Exit Select
   End Select
   Return Convert.ToInt32(value)
  End Function

  ''' <summary>
  ''' Same text-then-convert pattern; "mcPoints" gives 3, and any unknown text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetCurveMoveTypesVal(ByVal index As String) As Integer
   Dim value As String = String.Empty
   Select Case index
    Case "mcNone"
     value = (0).ToString()
     Exit Select
    Case "mcAll"
     value = (1).ToString()
     Exit Select
    Case "mcCurve"
     value = (2).ToString()
     Exit Select
    Case "mcPoints"
     value = (3).ToString()
     Exit Select
    Case Else
     value = (0).ToString()
     Exit Select
   End Select
   Return Convert.ToInt32(value)
  End Function

  ''' <summary>
  ''' "left" gives 1 and "right" gives 2; "center" and any unknown text give 0.
  ''' </summary>
  Public Overloads Shared Function GetTextAlignVal(ByVal index As String) As Integer
   Dim value As String = String.Empty
   Select Case index
    Case "center"
		value = (0).ToString()
     Exit Select
    Case "left"
        value = (1).ToString()
        Exit Select
    Case "right"
        value = (2).ToString()
        Exit Select
    Case Else
     value = (0).ToString()
     Exit Select
   End Select
   Return Convert.ToInt32(value)
  End Function

  ''' <summary>
  ''' Only "Text" gives 1; every other text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetHTextAlignVal(ByVal index As String) As Integer
   Dim value As String = String.Empty
   Select Case index
    Case "Grid"
		value = (0).ToString()
     Exit Select
    Case "Text"
		value = (1).ToString()
		Exit Select
		Case Else
		value = (0).ToString()
		Exit Select
   End Select

   Return Convert.ToInt32(value)
  End Function

  ''' <summary>
  ''' Only "Fixed curve window" gives 1; every other text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetOrientationVal(ByVal index As String) As Integer
   Dim value As String = String.Empty
   Select Case index
			Case "Classic"
				value = (0).ToString()
				Exit Select
			Case "Fixed curve window"
				value = (1).ToString()
				Exit Select
			Case Else
				value = (0).ToString()
				Exit Select
   End Select

   Return Convert.ToInt32(value)
  End Function

  ''' <summary>
  ''' "tcTHRuler" gives 1 and "tcTVRuler" gives 2. From "tcScLButton" on, the codes 3 to 8 follow
  ''' the order of cStrComboTrendCursor. Any unknown text gives 0.
  ''' </summary>
  Public Overloads Shared Function GetTrendCursorVal(ByVal index As String) As Integer
   Dim value As String = String.Empty
   Select Case index
    Case "tcStandard"
     value = (0).ToString()
     Exit Select
    Case "tcTHRuler"
     value = (1).ToString()
     Exit Select
    Case "tcTVRuler"
     value = (2).ToString()
     Exit Select
    Case "tcScLButton"
     value = (3).ToString()
     Exit Select
    Case "tcScRButton"
     value = (4).ToString()
     Exit Select
    Case "tcScMButton"
     value = (5).ToString()
     Exit Select
    Case "tcTLButton"
     value = (6).ToString()
     Exit Select
    Case "tcTRButton"
     value = (7).ToString()
     Exit Select
    Case "tcTMButton"
     value = (8).ToString()
     Exit Select
    Case Else
     value = (0).ToString()
     Exit Select
   End Select
   Return Convert.ToInt32(value)
  End Function


#End Region

  ''' <summary>
  ''' Joins the strings with "|"; for example, {"A", "B", "C"} gives "A|B|C", and an empty array
  ''' gives "". There is no Try here, so a Nothing array raises when value.Length is read.
  ''' </summary>
  Public Overloads Shared Function GetTimeZoneArrayStr(ByVal value As String()) As String
   Dim timeZoneStr As String = String.Empty
   For index As Integer = 0 To value.Length - 1
    timeZoneStr += value(index)
    ' Adds the separator only between items, so the result never ends with a pipe.
    If index < value.Length - 1 Then
     timeZoneStr += "|"
    End If
   Next
   Return timeZoneStr
  End Function
  ''' <summary>
  ''' Joins the numbers with ";" using Single.ToString, which formats with the current culture. With
  ''' "." as the decimal separator, {1.5, 2} gives "1.5;2". A Nothing array makes the For Each
  ''' raise, and the Catch turns that into an empty string.
  ''' </summary>
  Public Overloads Shared Function GetFloatArrayStr(ByVal array As Single()) As String
   Dim result As String = String.Empty
   Try
    Dim ctrlItem As Single
    For Each ctrlItem In array
     If result <> String.Empty Then
      result += ";"
     End If
     result += ctrlItem.ToString()
    Next

   Catch ezcol As Exception
    Return String.Empty
   End Try
   Return result
  End Function

  ''' <summary>
  ''' Reverses GetFloatArrayStr by splitting on ";". value must not be Nothing, because Trim runs
  ''' before the Try. Blank input returns New Single(0) {}, which is a one-element array holding 0,
  ''' not an empty array.
  ''' </summary>
  Public Overloads Shared Function GetStringFromFloatArray(ByVal value As String) As Single()
   Dim result As String = String.Empty
   Dim arrayStr As String()
   Dim fltArray As Single()
   If value.Trim().Length = 0 Then
    Return New Single(0) {}
   End If
   Try
    Dim item As String
    ' Convert.ToSingle parses with the current culture. "1.5;2" gives {1.5, 2}, but an empty item,
    ' as in "1;;2" or from a trailing ";", raises FormatException. The Catch then returns the
    ' one-element array {0}.
    arrayStr = value.Split(";"c)
    ' The array is sized to the number of split items, and i tracks the next slot to fill.
    fltArray = New Single(arrayStr.Length - 1) {}
    Dim i As Integer = 0
    For Each item In arrayStr
     fltArray(i) = Convert.ToSingle(item)
     i += 1
    Next
    Return fltArray
   Catch ezcol As Exception
    Return New Single(0) {}
   End Try
  End Function

End Class
