Imports TrendViewer3.Net20

''' <summary>
''' Property page "Curves\General": the number of curves and the curve buttons. Rows: Curves
''' subtotal 1, Number of Curves 2, Curve Buttons 3.
''' </summary>
Public Class CFxPageCurveGeneral
    Inherits CFxPageTrend

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Builds the page below the header row that InitPropPage leaves, so the subtotal goes in at
    ''' index 1 and each AddItem appends after it. The row counter follows the index of the last row
    ''' added: 1 after the subtotal, 2 after Number of Curves, 3 after Curve Buttons.
    ''' </summary>
    Protected Overrides Function ReadTrendData() As Boolean
        Try
            If IsNotInitialized() = True Then
                Return False
            End If
            Dim row As Integer = 0

            AddCustomSubtotal("Curves", Color.Gray, 1, 1)
            row += 1
            ' The tab-separated fields fill the six grid columns: empty, name, value, type code,
            ' spare and description. Type 0 edits the curve count as free text.
            m_VsFlex.AddItem(vbTab & "Number of Curves" & vbTab & m_TrendViewer.Curves & vbTab & 0 & vbTab & vbTab & "Number of curves of the chart.")
            row += 1
            ' Type 1 makes this a list row. Its choices are attached on the next step, once the
            ' counter has reached this row's index.
            m_VsFlex.AddItem(vbTab & "Curve Buttons" & vbTab & CTrendSettingsConverter.GetCurveButtonPosStr(m_TrendViewer.CurveButtons) & vbTab & 1 & vbTab & vbTab & "Where the buttons that show and hide the curves are placed.")
            row += 1
            ' Row 3 is Curve Buttons, so the pipe-separated choices become its list.
            ' VSFlexCtrlBeforeEdit shows them, and a double click or F4 steps through them.
            SetRowInformation(row, "none|on top|on scales")
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Protected Overrides Function WriteTrendData() As Boolean
        Try
            If IsNotInitialized() = True Then
                Return False
            End If
            ' Starts at the subtotal row and steps to the same indexes that ReadTrendData gave. If
            ' a row is added or reordered there, the same change is needed here.
            Dim row As Integer = 1

            row += 1
            ' ValueMatrix reads the cell as a number. CInt then rounds it, so a typed 3.6 sets 4
            ' curves.
            m_TrendViewer.Curves = CInt(m_VsFlex.ValueMatrix(row, 2))
            row += 1
            m_TrendViewer.CurveButtons = CTrendSettingsConverter.GetCurveButtonPosVal(m_VsFlex.TextMatrix(row, 2))
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
