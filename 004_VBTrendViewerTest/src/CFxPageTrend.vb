' Base for property pages that edit a TrendViewer through a classic flex grid; it holds the
' viewer, the dialogs and the converters, and leaves the row layout to ReadTrendData and
' WriteTrendData in derived pages. InitializeClass must run first. InitPropPage then resets the
' base page and fills the grid through ReadTrendData, and Accept pushes the grid back through
' WriteTrendData. The dialog handlers put the chosen value in column 2 of the selected row, where
' WriteTrendData reads it. Accept, UpdatePropertyPage and the grid event forwarders do nothing, or
' return False, until a viewer has been supplied.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic
Imports TrendViewer3.Net20


Public MustInherit Class CFxPageTrend
    Inherits CFxPage

#Region "Declarations"

    ''' <summary>
    ''' Stays Nothing until InitializeClass runs. IsNotInitialized checks only this field, so the
    ''' dialogs and converters are assumed set whenever it is.
    ''' </summary>
    Protected m_TrendViewer As TrendViewer = Nothing
    Protected m_ColorDialog As ColorDialog = Nothing
    Protected m_FontDialog As FontDialog = Nothing
    Protected m_OpenFileDialog As OpenFileDialog = Nothing
    Protected m_DateTimeDialog As DateTimePicker = Nothing
    ''' <summary>
    ''' Declared as CColor but created as CARGBColorConverter in InitializeClass; it turns colors
    ''' into the strings kept in grid cells and back.
    ''' </summary>
    Protected m_ColorView As CColor = Nothing
    Protected m_DateTime As CDateTime = Nothing


#End Region

    ''' <summary>
    ''' Derived pages must add rows in ReadTrendData in exactly the order WriteTrendData reads them
    ''' back by index.
    ''' </summary>
    Protected MustOverride Function ReadTrendData() As Boolean
    Protected MustOverride Function WriteTrendData() As Boolean

    Public Sub New()

    End Sub

#Region "Data Transfer"

    ''' <summary>
    ''' Exceptions from ReadTrendData become False here, so InitPropPage still goes on to re-enable
    ''' redraw.
    ''' </summary>
    Private Function AddPageItems() As Boolean
        Try
            Return ReadTrendData()

        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Function IsNotInitialized() As Boolean
        Return IsNothing(m_TrendViewer)
    End Function

#End Region

#Region "Handle Different Formats"
    Protected Overrides Sub ShowDateTimeFormat()
        Dim row As Long
        Dim col As Long
        row = m_VsFlex.RowSel
        col = m_VsFlex.ColSel
        m_VsFlex.SetCellStyle(row, col, m_VsFlex.Styles("DateTime"))
    End Sub

    ''' <summary>
    ''' The dialog is always opened with the viewer's current font, not the last choice. The chosen
    ''' name goes to column 2 and the color's ARGB value to SetRowInformation. The dialog keeps the
    ''' chosen font, which is how WriteTrendData picks it up through ExchangeFont.
    ''' </summary>
    Protected Overrides Sub ShowFontDialog()
        Dim col As Long
        Dim row As Long
        Dim fontColor As Color
        ' Font must be located in Col2
        col = 2
        row = m_VsFlex.RowSel
        m_FontDialog.Font = m_TrendViewer.Font
        m_FontDialog.ShowDialog()
        m_VsFlex.TextMatrix(row, col) = m_FontDialog.Font.Name
        fontColor = m_FontDialog.Color
        SetRowInformation(row, fontColor.ToArgb)

    End Sub

    ''' <summary>
    ''' Round trip through the converter: column 2 text parsed to a Color seeds the dialog, and the
    ''' chosen color is written back as converter text, while SetRowInformation receives
    ''' Color.ToString instead.
    ''' </summary>
    Protected Overrides Sub ShowColorDialog()
        Dim row As Long
        Dim strColor As String
        Dim tempColor As Color
        Dim newColor As Color
        row = m_VsFlex.RowSel
        strColor = m_VsFlex.TextMatrix(row, 2)
        tempColor = m_ColorView.ConvertFromString(strColor)
        m_ColorDialog.Color = tempColor
        m_ColorDialog.ShowDialog()
        newColor = m_ColorDialog.Color
        m_VsFlex.TextMatrix(row, 2) = m_ColorView.ConvertToString(newColor)
        SetRowInformation(row, newColor.ToString)
    End Sub
    ''' <summary>
    ''' Only an OK result changes the cell, and the full path goes to column 2.
    ''' </summary>
    Protected Overrides Sub ShowOpenDialog()
        Dim row As Long
        Dim fileName As String
        row = m_VsFlex.RowSel
        If m_OpenFileDialog.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        fileName = m_OpenFileDialog.FileName
        m_VsFlex.TextMatrix(row, 2) = fileName


    End Sub

    ''' <summary>
    ''' Moves a font between the caller and the shared font dialog: True copies the dialog font into
    ''' f, False loads f into the dialog. ReadTrendData uses False to seed the dialog, and
    ''' WriteTrendData uses True to read it back.
    ''' </summary>
    Public Function ExchangeFont(ByRef f As Font, ByVal loadFromDialog As Boolean) As Boolean
        If loadFromDialog = True Then
            f = m_FontDialog.Font
        Else
            m_FontDialog.Font = f

        End If

    End Function

#End Region

#Region "Property Page"

    ''' <summary>
    ''' Writes the grid to the viewer; returns False when no viewer is set, when WriteTrendData
    ''' fails or when it throws.
    ''' </summary>
    Public Function Accept() As Boolean
        Try


            If IsNotInitialized() = True Then
                Return False
            End If

            Return WriteTrendData()

        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Overloads Function UpdatePropertyPage() As Boolean
        Try

            If IsNotInitialized() = True Then
                Return False
            End If
            Return InitPropPage()

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The base version always returns False; derived pages may override it.
    ''' </summary>
    Public Overridable Overloads Function UpdatePropertyPage(subItemIndex As Integer) As Boolean
        Try
            ' handled in derived classes
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Must be called before anything else: it creates the color and date converters, stores the
    ''' dialogs and the viewer, then lets the base class take the grid and returns that result.
    ''' </summary>
    Public Function InitializeClass(ByRef VSFlexCtrl As C1FlexGridClassic, ByRef colorDlg As ColorDialog, ByRef fontDlg As FontDialog, ByRef openFileDlg As OpenFileDialog, ByRef trendObj As TrendViewer) As Boolean
        Try     ' Declare the Classes for Color and DateTime Conversions
            m_ColorView = New CARGBColorConverter
            m_DateTime = New CDateTimeConverter
            m_ColorDialog = colorDlg
            m_FontDialog = fontDlg
            m_OpenFileDialog = openFileDlg
            m_TrendViewer = trendObj
            Return MyBase.InitializeClass(VSFlexCtrl)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' The result is True only if both the base reset and ReadTrendData succeed. An exception from
    ''' ColWidth or from the earlier steps returns False, and redraw stays disabled if it had
    ''' already been turned off.
    ''' </summary>
    Public Function InitPropPage() As Boolean
        Try
            Dim result As Boolean = False

            ' Super's function will set selrow and selcol and
            ' collapse the base tree
            ' this must be called first
            result = MyBase.InitPropPage()
            ' This call is safe because the actual grid VSFlexCtrl
            ' (ie TrendGeneral grid) does not contain a datetime.
            ' set the default datetime format from the user
            ' this function will fall back to short date
            ' if a user does not a short date format configured.
            InitDateTimeFormat(m_DateTime)
            ' Do not redraw until ALL items are added
            m_VsFlex.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.Disabled
            ' Since our grid is now a 4 columns
            ' there is no need to scroll tothe right
            result = result And AddPageItems()
            ' Widens column 1, where the setting names go.
            m_VsFlex.ColWidth(1) = 250

            ' Allow redraw after ALL items are added
            m_VsFlex.Redraw = C1.Win.C1FlexGrid.Classic.RedrawSettings.Buffered
            Return result
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Each forwarder from here down ignores the event until a viewer is set and otherwise hands it
    ''' to the base page; most of them also swallow any exception.
    ''' </summary>
    Public Sub VSFlexCtrlBeforeEdit(ByVal Row As Long, ByVal Col As Long, ByVal Cancel As Boolean, _
        ByRef ButtonImage As System.Drawing.Image)
        Try


            ' THIS EVENT IS NOT FORWARDED DIRECTLY TO THIS CLASS
            ' EVERY CLASS MUST PROVIDE THE EVENT AND CALL THE
            ' BASE CLASS PASSING AND RETURNING USING BYREF

            If IsNotInitialized() = True Then
                Exit Sub
            End If

            MyBase.VSFlexCtrlBeforeEdit(Row, Col, Cancel, ButtonImage)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub VSFlexCtrlDblClick()

        If IsNotInitialized() = True Then
            Exit Sub
        End If

        MyBase.VSFlexCtrlDblClick()
    End Sub


    Public Sub VSFlexCtrlBeforeRowColChange(ByVal OldRow As Long, ByVal OldCol As Long, _
        ByVal NewRow As Long, ByVal NewCol As Long, ByVal Cancel As Boolean)

        If IsNotInitialized() = True Then
            Exit Sub
        End If

        MyBase.VSFlexCtrlBeforeRowColChange(OldRow, OldCol, NewRow, NewCol, Cancel)

    End Sub
    Public Sub VSFlexCtrlCellButtonClick(ByVal Row As Long, ByVal Col As Long)
        Try


            If IsNotInitialized() = True Then
                Exit Sub
            End If

            MyBase.VSFlexCtrlCellButtonClick(Row, Col)

        Catch ex As Exception
        End Try
    End Sub
    Public Sub VSFlexCtrlCellEnter()
        Try


            If IsNotInitialized() = True Then
                Exit Sub
            End If

            MyBase.VSFlexCtrlCellEnter()
        Catch ex As Exception
        End Try
    End Sub
    Public Sub VSFlexCtrlDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs)
        Try


            If IsNotInitialized() = True Then
                Exit Sub
            End If

            ' Unlike the other forwarders, this one also passes the color converter to the base
            ' draw routine.
            MyBase.VSFlexCtrlDrawCell(sender, e, m_ColorView)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub VSFlexCtrlKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer)
        Try


            If IsNotInitialized() = True Then
                Exit Sub
            End If

            MyBase.VSFlexCtrlKeyDown(KeyCode, Shift)
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Without a viewer this Integer property returns Nothing, which is 0; otherwise it returns the
    ''' viewer's YScales value.
    ''' </summary>
    Public ReadOnly Property YScaleCount As Integer
        Get
            If IsNotInitialized() = True Then
                Return Nothing
            End If

            Dim retVal As Integer = 10
            retVal = m_TrendViewer.YScales
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Follows the same rule, using the viewer's Curves value.
    ''' </summary>
    Public ReadOnly Property CurveCount As Integer
        Get
            If IsNotInitialized() = True Then
                Return Nothing
            End If

            Dim retVal As Integer = 10
            retVal = m_TrendViewer.Curves
            Return retVal
        End Get
    End Property

End Class
