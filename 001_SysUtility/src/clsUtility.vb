Imports System.Globalization
Imports System.Text

''' <summary>
''' Shared conversions used by every part: Base64 of UTF-8 text (credentials in data.db), the
''' bytes of SOAP text, and the compact date/time texts (yyyyMMdd, HHmmss, yyyyMMddHHmmss) that
''' the database and the screens exchange.
''' </summary>
Public Class clsUtility

    Public Shared Function StrToBase64Str(ByVal str As String) As String
        Return Convert.ToBase64String(Encoding.UTF8.GetBytes(If(str, "")))
    End Function

    Public Shared Function Base64ToStr(ByVal base64 As String) As String
        Return Encoding.UTF8.GetString(Base64ToBytes(base64))
    End Function

    ''' <summary>
    ''' The UTF-8 bytes of the text (SOAP bodies and the WS-Security digest parts).
    ''' </summary>
    Public Shared Function StrToBase64Bytes(ByVal str As String) As Byte()
        Return Encoding.UTF8.GetBytes(If(str, ""))
    End Function

    Public Shared Function Base64ToBytes(ByVal base64 As String) As Byte()
        Return Convert.FromBase64String(If(base64, ""))
    End Function

    ''' <summary>
    ''' A database value as display text; DBNull and Nothing give "".
    ''' </summary>
    Public Shared Function DBStr2Disp(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return CStr(value)
    End Function

    ''' <summary>
    ''' A number as text with the given decimals and no grouping, so that the result formats to
    ''' itself again. Text that is no number gives 0.
    ''' </summary>
    Public Shared Function NumberFormat(ByVal value As Object, ByVal decimals As Integer) As String
        Dim number As Decimal = 0
        If value IsNot Nothing AndAlso Not IsDBNull(value) Then
            Decimal.TryParse(CStr(value), NumberStyles.Any, CultureInfo.CurrentCulture, number)
        End If
        Return Math.Round(number, Math.Max(decimals, 0), MidpointRounding.AwayFromZero).ToString("F" & Math.Max(decimals, 0), CultureInfo.CurrentCulture)
    End Function

    ''' <summary>
    ''' Seconds as "HH:mm:ss", with "d." before it when a day or more, e.g. 90061 gives "1.01:01:01".
    ''' </summary>
    Public Shared Function SecondsToDDHHMMSS(ByVal seconds As Long) As String
        Dim ts = TimeSpan.FromSeconds(Math.Max(seconds, 0))
        Dim hms = String.Format("{0:00}:{1:00}:{2:00}", ts.Hours, ts.Minutes, ts.Seconds)
        If ts.Days > 0 Then Return ts.Days & "." & hms
        Return hms
    End Function

    Public Shared Function HHmmss2Date(ByVal hhmmss As String) As Date
        Return Date.ParseExact(hhmmss, "HHmmss", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function HHmmss2Seconds(ByVal hhmmss As String) As Integer
        Return CInt(HHmmss2Date(hhmmss).TimeOfDay.TotalSeconds)
    End Function

    Public Shared Function HHmmss2TimeDisplay(ByVal hhmmss As String) As String
        Return HHmmss2Date(hhmmss).ToString("HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function yyyyMMdd2Date(ByVal yyyymmdd As String) As Date
        Return Date.ParseExact(yyyymmdd, "yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function yyyyMMdd2DateDisplay(ByVal yyyymmdd As String) As String
        Return yyyyMMdd2Date(yyyymmdd).ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function yyyyMMddHHmmss2Date(ByVal yyyymmddhhmmss As String) As Date
        Return Date.ParseExact(yyyymmddhhmmss, "yyyyMMddHHmmss", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Date2yyyyMMdd(ByVal value As Date) As String
        Return value.ToString("yyyyMMdd", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Date2yyyyMMddHHmmss(ByVal value As Date) As String
        Return value.ToString("yyyyMMddHHmmss", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Date2HHmmss(ByVal value As Date) As String
        Return value.ToString("HHmmss", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Date2yyyyMMddDisplay(ByVal value As Date) As String
        Return value.ToString("yyyy/MM/dd", CultureInfo.InvariantCulture)
    End Function

    Public Shared Function Date2yyyyMMddHHmmssDisplay(ByVal value As Date) As String
        Return value.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture)
    End Function

End Class
