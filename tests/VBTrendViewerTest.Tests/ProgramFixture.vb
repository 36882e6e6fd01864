Imports TrendViewer3.Net20

' The test program's main form, shown, with its chart; controls are found by name as a user
' finds them on the screen. Each test disposes the forms it opened.
Public Class ProgramFixture
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
    End Sub

    Public Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Function ShowMain() As VBTrendViewerTest.CfrmMainNew
        Dim main As New VBTrendViewerTest.CfrmMainNew()
        main.Show()
        Return main
    End Function

    Public Shared Function Chart(main As Form) As TrendViewer
        Return Find(Of TrendViewer)(main, "TrendViewer1")
    End Function

    Public Shared Sub Click(parent As Control, name As String)
        Find(Of Button)(parent, name).PerformClick()
    End Sub

End Class
