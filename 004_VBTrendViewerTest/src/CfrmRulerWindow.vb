' Binds a legend window to a TrendViewer and hides one column of the legend's grid, and the resize
' handler keeps the legend filling the form's client area.
Imports TrendViewer3.Net20
Imports TrendViewer3

Public Class CfrmRulerWindow
    Private m_Trend As TrendViewer = Nothing
    Public Sub InitializeDialog(ByVal tv As TrendViewer)
        m_Trend = tv
        Ctl_LegendWnd1.Dispatch = m_Trend
        Dim gr As C1.Win.C1FlexGrid.C1FlexGrid
        Dim col As C1.Win.C1FlexGrid.Column

        ' The grid is taken as the legend's second child control, index 1, and column index 4 is
        ' hidden.
        gr = Ctl_LegendWnd1.Controls(1)
        col = gr.Cols(4)
        col.Visible = False

        Me.Text = "TV3.Net " & Me.Text
    End Sub

    Private Sub CfrmRulerWindow_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        Ctl_LegendWnd1.Top = 0
        Ctl_LegendWnd1.Left = 0
        Ctl_LegendWnd1.Width = Me.ClientSize.Width
        Ctl_LegendWnd1.Height = Me.ClientSize.Height
    End Sub
End Class
