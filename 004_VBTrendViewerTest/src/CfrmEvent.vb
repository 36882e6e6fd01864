' Forwards the trend viewer's pre-draw and post-draw callbacks to a CEventPostPreDraw object, but
' only while a button has switched on the matching flag. InitializeDialog stores the viewer,
' creates that object and clears both flags, so it must run before either flag is set. The Reset
' button switches both flags off.
Imports TrendViewer3.Net20
Public Class CfrmEvent
    Private m_Trend As TrendViewer = Nothing
    Private m_PreClick As Boolean = False
    Public m_PostClick As Boolean = False
    Private m_TestEvent As CEventPostPreDraw = Nothing
    Private m_CurPos As Integer = 0

    Public Sub InitializeDialog(ByVal tv As TrendViewer)
        Me.m_Trend = tv
        Me.m_TestEvent = New CEventPostPreDraw
        ' The prefix is added only when missing, so calling InitializeDialog again does not stack
        ' it.
        If Not Me.Text.StartsWith("TV3.Net ") Then Me.Text = "TV3.Net " & Me.Text
        Me.m_PreClick = False
        Me.m_PostClick = False
    End Sub

    Public Sub PreEvent(ByVal hdc As IntPtr, ByVal IRLeft As Long, ByVal IRTop As Long, ByVal IRWidth As Long, ByVal IRHeight As Long)
        If (Me.m_PreClick = True) Then
            Me.m_TestEvent.PreDraw(hdc, IRLeft, IRTop, IRWidth, IRHeight)
        End If
    End Sub
    Public Sub PostEvent(ByVal hdc As IntPtr, ByVal IRLeft As Long, ByVal IRTop As Long, ByVal IRWidth As Long, ByVal IRHeight As Long)
        If (Me.m_PostClick = True) Then
            ' m_CurPos is never changed here, so the rectangle passes through unshifted.
            Me.m_TestEvent.PostDraw(hdc, IRLeft + Me.m_CurPos, IRTop, IRWidth, IRHeight)
        End If
    End Sub

    Private Sub cmdPostDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPostDraw.Click
        Me.m_PostClick = True
    End Sub

    Private Sub cmdPreDraw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreDraw.Click
        Me.m_PreClick = True
    End Sub

    Private Sub cmdReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReset.Click
        Me.m_PostClick = False
        Me.m_PreClick = False
    End Sub
End Class
