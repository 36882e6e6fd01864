''' <summary>
''' Returns a display format string: a date-time pattern for type 3, otherwise a numeric pattern.
''' </summary>
Public Class CTVHelper

    Public Function GetFormat(ByVal scType As Integer) As String
        If scType = 3 Then
            Return "dd.mm.yy hh:mm:ss"
        End If

        Return "###0.0#####"
    End Function

End Class
