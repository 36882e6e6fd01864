Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

''' <summary>
''' Base of the property pages: holds the grid and its editing. A page row has the columns empty,
''' name, value, type code, spare and description; the type code in column 3 picks the editor of
''' the value: 0 free text, 1 a list of choices, 2 a colour, 3 a font. Subtotal rows only group and
''' have no type code. The pages share one grid, so what a row needs is kept in the grid.
''' </summary>
Public MustInherit Class CFxPage

#Region "Declarations"

    Protected m_VsFlex As C1FlexGridClassic = Nothing

    Private Const cColName As Integer = 1
    Private Const cColValue As Integer = 2
    Private Const cColType As Integer = 3
    Private Const cColComment As Integer = 5

    Private Const cTypeList As Integer = 1
    Private Const cTypeColor As Integer = 2
    Private Const cTypeFont As Integer = 3

#End Region

#Region "Editors"

    Protected Overridable Sub ShowDateTimeFormat()
    End Sub

    Protected Overridable Sub ShowFontDialog()
    End Sub

    Protected Overridable Sub ShowColorDialog()
    End Sub

    Protected Overridable Sub ShowOpenDialog()
    End Sub

#End Region

#Region "Page"

    Public Function InitializeClass(ByRef VSFlexCtrl As C1FlexGridClassic) As Boolean
        Try
            m_VsFlex = VSFlexCtrl
            m_VsFlex.Cols.Count = 6
            m_VsFlex.ColWidth(0) = 10
            m_VsFlex.ColWidth(cColValue) = 150
            m_VsFlex.Cols(cColType).Visible = False
            m_VsFlex.Cols(4).Visible = False
            m_VsFlex.Cols(cColComment).Visible = False
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Empties the grid down to its header row and selects the first value cell.
    ''' </summary>
    Public Function InitPropPage() As Boolean
        Try
            m_VsFlex.Rows = 1
            m_VsFlex.TextMatrix(0, cColName) = "Property"
            m_VsFlex.TextMatrix(0, cColValue) = "Value"
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Sub InitDateTimeFormat(ByVal dateTime As CDateTime)
        m_VsFlex.Styles("DateTime").Format = dateTime.GetDateTimeFormat()
    End Sub

    ''' <summary>
    ''' Keeps with the row its choice list, or the colour of a colour or font row.
    ''' </summary>
    Protected Sub SetRowInformation(ByVal row As Long, ByVal information As String)
        m_VsFlex.RowData(row) = information
    End Sub

    Protected Sub SetRowInformation(ByVal row As Long, ByVal information As Integer)
        m_VsFlex.RowData(row) = information
    End Sub

    ''' <summary>
    ''' Puts a group row with the given text at the given row index.
    ''' </summary>
    Protected Sub AddCustomSubtotal(ByVal text As String, ByVal backColor As Color, ByVal row As Integer, ByVal level As Integer)
        m_VsFlex.AddItem(vbTab & text, row)
        Dim style As New CellStyle
        style.BackColor = backColor
        For col As Integer = 0 To cColValue
            m_VsFlex.SetCellStyle(row, col, style)
        Next
    End Sub

    Public Function CurRowName(ByVal withValue As Boolean) As String
        Dim row As Integer = m_VsFlex.RowSel
        If row < 1 Then Return String.Empty
        If withValue Then Return m_VsFlex.TextMatrix(row, cColName) & ": " & m_VsFlex.TextMatrix(row, cColValue)
        Return m_VsFlex.TextMatrix(row, cColName)
    End Function

    Public Function CurRowComment(ByVal withName As Boolean) As String
        Dim row As Integer = m_VsFlex.RowSel
        If row < 1 Then Return String.Empty
        If withName Then Return m_VsFlex.TextMatrix(row, cColName) & vbCrLf & m_VsFlex.TextMatrix(row, cColComment)
        Return m_VsFlex.TextMatrix(row, cColComment)
    End Function

#End Region

#Region "Grid Events"

    Private Function RowType(ByVal row As Integer) As Integer
        If row < 1 Then Return -1
        If m_VsFlex.TextMatrix(row, cColType) = String.Empty Then Return -1
        Return CInt(Val(m_VsFlex.TextMatrix(row, cColType)))
    End Function

    ''' <summary>
    ''' Only value cells are edited: with a text box, a list of choices or, for colours and fonts,
    ''' a cell button.
    ''' </summary>
    Protected Sub VSFlexCtrlBeforeEdit(ByVal Row As Long, ByVal Col As Long, ByVal Cancel As Boolean, ByRef ButtonImage As System.Drawing.Image)
        Dim type As Integer = RowType(Row)
        If Col <> cColValue Or type < 0 Then
            m_VsFlex.ComboList = Nothing
        ElseIf type = cTypeList And TypeOf m_VsFlex.RowData(Row) Is String Then
            m_VsFlex.ComboList = CStr(m_VsFlex.RowData(Row))
        ElseIf type = cTypeColor Or type = cTypeFont Then
            m_VsFlex.ComboList = "..."
        Else
            m_VsFlex.ComboList = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' A double click on a list value takes the next choice.
    ''' </summary>
    Protected Sub VSFlexCtrlDblClick()
        Dim row As Integer = m_VsFlex.RowSel
        If m_VsFlex.ColSel <> cColValue Or RowType(row) <> cTypeList Or Not TypeOf m_VsFlex.RowData(row) Is String Then Exit Sub
        Dim choices() As String = Split(CStr(m_VsFlex.RowData(row)), "|")
        Dim index As Integer = Array.IndexOf(choices, m_VsFlex.TextMatrix(row, cColValue))
        m_VsFlex.TextMatrix(row, cColValue) = choices((index + 1) Mod choices.Length)
    End Sub

    Protected Sub VSFlexCtrlBeforeRowColChange(ByVal OldRow As Long, ByVal OldCol As Long, ByVal NewRow As Long, ByVal NewCol As Long, ByVal Cancel As Boolean)
        If NewCol <> cColValue And NewRow > 0 Then
            m_VsFlex.ColSel = cColValue
        End If
    End Sub

    Protected Sub VSFlexCtrlCellButtonClick(ByVal Row As Long, ByVal Col As Long)
        Select Case RowType(Row)
            Case cTypeColor
                ShowColorDialog()
            Case cTypeFont
                ShowFontDialog()
        End Select
    End Sub

    Protected Sub VSFlexCtrlCellEnter()
    End Sub

    ''' <summary>
    ''' Colour values get a swatch of their colour at the left of the cell.
    ''' </summary>
    Protected Sub VSFlexCtrlDrawCell(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.OwnerDrawCellEventArgs, ByVal colorView As CColor)
        If e.Col <> cColValue Or RowType(e.Row) <> cTypeColor Then Exit Sub
        Dim swatch As Color = colorView.ConvertFromString(m_VsFlex.TextMatrix(e.Row, cColValue))
        If swatch = Color.Empty Then Exit Sub
        Using brush As New SolidBrush(swatch)
            e.Graphics.FillRectangle(brush, e.Bounds.Left + 2, e.Bounds.Top + 3, 12, e.Bounds.Height - 6)
        End Using
    End Sub

    ''' <summary>
    ''' F4 opens the editor of the value: the next choice of a list, the dialog of a colour or font.
    ''' </summary>
    Protected Sub VSFlexCtrlKeyDown(ByVal KeyCode As Integer, ByVal Shift As Integer)
        If KeyCode <> Keys.F4 Then Exit Sub
        Dim row As Integer = m_VsFlex.RowSel
        If RowType(row) = cTypeList Then
            m_VsFlex.ColSel = cColValue
            VSFlexCtrlDblClick()
        Else
            VSFlexCtrlCellButtonClick(row, cColValue)
        End If
    End Sub

#End Region

End Class
