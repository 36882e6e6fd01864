' Formats and parses dates in the current culture, where the CDateTime base only returns empty
' strings and False. The Double overloads use OLE Automation dates, converting with FromOADate and
' ToOADate around the DateTime versions. A failed parse returns False and leaves resVal unchanged.
Imports System.Globalization

Public Class CDateTime
    Public Overridable Function GetDateTimeFormat() As String
        Return String.Empty
    End Function

    Public Overridable Function ConvertToString(ByVal dateVal As DateTime) As String
        Return String.Empty
    End Function

    Public Overridable Function ConvertToString(ByVal dateVal As Double) As String
        Return String.Empty
    End Function

    Public Overridable Function ConvertFromString(ByVal dateVal As String, ByRef resVal As DateTime) As Boolean
        Return False
    End Function

    Public Overridable Function ConvertFromString(ByVal dateVal As String, ByRef resVal As Double) As Boolean
        Return False
    End Function
End Class

Public Class CDateTimeConverter
    Inherits CDateTime

    Public Overrides Function GetDateTimeFormat() As String
        ' This matches what ConvertToString produces, because formatting with a culture and no
        ' format string uses the general pattern: short date, a space, long time.
        Return CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern & " " & CultureInfo.CurrentCulture.DateTimeFormat.LongTimePattern
    End Function

    Public Overrides Function ConvertToString(ByVal dateVal As DateTime) As String
        Dim sRet As String = dateVal.ToString(CultureInfo.CurrentCulture.DateTimeFormat)
        Return sRet
    End Function

    Public Overrides Function ConvertToString(ByVal dateVal As Double) As String
        ' The whole part counts days and the fraction is the time of day, so adding 0.5 adds
        ' twelve hours. Values outside the OLE Automation range throw here.
        Dim dtVal As DateTime = DateTime.FromOADate(dateVal)
        Dim sRet As String = ConvertToString(dtVal)
        Return sRet
    End Function

    Public Overrides Function ConvertFromString(ByVal dateVal As String, ByRef resVal As DateTime) As Boolean
        Dim bRet As Boolean = False
        Dim dtTemp As DateTime
        ' Or does not short-circuit, so TryParse also runs on an empty string. It uses the current
        ' culture, the same culture Parse uses next, so Parse should not throw after this check.
        If dateVal = String.Empty Or Not DateTime.TryParse(dateVal, dtTemp) Then
            Return bRet
        End If
        resVal = DateTime.Parse(dateVal, CultureInfo.CurrentCulture.DateTimeFormat)
        bRet = True
        Return bRet
    End Function

    Public Overrides Function ConvertFromString(ByVal dateVal As String, ByRef resVal As Double) As Boolean
        Dim bRet As Boolean = False
        Dim dtTemp As DateTime
        If dateVal = String.Empty Or Not DateTime.TryParse(dateVal, dtTemp) Then
            Return bRet
        End If
        ' The parsed DateTime is turned into an OLE Automation number for the Double result.
        resVal = DateTime.Parse(dateVal, CultureInfo.CurrentCulture.DateTimeFormat).ToOADate()
        bRet = True
        Return bRet
    End Function
End Class
