''' <summary>
''' Output list that Trace appends to while the form is visible. Once InitializeDialog has set
''' m_Once, a repeated message replaces the last line with a count, so "Draw" sent three times shows
''' "Draw", then "Draw 1", then "Draw 2".
''' </summary>
Public Class CfrmOutput
    Private m_Once As Boolean = False
    Private m_Count As Integer = 0
    Private m_LastMsg As String = String.Empty
    Public Sub New()

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

    End Sub

    Public Sub InitializeDialog()
        Me.lstOutput.Items.Clear()
        Me.m_Count = 0
        Me.m_LastMsg = String.Empty
        Me.m_Once = True
        If Not Me.Text.StartsWith("TV3.Net ") Then Me.Text = "TV3.Net " & Me.Text
    End Sub

    Public Sub Trace(ByVal msg As String)
        If Not Me.Visible Then Return
        Dim str As String = String.Empty
        If (0 < Me.lstOutput.Items.Count) Then
            str = CStr(Me.lstOutput.Items(lstOutput.Items.Count - 1))
        End If

        If ((Me.m_Once = True) And (msg = Me.m_LastMsg)) Then
            Me.m_Count += 1
            msg = msg & " " & Me.m_Count
            ' After Clear, an empty message equals the empty m_LastMsg, and this check keeps the
            ' empty list from being indexed.
            If (lstOutput.Items.Count <> 0) Then
                Me.lstOutput.Items(lstOutput.Items.Count - 1) = msg
            End If
        Else
            Me.m_Count = 0
            Me.m_LastMsg = msg
            Me.lstOutput.Items.Add(msg)
        End If
    End Sub
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Me.lstOutput.Items.Clear()
        ' Resetting m_LastMsg makes the next message start a new line, and that path resets
        ' m_Count.
        Me.m_LastMsg = String.Empty
    End Sub
End Class
