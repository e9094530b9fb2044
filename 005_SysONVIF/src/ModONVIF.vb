' Shared helpers for building ONVIF SOAP requests: service namespace constants, a registry of
' authentication entries by login ID, and the WS-Security UsernameToken header. GetNewLoginID
' picks a free key in G_Auths. GetSecurityHeader reads one entry and calls GetWSUsernameToken to
' compute the password digest from the nonce, created time and password. GetNonce and
' GetCreatedTimeString produce strings in the forms the header carries, and GetCurrentUTCDateTime
' moves a saved UTC time forward by the local time elapsed since it was saved.
Imports System
Imports System.Text
Imports System.Security.Cryptography
Imports SysUtility

Module ModONVIF
    Public Const XML_HEADER As String = "<?xml version=""1.0"" encoding=""utf-8""?>"

    ''' <summary>
    ''' WSDL namespace URIs for each ONVIF service.
    ''' </summary>
    Public Const ONVIF_WSDL_DEVICE As String = "http://www.onvif.org/ver10/device/wsdl"
    Public const ONVIF_WSDL_MEDIA As String = "http://www.onvif.org/ver10/media/wsdl"
    Public Const ONVIF_WSDL_EVENTS As String = "http://www.onvif.org/ver10/events/wsdl"
    Public Const ONVIF_WSDL_PTZ As String = "http://www.onvif.org/ver20/ptz/wsdl"
    Public Const ONVIF_WSDL_IMAGING As String = "http://www.onvif.org/ver20/imaging/wsdl"
    Public Const ONVIF_WSDL_DEVICEIO As String = "http://www.onvif.org/ver10/deviceIO/wsdl"
    Public const ONVIF_WSDL_ANALYTISC As String = "http://www.onvif.org/ver20/analytics/wsdl"
    Public const ONVIF_WSDL_RECORDING As String = "http://www.onvif.org/ver10/recording/wsdl"
    Public const ONVIF_WSDL_SEARCH As String = "http://www.onvif.org/ver10/search/wsdl"
    Public const ONVIF_WSDL_REPLAY As String = "http://www.onvif.org/ver10/replay/wsdl"

    ''' <summary>
    ''' Must be assigned before any function here reads it; each ClsAuthentication entry supplies
    ''' the username, password, nonce and created time for one login.
    ''' </summary>
    Public G_Auths As Dictionary(Of Integer, ClsAuthentication)
    ''' <summary>
    ''' Returns the smallest non-negative integer that is not yet a key; with keys 0, 1 and 3 it
    ''' returns 2. It does not add the key, so the caller must insert it before asking again, or the
    ''' same ID comes back.
    ''' </summary>
    Public Function GetNewLoginID() As Integer
        Dim nID As Integer = 0
        While G_Auths.ContainsKey(nID)
            nID = nID + 1
        End While

        Return nID
    End Function

    Public Function GetSecurityHeader(ByVal loginID As Integer)
        ' Throws KeyNotFoundException if loginID was never registered.
        Dim clsAuth = G_Auths(loginID)

        ' Read once, so the digest and the Created element are built from the same string.
        Dim createTime = clsAuth.CreatedTime

        Return "<s:Header xmlns:s=""http://www.w3.org/2003/05/soap-envelope"">" +
        "<wsse:Security xmlns:wsse=""http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd"" " +
            "xmlns:wsu=""http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-utility-1.0.xsd"">" +
            "<wsse:UsernameToken>" +
                "<wsse:Username>" + clsAuth.Username + "</wsse:Username>" +
                "<wsse:Password Type=""http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-username-token-profile-1.0#PasswordDigest"">" +
                GetWSUsernameToken(clsAuth.Nonce, createTime, clsAuth.Password) +
                "</wsse:Password>" +
                "<wsse:Nonce>" + clsAuth.Nonce + "</wsse:Nonce>" +
                "<wsu:Created>" + createTime + "</wsu:Created>" +
            "</wsse:UsernameToken>" +
        "</wsse:Security>" +
        "</s:Header>"
    End Function

    ''' <summary>
    ''' Computes Base64(SHA1(nonce bytes + created bytes + password bytes)), the WS-Security
    ''' password digest form.
    ''' </summary>
    Public Function GetWSUsernameToken(ByVal nonceBase64 As String, ByVal createTime As String, ByVal password As String)
        Dim byteNonce = clsUtility.Base64ToBytes(nonceBase64)
        Dim byteTime = clsUtility.StrToBase64Bytes(createTime)
        Dim bytePassword = clsUtility.StrToBase64Bytes(password)

        ' New Byte(n - 1) allocates n elements. With a 16-byte nonce, a 24-byte time and an 8-byte
        ' password, the buffer holds 48 bytes, and the parts are copied at offsets 0, 16 and 40.
        Dim byteWSUsernameToken = New Byte(byteNonce.Length + byteTime.Length + bytePassword.Length - 1) {}
        System.Buffer.BlockCopy(byteNonce, 0, byteWSUsernameToken, 0, byteNonce.Length)
        System.Buffer.BlockCopy(byteTime, 0, byteWSUsernameToken, byteNonce.Length, byteTime.Length)
        System.Buffer.BlockCopy(bytePassword, 0, byteWSUsernameToken, byteNonce.Length + byteTime.Length, bytePassword.Length)

        Dim sha1 As New SHA1Managed
        Return Convert.ToBase64String(sha1.ComputeHash(byteWSUsernameToken))
    End Function

    Private Const validChars As String = "abcdefghijklmnopqrstuvwxyz0123456789" + "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    ''' <summary>
    ''' Each character is chosen from validChars at a random UInt32 mod 62, so a value of 100 gives
    ''' index 38, which is C. The resulting text is then Base64 encoded, so 16 characters give a
    ''' 24-character result.
    ''' </summary>
    Public Function GetNonce(ByVal length As Integer) As String
        Dim ret As New StringBuilder
        Using rand As RandomNumberGenerator = RandomNumberGenerator.Create()
            Dim randomBytes(3) As Byte
            For i As Integer = 0 To length - 1
                rand.GetBytes(randomBytes)
                ret.Append(validChars(CInt(BitConverter.ToUInt32(randomBytes, 0) Mod CUInt(validChars.Length))))
            Next
        End Using
        Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(ret.ToString))
    End Function

    ''' <summary>
    ''' Example: if origLocalDateTime was 10:00:00 and the clock now reads 10:00:05, then 50,000,000
    ''' ticks are added to origUTCDateTime.
    ''' </summary>
    Public Function GetCurrentUTCDateTime(ByVal origLocalDateTime As DateTime, ByVal origUTCDateTime As DateTime) As DateTime
        Try
            ' // Gets the difference between DateTime.Now and
            ' // the amount passed in from the client.

            Dim LocalDateTime As DateTime = DateTime.Now

            Dim result As Long = LocalDateTime.Ticks - origLocalDateTime.Ticks

            Dim difference As New TimeSpan(result)

            Return (origUTCDateTime.AddTicks(result))

        Catch ex As ArgumentNullException
            Console.WriteLine("ArgumentNullException: {0}", ex.Message)
            Return origUTCDateTime

        End Try
    End Function

    ''' <summary>
    ''' Writes the value as given and appends Z without converting it, so the caller must pass a UTC
    ''' time. Month 3 becomes 03 and millisecond 7 becomes 007; the year is not padded.
    ''' </summary>
    Public Function GetCreatedTimeString(ByVal baseDateTime As DateTime) As String
        Dim ret As New StringBuilder
        Dim specifiedDateTime = baseDateTime
        ret.Append(specifiedDateTime.Year.ToString + "-")
        ret.Append(specifiedDateTime.Month.ToString("D2") + "-")
        ret.Append(specifiedDateTime.Day.ToString("D2") + "T")
        ret.Append(specifiedDateTime.Hour.ToString("D2") + ":")
        ret.Append(specifiedDateTime.Minute.ToString("D2") + ":")
        ret.Append(specifiedDateTime.Second.ToString("D2") + ".")
        ret.Append(specifiedDateTime.Millisecond.ToString("D3") + "Z")
        Return ret.ToString
    End Function


End Module
