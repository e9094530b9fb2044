' Stand-in for an ONVIF network camera (device and media services, SOAP 1.2 over HTTP), so that
' SysONVIF can be run and tested without a real camera. Address, port, user, password and the
' camera's identity come from OnvifCamera.config beside the exe; clock and OSD list are live state.
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports System.Xml

Module ModCamera
    Private Const NS_SOAP As String = "http://www.w3.org/2003/05/soap-envelope"
    Private Const NS_MEDIA As String = "http://www.onvif.org/ver10/media/wsdl"
    Private Const NS_DEVICE As String = "http://www.onvif.org/ver10/device/wsdl"
    Private Const NS_WSSE As String = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-secext-1.0.xsd"
    Private Const NS_WSU As String = "http://docs.oasis-open.org/wss/2004/01/oasis-200401-wss-wssecurity-utility-1.0.xsd"

    Private m_Settings As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' The camera's overlays, each a trt:OSDs element as GetOSDs returns it, keyed by token.
    ''' </summary>
    Private m_OSDs As New Dictionary(Of String, XmlElement)
    Private m_Store As New XmlDocument
    Private m_NextOSD As Integer = 1

    ''' <summary>
    ''' A refused request: HTTP 400 with a SOAP fault whose subcode names the reason.
    ''' </summary>
    Private Class FaultException
        Inherits Exception
        Public ReadOnly Subcode As String
        Public Sub New(ByVal subcode As String, ByVal reason As String)
            MyBase.New(reason)
            Me.Subcode = subcode
        End Sub
    End Class

    Sub Main(ByVal args As String())
        Dim settingsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OnvifCamera.config")
        If args.Length > 0 Then settingsFile = args(0)
        For Each node As XmlNode In LoadXml(File.ReadAllText(settingsFile)).DocumentElement.ChildNodes
            If node.NodeType = XmlNodeType.Element Then m_Settings(node.LocalName) = node.InnerText.Trim()
        Next

        Dim listener As New HttpListener
        listener.Prefixes.Add("http://" & Setting("Address") & ":" & Setting("Port") & "/")
        listener.Start()
        Console.WriteLine("OnvifCamera listening on " & OwnAddress())

        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Try
                Dim status As Integer = 200
                Dim reply As String
                Try
                    Dim request As String
                    Using reader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
                        request = reader.ReadToEnd()
                    End Using
                    reply = Envelope(Answer(request))
                Catch fault As FaultException
                    status = 400
                    reply = Envelope("<s:Fault><s:Code><s:Value>s:Sender</s:Value><s:Subcode><s:Value>" & fault.Subcode &
                        "</s:Value></s:Subcode></s:Code><s:Reason><s:Text xml:lang=""en"">" & Esc(fault.Message) &
                        "</s:Text></s:Reason></s:Fault>")
                End Try
                Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply)
                ctx.Response.StatusCode = status
                ctx.Response.ContentType = "application/soap+xml; charset=utf-8"
                ctx.Response.ContentLength64 = bytes.Length
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
                ctx.Response.Close()
            Catch ex As Exception
                Console.WriteLine("OnvifCamera: " & ex.Message)
                ctx.Response.Abort()
            End Try
        Loop
    End Sub

    Private Function Setting(ByVal name As String) As String
        Return m_Settings(name)
    End Function

    Private Function Esc(ByVal text As String) As String
        Return SecurityElement.Escape(text)
    End Function

    Private Function S(ByVal name As String) As String
        Return Esc(Setting(name))
    End Function

    Private Function OwnAddress() As String
        Return "http://" & Setting("Address") & ":" & Setting("Port")
    End Function

    Private Function LoadXml(ByVal text As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.LoadXml(text)
        Return doc
    End Function

    Private Function Envelope(ByVal body As String) As String
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<s:Envelope xmlns:s=""" & NS_SOAP & """ xmlns:tds=""" & NS_DEVICE & """ xmlns:trt=""" & NS_MEDIA & """" &
            " xmlns:tt=""http://www.onvif.org/ver10/schema"" xmlns:ter=""http://www.onvif.org/ver10/error"">" &
            "<s:Body>" & body & "</s:Body></s:Envelope>"
    End Function

    Private Function FirstChild(ByVal parent As XmlNode, ByVal localName As String) As XmlElement
        If parent Is Nothing Then Return Nothing
        For Each node As XmlNode In parent.ChildNodes
            If node.NodeType = XmlNodeType.Element AndAlso (localName Is Nothing OrElse node.LocalName = localName) Then
                Return DirectCast(node, XmlElement)
            End If
        Next
        Return Nothing
    End Function

    Private Function ChildText(ByVal parent As XmlNode, ByVal localName As String) As String
        Dim node As XmlElement = FirstChild(parent, localName)
        Return If(node Is Nothing, "", node.InnerText.Trim())
    End Function

    ''' <summary>
    ''' Dispatches on the local name of the Body's first child. GetServices and
    ''' GetSystemDateAndTime are answered to anyone; everything else needs a valid UsernameToken.
    ''' </summary>
    Private Function Answer(ByVal request As String) As String
        Dim doc As XmlDocument
        Try
            doc = LoadXml(request)
        Catch ex As XmlException
            Throw New FaultException("ter:WellFormed", "The request is not well-formed XML.")
        End Try
        Dim op As XmlElement = FirstChild(FirstChild(doc.DocumentElement, "Body"), Nothing)
        If op Is Nothing Then Throw New FaultException("ter:InvalidArgVal", "The request has no SOAP Body operation.")

        Select Case op.LocalName
            Case "GetServices"
                ' Any IncludeCapability flag in the request is ignored, so no Capabilities element
                ' is ever returned, while an ONVIF device adds each service's capabilities when
                ' that flag is true.
                Return "<tds:GetServicesResponse>" & Service(NS_DEVICE, "/onvif/device_service") &
                    Service(NS_MEDIA, "/onvif/media_service") & "</tds:GetServicesResponse>"
            Case "GetSystemDateAndTime"
                Return GetSystemDateAndTime()
        End Select

        CheckUser(doc)

        Select Case op.LocalName
            Case "GetDeviceInformation"
                Return "<tds:GetDeviceInformationResponse><tds:Manufacturer>" & S("Manufacturer") & "</tds:Manufacturer>" &
                    "<tds:Model>" & S("Model") & "</tds:Model><tds:FirmwareVersion>" & S("FirmwareVersion") & "</tds:FirmwareVersion>" &
                    "<tds:SerialNumber>" & S("SerialNumber") & "</tds:SerialNumber><tds:HardwareId>" & S("HardwareId") & "</tds:HardwareId>" &
                    "</tds:GetDeviceInformationResponse>"
            Case "GetDNS"
                Return "<tds:GetDNSResponse><tds:DNSInformation><tt:FromDHCP>false</tt:FromDHCP>" &
                    "<tt:DNSManual><tt:Type>IPv4</tt:Type><tt:IPv4Address>" & S("DNS") & "</tt:IPv4Address></tt:DNSManual>" &
                    "</tds:DNSInformation></tds:GetDNSResponse>"
            Case "GetHostname"
                Return "<tds:GetHostnameResponse><tds:HostnameInformation><tt:FromDHCP>false</tt:FromDHCP>" &
                    "<tt:Name>" & S("Hostname") & "</tt:Name></tds:HostnameInformation></tds:GetHostnameResponse>"
            Case "GetNetworkDefaultGateway"
                Return "<tds:GetNetworkDefaultGatewayResponse><tds:NetworkGateway><tt:IPv4Address>" & S("Gateway") &
                    "</tt:IPv4Address></tds:NetworkGateway></tds:GetNetworkDefaultGatewayResponse>"
            Case "GetNetworkInterfaces"
                Return "<tds:GetNetworkInterfacesResponse><tds:NetworkInterfaces token=""" & S("InterfaceToken") & """>" &
                    "<tt:Enabled>true</tt:Enabled><tt:Info><tt:Name>" & S("InterfaceToken") & "</tt:Name>" &
                    "<tt:HwAddress>" & S("HwAddress") & "</tt:HwAddress><tt:MTU>" & S("MTU") & "</tt:MTU></tt:Info>" &
                    "<tt:IPv4><tt:Enabled>true</tt:Enabled><tt:Config><tt:Manual><tt:Address>" & S("Address") & "</tt:Address>" &
                    "<tt:PrefixLength>" & S("PrefixLength") & "</tt:PrefixLength></tt:Manual><tt:DHCP>false</tt:DHCP></tt:Config></tt:IPv4>" &
                    "</tds:NetworkInterfaces></tds:GetNetworkInterfacesResponse>"
            Case "GetNetworkProtocols"
                Return "<tds:GetNetworkProtocolsResponse><tds:NetworkProtocols><tt:Name>HTTP</tt:Name><tt:Enabled>true</tt:Enabled>" &
                    "<tt:Port>" & S("Port") & "</tt:Port></tds:NetworkProtocols></tds:GetNetworkProtocolsResponse>"
            Case "GetProfiles"
                Return "<trt:GetProfilesResponse><trt:Profiles token=""" & S("ProfileToken") & """ fixed=""true"">" &
                    "<tt:Name>" & S("ProfileName") & "</tt:Name>" &
                    "<tt:VideoSourceConfiguration token=""" & S("VideoSourceConfigurationToken") & """>" &
                    "<tt:Name>" & S("VideoSourceConfigurationToken") & "</tt:Name><tt:UseCount>1</tt:UseCount>" &
                    "<tt:SourceToken>" & S("VideoSourceToken") & "</tt:SourceToken>" &
                    "<tt:Bounds x=""0"" y=""0"" width=""" & S("Width") & """ height=""" & S("Height") & """/>" &
                    "</tt:VideoSourceConfiguration></trt:Profiles></trt:GetProfilesResponse>"
            Case "GetOSDs"
                Dim configToken As String = ChildText(op, "ConfigurationToken")
                Dim list As New StringBuilder
                For Each osd As XmlElement In m_OSDs.Values
                    If configToken = "" OrElse configToken = ChildText(osd, "VideoSourceConfigurationToken") Then
                        list.Append(osd.OuterXml)
                    End If
                Next
                Return "<trt:GetOSDsResponse>" & list.ToString() & "</trt:GetOSDsResponse>"
            Case "CreateOSD"
                Dim osd As XmlElement = CheckOSD(op)
                Dim token As String = osd.GetAttribute("token")
                If token = "" Then
                    Do
                        token = "OsdToken_" & m_NextOSD
                        m_NextOSD += 1
                    Loop While m_OSDs.ContainsKey(token)
                ElseIf m_OSDs.ContainsKey(token) Then
                    Throw New FaultException("ter:InvalidArgVal", "An OSD with token " & token & " exists already.")
                End If
                m_OSDs(token) = StoreOSD(token, osd)
                Return "<trt:CreateOSDResponse><trt:OSDToken>" & Esc(token) & "</trt:OSDToken></trt:CreateOSDResponse>"
            Case "SetOSD"
                Dim osd As XmlElement = CheckOSD(op)
                Dim token As String = osd.GetAttribute("token")
                If Not m_OSDs.ContainsKey(token) Then Throw New FaultException("ter:InvalidArgVal", "No OSD with token " & token & ".")
                m_OSDs(token) = StoreOSD(token, osd)
                Return "<trt:SetOSDResponse/>"
            Case "DeleteOSD"
                Dim token As String = ChildText(op, "OSDToken")
                If Not m_OSDs.Remove(token) Then Throw New FaultException("ter:InvalidArgVal", "No OSD with token " & token & ".")
                Return "<trt:DeleteOSDResponse/>"
        End Select
        ' Every operation not handled above ends here, including ones an ONVIF Profile S camera
        ' must answer, such as GetCapabilities, GetStreamUri and SetSystemDateAndTime.
        Throw New FaultException("ter:ActionNotSupported", op.LocalName & " is not supported.")
    End Function

    Private Function Service(ByVal ns As String, ByVal path As String) As String
        Return "<tds:Service><tds:Namespace>" & ns & "</tds:Namespace><tds:XAddr>" & Esc(OwnAddress() & path) & "</tds:XAddr>" &
            "<tds:Version><tt:Major>2</tt:Major><tt:Minor>60</tt:Minor></tds:Version></tds:Service>"
    End Function

    Private Function DateTimeXml(ByVal value As DateTime) As String
        Return "<tt:Time><tt:Hour>" & value.Hour & "</tt:Hour><tt:Minute>" & value.Minute & "</tt:Minute><tt:Second>" & value.Second & "</tt:Second></tt:Time>" &
            "<tt:Date><tt:Year>" & value.Year & "</tt:Year><tt:Month>" & value.Month & "</tt:Month><tt:Day>" & value.Day & "</tt:Day></tt:Date>"
    End Function

    ''' <summary>
    ''' The camera's clock is the host clock; TimeZone is in POSIX form (UTC+8 is "UTC-08:00").
    ''' </summary>
    Private Function GetSystemDateAndTime() As String
        Dim utc As DateTime = DateTime.UtcNow
        Dim local As DateTime = utc.ToLocalTime()
        Dim offset As TimeSpan = TimeZoneInfo.Local.GetUtcOffset(utc)
        Dim tz As String = "UTC" & If(offset < TimeSpan.Zero, "+", "-") & offset.Duration().ToString("hh\:mm")
        ' Because SetSystemDateAndTime is refused, the reported clock always follows the host and
        ' DateTimeType is always Manual, unlike a device whose time can be set or taken from NTP.
        Return "<tds:GetSystemDateAndTimeResponse><tds:SystemDateAndTime><tt:DateTimeType>Manual</tt:DateTimeType>" &
            "<tt:DaylightSavings>" & If(TimeZoneInfo.Local.IsDaylightSavingTime(local), "true", "false") & "</tt:DaylightSavings>" &
            "<tt:TimeZone><tt:TZ>" & tz & "</tt:TZ></tt:TimeZone>" &
            "<tt:UTCDateTime>" & DateTimeXml(utc) & "</tt:UTCDateTime><tt:LocalDateTime>" & DateTimeXml(local) & "</tt:LocalDateTime>" &
            "</tds:SystemDateAndTime></tds:GetSystemDateAndTimeResponse>"
    End Function

    ''' <summary>
    ''' WS-Security UsernameToken with PasswordDigest = Base64(SHA1(nonce bytes + Created + password)).
    ''' </summary>
    Private Sub CheckUser(ByVal doc As XmlDocument)
        Dim tokens As XmlNodeList = doc.GetElementsByTagName("UsernameToken", NS_WSSE)
        If tokens.Count = 0 Then Throw New FaultException("ter:NotAuthorized", "A UsernameToken is required.")
        Dim token As XmlNode = tokens(0)
        Dim created As XmlNodeList = DirectCast(token, XmlElement).GetElementsByTagName("Created", NS_WSU)
        Dim createdText As String = If(created.Count = 0, "", created(0).InnerText.Trim())

        Dim expected As String = Nothing
        Try
            Dim nonce As Byte() = Convert.FromBase64String(ChildText(token, "Nonce"))
            Dim tail As Byte() = Encoding.UTF8.GetBytes(createdText & Setting("Password"))
            Dim all(nonce.Length + tail.Length - 1) As Byte
            Buffer.BlockCopy(nonce, 0, all, 0, nonce.Length)
            Buffer.BlockCopy(tail, 0, all, nonce.Length, tail.Length)
            Using sha1 As SHA1 = SHA1.Create()
                expected = Convert.ToBase64String(sha1.ComputeHash(all))
            End Using
        Catch ex As FormatException
        End Try
        If ChildText(token, "Username") <> Setting("User") OrElse expected Is Nothing OrElse ChildText(token, "Password") <> expected Then
            Throw New FaultException("ter:NotAuthorized", "The user name or password is wrong.")
        End If
    End Sub

    ''' <summary>
    ''' The OSD element of CreateOSD/SetOSD, which must name this camera's video source configuration.
    ''' </summary>
    Private Function CheckOSD(ByVal op As XmlElement) As XmlElement
        Dim osd As XmlElement = FirstChild(op, "OSD")
        If osd Is Nothing Then Throw New FaultException("ter:InvalidArgVal", "The OSD element is missing.")
        If ChildText(osd, "VideoSourceConfigurationToken") <> Setting("VideoSourceConfigurationToken") Then
            Throw New FaultException("ter:NoConfig", "No such video source configuration.")
        End If
        Return osd
    End Function

    Private Function StoreOSD(ByVal token As String, ByVal osd As XmlElement) As XmlElement
        Dim stored As XmlElement = m_Store.CreateElement("trt", "OSDs", NS_MEDIA)
        stored.SetAttribute("token", token)
        For Each child As XmlNode In osd.ChildNodes
            stored.AppendChild(m_Store.ImportNode(child, True))
        Next
        Return stored
    End Function
End Module
