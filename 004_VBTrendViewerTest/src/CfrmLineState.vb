' Edits the state styles of one curve in a TrendViewer. InitializeDialog stores the viewer and
' curve index and forces the curve to ten state styles. It then fills the index combo and loads
' the selected style into the controls. Picking another index reloads the controls from that
' style. Set State writes the controls back into the selected style and uses the combo text as its
' state value. While the curve-colour box is checked, the colour label is disabled.
Imports TrendViewer3.Net20
Imports System.Drawing.Drawing2D

Public Class CfrmLineState
    Private m_Trend As TrendViewer = Nothing
    Private m_idx As Integer = 0
    Private m_CurveIdx As Integer = 0

    Private Sub UpdateDlg()
        ' Reads the style at the combo's selected index, so a selection must exist whenever count
        ' is above zero; FillCboIndex makes one.
        Dim curve As CTVCurve = Me.m_Trend.GetCurve(CShort(Me.m_CurveIdx))
        Dim count As Integer = curve.StateStylesCount
        Me.txtCount.Text = CStr(count)
        If (0 < count) Then
            Dim i As Integer = Me.cboIndex.SelectedIndex
            Dim v As CTVStateStyle = curve.GetStateStyle(i)
            Dim ls As CTVLineStyle = v.LineStyle
            ' The DashStyle is shown as its integer, and Set State casts that number back to
            ' DashStyle.
            Dim n As Long = CInt(ls.Style)
            Dim w As Long = ls.Width
            Dim c As Color = ls.Color

            Me.txtStyle.Text = CStr(n)
            lblColor.BackColor = c
            txtWidth.Text = CStr(w)
            If (v.OnlyCurveColor = True) Then
                Me.chkCurveColor.Checked = True
            Else
                Me.chkCurveColor.Checked = False
            End If
            ' Called directly because setting Checked to its current value raises no
            ' CheckedChanged, so the label's Enabled state would otherwise lag.
            Me.ChkCurveColorClick()
        End If
    End Sub

    Private Sub FillCboIndex(ByVal idx As Integer)
        Me.cboIndex.Items.Clear()
        Dim curve As CTVCurve = Me.m_Trend.GetCurve(CShort(Me.m_CurveIdx))
        Dim count As Long = curve.StateStylesCount
        If (0 < count) Then
            Dim i As Integer = 0
            For i = 0 To count - 1
                Me.cboIndex.Items.Add(i)
            Next
            ' The list was just cleared, so this selection raises SelectedIndexChanged, which
            ' already runs UpdateDlg once; idx must lie between 0 and count - 1.
            Me.cboIndex.SelectedIndex = idx
            Me.m_idx = idx
        End If
    End Sub

    Private Sub ChkCurveColorClick()
        If (Me.chkCurveColor.Checked() = True) Then
            Me.lblColor.Enabled = False
        Else
            Me.lblColor.Enabled = True
        End If
    End Sub

    Public Sub InitializeDialog(ByVal tv As TrendViewer, ByVal curveId As Integer)
        Me.m_Trend = tv
        Me.m_CurveIdx = curveId
        Dim curve As CTVCurve = Me.m_Trend.GetCurve(CShort(Me.m_CurveIdx))
        ' With ten styles the combo lists 0 to 9.
        curve.StateStylesCount = 10
        Me.FillCboIndex(0)
        Me.UpdateDlg()
    End Sub

    Private Sub cboIndex_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboIndex.SelectedIndexChanged
        Me.UpdateDlg()
        Me.m_idx = Me.cboIndex.SelectedIndex
    End Sub

    Private Sub chkCurveColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCurveColor.CheckedChanged
        Me.ChkCurveColorClick()
    End Sub

    Private Sub cmdSetState_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSetState.Click
        ' Only numeric combo text is accepted. Typing 7 while entry 2 is selected sets State = 7
        ' on style 2, not on style 7.
        If IsNumeric(Me.cboIndex.Text) Then
            Dim i As Integer = Me.cboIndex.SelectedIndex
            Dim curve As CTVCurve = Me.m_Trend.GetCurve(CShort(Me.m_CurveIdx))
            Dim v As CTVStateStyle = curve.GetStateStyle(i)
            Dim oLineStyle As CTVLineStyle = v.LineStyle
            ' txtStyle and txtWidth must hold numbers; otherwise CInt or CShort raises
            ' InvalidCastException before anything is written.
            oLineStyle.Style = CType(CInt(Me.txtStyle.Text), DashStyle)
            oLineStyle.Width = CShort(Me.txtWidth.Text)
            oLineStyle.Color = Me.lblColor.BackColor
            Dim val As Integer = CInt(Conversion.Val(Me.cboIndex.Text))
            v.State = val
            If (Me.chkCurveColor.Checked() = False) Then
                v.OnlyCurveColor = False
            Else
                v.OnlyCurveColor = True
            End If
            ' The entry is replaced by the typed text, so entry 2 then reads "7".
            Me.cboIndex.Items.Item(i) = Me.cboIndex.Text
        End If
    End Sub

    Private Sub frmLineState_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.m_idx = -1
    End Sub

    Private Sub lblColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblColor.Click
        If Me.CmnColorDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' If the dialog is cancelled, the label keeps its colour.
            Me.lblColor.BackColor = Me.CmnColorDialog.Color
        End If
    End Sub
End Class
