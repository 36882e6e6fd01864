''' <summary>
''' Converts between Color values and text through overridable methods, where the CColor base
''' returns String.Empty or Color.Empty. CARGBColorConverter writes a color as space-padded "ARGB
''' (a,r,g,b)". It reads a color back by keeping only the numeric characters and commas.
''' CStringColorConverter yields String.Empty for any color and the default Color for any text.
''' </summary>
Public Class CColor
    Public Overridable Function ConvertToString(ByVal colorVal As Color) As String
        Return String.Empty
    End Function

    Public Overridable Function ConvertFromString(ByVal colorVal As String) As Color
        Return Color.Empty
    End Function
End Class

Public Class CARGBColorConverter
    Inherits CColor

    Public Overrides Function ConvertToString(ByVal colorVal As Color) As String
        ' Color.Empty maps to String.Empty, which ConvertFromString maps back to Color.Empty.
        If colorVal = Color.Empty Then
            Return String.Empty
        End If
        Dim sRet As String
        sRet = "     ARGB (" & Trim(Str(colorVal.A)) & "," & Trim(Str(colorVal.R)) & "," & Trim(Str(colorVal.G)) & "," & Trim(Str(colorVal.B)) & ")"
        Return sRet
    End Function

    Public Overrides Function ConvertFromString(ByVal colorVal As String) As Color
        Dim retColor As Color = Color.Empty
        If colorVal = String.Empty Then
            Return retColor
        End If
        Dim parts() As String
        Dim i As Integer
        Dim sNumbers As String
        Try
            sNumbers = String.Empty
            For i = 0 To colorVal.Length - 1
                ' Only characters IsNumeric accepts and commas are kept, so "     ARGB
                ' (255,10,20,30)" becomes "255,10,20,30".
                If IsNumeric(colorVal(i)) Or CStr(colorVal(i)) = "," Then
                    sNumbers &= CStr(colorVal(i))
                End If
            Next
            parts = sNumbers.Split(","c)
            ' Fewer than four fields gives Color.Empty, and any fields after the fourth are
            ' ignored.
            If parts.Length < 4 Then
                Return retColor
            End If
            ' An empty field becomes 0 through Val, and a component outside 0 to 255 makes
            ' FromArgb throw.
            retColor = Color.FromArgb(CInt(Val(parts(0))), CInt(Val(parts(1))), CInt(Val(parts(2))), CInt(Val(parts(3))))
        Catch ex As Exception
            Return Color.Empty
        End Try
        Return retColor
    End Function
End Class

Public Class CStringColorConverter
    Inherits CColor

    Public Overrides Function ConvertToString(ByVal colorVal As Color) As String
        Return String.Empty
    End Function

    Public Overrides Function ConvertFromString(ByVal colorVal As String) As Color
        If colorVal = String.Empty Then
            Return Color.Empty
        End If
        Dim retColor As Color
        Return retColor
    End Function
End Class
