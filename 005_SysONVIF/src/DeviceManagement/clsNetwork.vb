' Queries an ONVIF device's network configuration over SOAP and keeps the latest answers in
' per-instance structures that callers read through read-only properties. Each of the five Get
' methods builds a SOAP 1.2 envelope containing the security header produced for the stored login
' ID. It sends that envelope with the shared ClsHttp object in the order Connect, SetONVIFHeader,
' Write, Read, then walks the reply tree Envelope, Body, response element, matching local names
' case-insensitively whatever their namespace prefix. Parsed values are written field by field
' into the stored results, so anything the device omits keeps what an earlier call or the
' constructor left there. Nothing is returned, so a Get method must run before the matching
' property shows device data.
Imports System.Xml

Namespace DeviceManagement
Public Class ClsNetwork

#Region "內部變數"

    ''' <summary>
    ''' Transport shared by all five requests; each Get method reconnects it to m_SeriveAddress
    ''' before writing its envelope.
    ''' </summary>
    Private m_Http As SysUtility.ClsHttp
    ''' <summary>
    ''' Endpoint passed to Connect on every request; set only by the constructor.
    ''' </summary>
    Private m_SeriveAddress As String

    ''' <summary>
    ''' Filled by GetDNS. Because the structure is held in a field, its nested members can be
    ''' assigned in place, as GetDNS does with DNSManual.Type.
    ''' </summary>
    Private m_DNSInformation As DNSInformationStructure
    Private m_HostnameInformation As HostnameInformationStructure
    ''' <summary>
    ''' Filled by GetNetworkDefaultGateway. The two addresses are set independently, so a reply
    ''' carrying only IPv4Address leaves IPv6Address as it was.
    ''' </summary>
    Private m_NetworkGateway As NetworkGatewayStructure
    ''' <summary>
    ''' Holds a single interface. GetNetworkInterfaces writes every tokened NetworkInterfaces
    ''' element into this one structure, so with several interfaces the later ones overwrite fields
    ''' written by the earlier ones.
    ''' </summary>
    Private m_NetworkInterfaces As NetworkInterfacesStructure
    ''' <summary>
    ''' Keyed by the upper-cased protocol name because the dictionary uses the default
    ''' case-sensitive comparer, so lookups need keys such as HTTP. It is never cleared and
    ''' accumulates entries across calls.
    ''' </summary>
    Private m_NetworkProtocols As Dictionary(Of String, NetworkProtocolStructure)

#End Region

#Region "公開變數"

    ''' <summary>
    ''' Returns a copy of the structure, as every Structure-typed property here does; changing
    ''' fields on the copy does not alter the stored state.
    ''' </summary>
    Public ReadOnly Property DNSInformation As DNSInformationStructure
        Get
            Return m_DNSInformation
        End Get
    End Property

    Public ReadOnly Property HostnameInformation As HostnameInformationStructure
        Get
            Return m_HostnameInformation
        End Get
    End Property

    Public ReadOnly Property NetworkGateway As NetworkGatewayStructure
        Get
            Return m_NetworkGateway
        End Get
    End Property

    Public ReadOnly Property NetworkInterfaces As NetworkInterfacesStructure
        Get
            Return m_NetworkInterfaces
        End Get
    End Property

    ''' <summary>
    ''' Unlike the structure properties, this returns the live dictionary. Callers therefore see
    ''' later additions and can also change its contents.
    ''' </summary>
    Public ReadOnly Property NetworkProtocols As Dictionary(Of String, NetworkProtocolStructure)
        Get
            Return m_NetworkProtocols
        End Get
    End Property

    ''' <summary>
    ''' The login ID given to the constructor; every envelope's security header is built from it.
    ''' </summary>
    Public ReadOnly Property LoginID As Integer
        Get
            Return m_LoginID
        End Get
    End Property
    Private m_LoginID As Integer

#End Region

#Region "建構函式、解構函式"

    ''' <summary>
    ''' Only stores its arguments and creates empty results; no traffic happens until a Get method
    ''' runs. New on each structure yields default fields (Nothing for strings, False for flags, 0
    ''' for numbers), and the properties show those until a reply supplies values.
    ''' </summary>
    Sub New(ByVal http As SysUtility.ClsHttp, ByVal seriveAddress As String, ByVal loginID As Integer)
        m_Http = http
        m_SeriveAddress = seriveAddress
        m_LoginID = loginID

        m_DNSInformation = New DNSInformationStructure
        m_HostnameInformation = New HostnameInformationStructure
        m_NetworkGateway = New NetworkGatewayStructure
        m_NetworkInterfaces = New NetworkInterfacesStructure
        ' Starts empty; GetNetworkProtocols only ever adds to it.
        m_NetworkProtocols = New Dictionary(Of String, NetworkProtocolStructure)
    End Sub

#End Region

#Region "檢查與設定狀態"

    ''' <summary>
    ''' Requests the device's DNS settings and updates m_DNSInformation from a GetDNSResponse.
    ''' Connect and Write sit outside the Try, so exceptions from them reach the caller. Exceptions
    ''' raised while reading or parsing the reply are discarded and leave whatever had already been
    ''' assigned.
    ''' </summary>
    Public Sub GetDNS()
        Dim reqText As String
        Dim resText As String
        Dim doc As XmlDocument
        Dim request As Byte()

        doc = New XmlDocument
        ' The security header is placed between the Envelope start tag and the Body, where SOAP
        ' carries headers. The body holds only the empty GetDNS request element.
        reqText = String.Concat(
            "<?xml version=""1.0"" encoding=""utf-8""?>",
                "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">",
                GetSecurityHeader(m_LoginID),
                "<s:Body>",
                    "<tds:GetDNS/>",
                "</s:Body>",
            "</s:Envelope>")

        request = SysUtility.clsUtility.StrToBase64Bytes(reqText)
        m_Http.Connect(m_SeriveAddress)
        ' The quoted action URI names the same operation as the body element; each Get method
        ' passes the one for its own request.
        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetDNS""")
        m_Http.Write(request)

        ' Only the reply handling is inside the Try. An unreadable, malformed or truncated reply
        ' makes Read or LoadXml throw, and the empty Catch then leaves the stored values
        ' untouched.
        Try
            resText = m_Http.Read
            doc = New XmlDocument
            doc.LoadXml(resText)

            ' doc.ChildNodes also holds the XML declaration, whose local name is xml, so only the
            ' Envelope element passes this test. Upper-casing both sides of each LocalName
            ' comparison makes the match independent of letter case, and LocalName drops the
            ' namespace prefix the device chose.
            For Each envelope As XmlNode In doc.ChildNodes
                If UCase(envelope.LocalName) = UCase("Envelope") Then
                    For Each body As XmlNode In envelope.ChildNodes
                        If UCase(body.LocalName) = UCase("Body") Then
                            For Each tmp As XmlNode In body.ChildNodes
                                ' A SOAP error reply carries a different element in the body, so
                                ' it changes nothing here and raises no exception.
                                If UCase(tmp.LocalName) = UCase("GetDNSResponse") Then
                                    For Each respone As XmlNode In tmp.ChildNodes
                                        If UCase(respone.LocalName) = UCase("DNSInformation") Then
                                            For Each dnsinformation As XmlNode In respone.ChildNodes
                                                If UCase(dnsinformation.LocalName) = UCase("FromDHCP") Then
                                                    ' Only the text true, in any letter case, yields
                                                    ' True. Values such as 1, TRUE1 or an empty element
                                                    ' all set False.
                                                    If UCase(dnsinformation.InnerText) = UCase("true") Then
                                                        m_DNSInformation.FromDHCP = True
                                                    Else
                                                        m_DNSInformation.FromDHCP = False
                                                    End If

                                                ElseIf UCase(dnsinformation.LocalName) = UCase("DNSManual") Then
                                                    ' If the reply lists several DNSManual entries, each
                                                    ' one overwrites the same two fields, so the last
                                                    ' Type and IPv4Address read are the ones kept.
                                                    For Each dnsmanual As XmlNode In dnsinformation.ChildNodes
                                                        If UCase(dnsmanual.LocalName) = UCase("Type") Then
                                                            m_DNSInformation.DNSManual.Type = dnsmanual.InnerText

                                                        ElseIf UCase(dnsmanual.LocalName) = UCase("IPv4Address") Then
                                                            m_DNSInformation.DNSManual.IPv4Address = dnsmanual.InnerText

                                                        End If
                                                    Next

                                                End If
                                            Next

                                        End If
                                    Next

                                End If
                            Next

                        End If
                    Next

                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same request and error handling as GetDNS, for the GetHostname operation; the reply updates
    ''' m_HostnameInformation.
    ''' </summary>
    Public Sub GetHostname()
        Dim reqText As String
        Dim resText As String
        Dim doc As XmlDocument
        Dim request As Byte()

        doc = New XmlDocument
        reqText = String.Concat(
            "<?xml version=""1.0"" encoding=""utf-8""?>",
                "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">",
                GetSecurityHeader(m_LoginID),
                "<s:Body>",
                    "<tds:GetHostname/>",
                "</s:Body>",
            "</s:Envelope>")

        request = SysUtility.clsUtility.StrToBase64Bytes(reqText)
        m_Http.Connect(m_SeriveAddress)
        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetHostname""")
        m_Http.Write(request)

        Try
            resText = m_Http.Read
            doc = New XmlDocument
            doc.LoadXml(resText)

            For Each envelope As XmlNode In doc.ChildNodes
                If UCase(envelope.LocalName) = UCase("Envelope") Then
                    For Each body As XmlNode In envelope.ChildNodes
                        If UCase(body.LocalName) = UCase("Body") Then
                            For Each tmp As XmlNode In body.ChildNodes
                                If UCase(tmp.LocalName) = UCase("GetHostnameResponse") Then
                                    For Each respone As XmlNode In tmp.ChildNodes
                                        If UCase(respone.LocalName) = UCase("HostnameInformation") Then
                                            For Each hostnameinformation As XmlNode In respone.ChildNodes
                                                If UCase(hostnameinformation.LocalName) = UCase("FromDHCP") Then
                                                    If UCase(hostnameinformation.InnerText) = UCase("true") Then
                                                        m_HostnameInformation.FromDHCP = True
                                                    Else
                                                        m_HostnameInformation.FromDHCP = False
                                                    End If

                                                ElseIf UCase(hostnameinformation.LocalName) = UCase("Name") Then
                                                    ' Stored as raw inner text. An empty Name element
                                                    ' sets an empty string, while a reply with no Name
                                                    ' element keeps the earlier value.
                                                    m_HostnameInformation.Name = hostnameinformation.InnerText

                                                End If
                                            Next

                                        End If
                                    Next

                                End If
                            Next

                        End If
                    Next

                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same request and error handling pattern, for GetNetworkDefaultGateway; the reply updates
    ''' m_NetworkGateway.
    ''' </summary>
    Public Sub GetNetworkDefaultGateway()
        Dim reqText As String
        Dim resText As String
        Dim doc As XmlDocument
        Dim request As Byte()

        doc = New XmlDocument
        reqText = String.Concat(
            "<?xml version=""1.0"" encoding=""utf-8""?>",
                "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">",
                GetSecurityHeader(m_LoginID),
                "<s:Body>",
                    "<tds:GetNetworkDefaultGateway/>",
                "</s:Body>",
            "</s:Envelope>")

        request = SysUtility.clsUtility.StrToBase64Bytes(reqText)
        m_Http.Connect(m_SeriveAddress)
        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetNetworkDefaultGateway""")
        m_Http.Write(request)

        Try
            resText = m_Http.Read
            doc = New XmlDocument
            doc.LoadXml(resText)

            For Each envelope As XmlNode In doc.ChildNodes
                If UCase(envelope.LocalName) = UCase("Envelope") Then
                    For Each body As XmlNode In envelope.ChildNodes
                        If UCase(body.LocalName) = UCase("Body") Then
                            For Each tmp As XmlNode In body.ChildNodes
                                If UCase(tmp.LocalName) = UCase("GetNetworkDefaultGatewayResponse") Then
                                    For Each respone As XmlNode In tmp.ChildNodes
                                        If UCase(respone.LocalName) = UCase("NetworkGateway") Then
                                            For Each gateway As XmlNode In respone.ChildNodes
                                                If UCase(gateway.LocalName) = UCase("IPv4Address") Then
                                                    ' With several IPv4Address elements, each assignment
                                                    ' replaces the previous one, so only the last
                                                    ' address survives.
                                                    m_NetworkGateway.IPv4Address = gateway.InnerText
                                                ElseIf UCase(gateway.LocalName) = UCase("IPv6Address") Then
                                                    m_NetworkGateway.IPv6Address = gateway.InnerText
                                                End If
                                            Next

                                        End If
                                    Next

                                End If
                            Next

                        End If
                    Next

                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fetches interface settings and merges them into m_NetworkInterfaces, descending through the
    ''' Info, Link, IPv4 and IPv6 sub-elements. There is one structure, and a field is assigned only
    ''' when its element appears. The result can therefore combine values from different interfaces
    ''' or from earlier calls.
    ''' </summary>
    Public Sub GetNetworkInterfaces()
        Dim reqText As String
        Dim resText As String
        Dim doc As XmlDocument
        Dim request As Byte()

        doc = New XmlDocument
        reqText = String.Concat(
            "<?xml version=""1.0"" encoding=""utf-8""?>",
                "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">",
                GetSecurityHeader(m_LoginID),
                "<s:Body>",
                    "<tds:GetNetworkInterfaces/>",
                "</s:Body>",
            "</s:Envelope>")

        request = SysUtility.clsUtility.StrToBase64Bytes(reqText)
        m_Http.Connect(m_SeriveAddress)
        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetNetworkInterfaces""")
        m_Http.Write(request)

        Try
            resText = m_Http.Read
            doc = New XmlDocument
            doc.LoadXml(resText)

            For Each envelope As XmlNode In doc.ChildNodes
                If UCase(envelope.LocalName) = UCase("Envelope") Then
                    For Each body As XmlNode In envelope.ChildNodes
                        If UCase(body.LocalName) = UCase("Body") Then
                            For Each tmp As XmlNode In body.ChildNodes
                                If UCase(tmp.LocalName) = UCase("GetNetworkInterfacesResponse") Then
                                    For Each respone As XmlNode In tmp.ChildNodes
                                        ' A NetworkInterfaces element without a token attribute is
                                        ' skipped together with all its children, so none of its
                                        ' settings are read.
                                        If UCase(respone.LocalName) = UCase("NetworkInterfaces") AndAlso respone.Attributes("token") IsNot Nothing Then
                                            m_NetworkInterfaces.Token = respone.Attributes("token").Value

                                            For Each networkinterfaces As XmlNode In respone.ChildNodes
                                                If UCase(networkinterfaces.LocalName) = UCase("Enabled") Then
                                                    If UCase(networkinterfaces.InnerText) = UCase("true") Then
                                                        m_NetworkInterfaces.Enabled = True
                                                    Else
                                                        m_NetworkInterfaces.Enabled = False
                                                    End If

                                                'Network Interface Information
                                                ElseIf UCase(networkinterfaces.LocalName) = UCase("Info") Then
                                                    For Each info As XmlNode In networkinterfaces.ChildNodes
                                                        If UCase(info.LocalName) = UCase("Name") Then
                                                            m_NetworkInterfaces.Info.Name = info.InnerText

                                                        ElseIf UCase(info.LocalName) = UCase("HwAddress") Then
                                                            m_NetworkInterfaces.Info.HwAddress = info.InnerText

                                                        ElseIf UCase(info.LocalName) = UCase("MTU") AndAlso IsNumeric(info.InnerText) Then
                                                            ' IsNumeric guards CInt, so non-numeric text leaves
                                                            ' MTU unchanged. Numeric text with a fraction is
                                                            ' rounded to even, so 1500.5 gives 1500. A value
                                                            ' beyond the Integer range makes CInt throw, and the
                                                            ' Catch then ends the whole parse.
                                                            m_NetworkInterfaces.Info.MTU = CInt(info.InnerText)

                                                        End If
                                                    Next

                                                ElseIf UCase(networkinterfaces.LocalName) = UCase("Link") Then
                                                    For Each link As XmlNode In networkinterfaces.ChildNodes
                                                        ' AdminSettings and OperSettings share one structure
                                                        ' type and are parsed with identical rules into
                                                        ' separate fields of Link.
                                                        If UCase(link.LocalName) = UCase("AdminSettings") Then
                                                            For Each adminsettings As XmlNode In link.ChildNodes
                                                                If UCase(adminsettings.LocalName) = UCase("AutoNegotiation") Then
                                                                    If UCase(adminsettings.InnerText) = UCase("true") Then
                                                                        m_NetworkInterfaces.Link.AdminSettings.AutoNegotiation = True
                                                                    Else
                                                                        m_NetworkInterfaces.Link.AdminSettings.AutoNegotiation = False
                                                                    End If

                                                                ElseIf UCase(adminsettings.LocalName) = UCase("Speed") Then
                                                                    ' Non-numeric speed text is ignored, so the previous
                                                                    ' Speed remains.
                                                                    If IsNumeric(adminsettings.InnerText) Then
                                                                        m_NetworkInterfaces.Link.AdminSettings.Speed = CInt(adminsettings.InnerText)
                                                                    End If
                                                                ElseIf UCase(adminsettings.LocalName) = UCase("Duplex") Then
                                                                    ' Duplex keeps the device's text as sent and is not
                                                                    ' checked against any set of values.
                                                                    m_NetworkInterfaces.Link.AdminSettings.Duplex = adminsettings.InnerText

                                                                End If
                                                            Next

                                                        ElseIf UCase(link.LocalName) = UCase("OperSettings") Then
                                                            For Each opersettings As XmlNode In link.ChildNodes
                                                                If UCase(opersettings.LocalName) = UCase("AutoNegotiation") Then
                                                                    If UCase(opersettings.InnerText) = UCase("true") Then
                                                                        m_NetworkInterfaces.Link.OperSettings.AutoNegotiation = True
                                                                    Else
                                                                        m_NetworkInterfaces.Link.OperSettings.AutoNegotiation = False
                                                                    End If

                                                                ElseIf UCase(opersettings.LocalName) = UCase("Speed") Then
                                                                    If IsNumeric(opersettings.InnerText) Then
                                                                        m_NetworkInterfaces.Link.OperSettings.Speed = CInt(opersettings.InnerText)
                                                                    End If
                                                                ElseIf UCase(opersettings.LocalName) = UCase("Duplex") Then
                                                                    m_NetworkInterfaces.Link.OperSettings.Duplex = opersettings.InnerText

                                                                End If
                                                            Next

                                                        End If
                                                    Next

                                                    'IPv4 parameter
                                                ElseIf UCase(networkinterfaces.LocalName) = UCase("IPv4") Then
                                                    For Each ipv4 As XmlNode In networkinterfaces.ChildNodes
                                                        If UCase(ipv4.LocalName) = UCase("Enabled") Then
                                                            If UCase(ipv4.InnerText) = UCase("true") Then
                                                                m_NetworkInterfaces.IPv4.Enabled = True
                                                            Else
                                                                m_NetworkInterfaces.IPv4.Enabled = False
                                                            End If

                                                        ElseIf UCase(ipv4.LocalName) = UCase("Config") Then
                                                            For Each config As XmlNode In ipv4.ChildNodes
                                                                ' Only Manual entries supply Address and
                                                                ' PrefixLength. Any other element under the IPv4
                                                                ' Config, apart from DHCP, is not read, so an IPv4
                                                                ' address reported elsewhere in Config is not
                                                                ' stored.
                                                                If UCase(config.LocalName) = UCase("Manual") Then
                                                                    ' With several Manual entries, the last Address and
                                                                    ' PrefixLength read win.
                                                                    For Each manual As XmlNode In config.ChildNodes
                                                                        If UCase(manual.LocalName) = UCase("Address") Then
                                                                            m_NetworkInterfaces.IPv4.Address = manual.InnerText

                                                                        ElseIf UCase(manual.LocalName) = UCase("PrefixLength") Then
                                                                            If IsNumeric(manual.InnerText) Then
                                                                                m_NetworkInterfaces.IPv4.PrefixLength = CInt(manual.InnerText)
                                                                            End If
                                                                        End If
                                                                    Next

                                                                ElseIf UCase(config.LocalName) = UCase("DHCP") Then
                                                                    ' Read from the DHCP element's own text, so it is
                                                                    ' True only when that text is true in any letter
                                                                    ' case.
                                                                    If UCase(config.InnerText) = UCase("true") Then
                                                                        m_NetworkInterfaces.IPv4.DHCP = True
                                                                    Else
                                                                        m_NetworkInterfaces.IPv4.DHCP = False
                                                                    End If
                                                                End If
                                                            Next
                                                        End If
                                                    Next

                                                    'IPv6 parameter
                                                ElseIf UCase(networkinterfaces.LocalName) = UCase("IPv6") Then
                                                    For Each ipv6 As XmlNode In networkinterfaces.ChildNodes
                                                        If UCase(ipv6.LocalName) = UCase("Enabled") Then
                                                            If UCase(ipv6.InnerText) = UCase("true") Then
                                                                m_NetworkInterfaces.IPv6.Enabled = True
                                                            Else
                                                                m_NetworkInterfaces.IPv6.Enabled = False
                                                            End If

                                                        ElseIf UCase(ipv6.LocalName) = UCase("Config") Then
                                                            For Each config As XmlNode In ipv6.ChildNodes
                                                                If UCase(config.LocalName) = UCase("AcceptRouterAdvert") Then
                                                                    ' Unlike the other flags, this uses CBool. True or
                                                                    ' False text in any case is accepted, and so is
                                                                    ' numeric text, where any nonzero number gives True.
                                                                    ' Other text throws, and the Catch then stops the
                                                                    ' parse, leaving the rest of the reply unread.
                                                                    m_NetworkInterfaces.IPv6.AcceptRouterAdvert = CBool(config.InnerText)

                                                                ElseIf UCase(config.LocalName) = UCase("DHCP") Then
                                                                    If UCase(config.InnerText) = UCase("true") Then
                                                                        m_NetworkInterfaces.IPv6.DHCP = True
                                                                    Else
                                                                        m_NetworkInterfaces.IPv6.DHCP = False
                                                                    End If

                                                                ElseIf UCase(config.LocalName) = UCase("LinkLocal") Then
                                                                    For Each linklocal As XmlNode In config.ChildNodes
                                                                        If UCase(linklocal.LocalName) = UCase("Address") Then
                                                                            ' The link-local values fill IPv6.Address and
                                                                            ' IPv6.PrefixLength directly, while values under
                                                                            ' FromDHCP go to the separate FromDHCP substructure.
                                                                            m_NetworkInterfaces.IPv6.Address = linklocal.InnerText

                                                                        ElseIf UCase(linklocal.LocalName) = UCase("PrefixLength") AndAlso IsNumeric(linklocal.InnerText) Then
                                                                            m_NetworkInterfaces.IPv6.PrefixLength = CInt(linklocal.InnerText)
                                                                        End If
                                                                    Next

                                                                ElseIf UCase(config.LocalName) = UCase("FromDHCP") Then
                                                                    For Each fromdhcp As XmlNode In config.ChildNodes
                                                                        If UCase(fromdhcp.LocalName) = UCase("Address") Then
                                                                            ' Several FromDHCP entries overwrite one another, so
                                                                            ' only the last one read is kept.
                                                                            m_NetworkInterfaces.IPv6.FromDHCP.Address = fromdhcp.InnerText

                                                                        ElseIf UCase(fromdhcp.LocalName) = UCase("PrefixLength") AndAlso IsNumeric(fromdhcp.InnerText) Then
                                                                            m_NetworkInterfaces.IPv6.FromDHCP.PrefixLength = CInt(fromdhcp.InnerText)
                                                                        End If
                                                                    Next

                                                                End If
                                                            Next

                                                        End If
                                                    Next
                                                End If
                                            Next

                                        End If
                                    Next

                                End If
                            Next

                        End If
                    Next

                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Requests the protocol list and adds one NetworkProtocolStructure per NetworkProtocols
    ''' element to m_NetworkProtocols, using the same request and error handling as the other Get
    ''' methods.
    ''' </summary>
    Public Sub GetNetworkProtocols()
        Dim reqText As String
        Dim resText As String
        Dim doc As XmlDocument
        Dim request As Byte()

        doc = New XmlDocument
        reqText = String.Concat(
            "<?xml version=""1.0"" encoding=""utf-8""?>",
                "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">",
                GetSecurityHeader(m_LoginID),
                "<s:Body>",
                    "<tds:GetNetworkProtocols/>",
                "</s:Body>",
            "</s:Envelope>")

        request = SysUtility.clsUtility.StrToBase64Bytes(reqText)
        m_Http.Connect(m_SeriveAddress)
        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetNetworkProtocols""")
        m_Http.Write(request)

        Try
            resText = m_Http.Read
            doc = New XmlDocument
            doc.LoadXml(resText)

            For Each envelope As XmlNode In doc.ChildNodes
                If UCase(envelope.LocalName) = UCase("Envelope") Then
                    For Each body As XmlNode In envelope.ChildNodes
                        If UCase(body.LocalName) = UCase("Body") Then
                            For Each tmp As XmlNode In body.ChildNodes
                                If UCase(tmp.LocalName) = UCase("GetNetworkProtocolsResponse") Then
                                    For Each respone As XmlNode In tmp.ChildNodes
                                        If UCase(respone.LocalName) = UCase("NetworkProtocols") Then
                                            ' A fresh structure is created for each element, so a
                                            ' field missing from one protocol stays at its default
                                            ' rather than being inherited from the previous
                                            ' protocol.
                                            Dim protocol As New NetworkProtocolStructure

                                            For Each networkProtocols As XmlNode In respone.ChildNodes
                                                If UCase(networkProtocols.LocalName) = UCase("Name") Then
                                                    protocol.Name = networkProtocols.InnerText

                                                ElseIf UCase(networkProtocols.LocalName) = UCase("Enabled") Then
                                                    If UCase(networkProtocols.InnerText) = UCase("true") Then
                                                        protocol.Enabled = True
                                                    Else
                                                        protocol.Enabled = False
                                                    End If

                                                ElseIf UCase(networkProtocols.LocalName) = UCase("Port") Then
                                                    If IsNumeric(networkProtocols.InnerText) Then
                                                        ' Port stays 0 when the element is absent or its
                                                        ' text is not numeric.
                                                        protocol.Port = CInt(networkProtocols.InnerText)
                                                    End If

                                                End If
                                            Next

                                            ' A protocol element with no Name leaves protocol.Name
                                            ' as Nothing, and it is stored under the empty key.
                                            If m_NetworkProtocols.ContainsKey(UCase(protocol.Name)) = False Then
                                                ' The first entry for a name wins, and a duplicate
                                                ' in the same reply or a later call is not stored.
                                                ' For example, if a first call records HTTP with
                                                ' port 80, the entry still shows 80 after the device
                                                ' later reports 8080.
                                                Call m_NetworkProtocols.Add(UCase(protocol.Name), protocol)
                                            End If
                                        End If
                                    Next

                                End If
                            Next

                        End If
                    Next

                End If
            Next

        Catch ex As Exception

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Mirrors the DNSInformation element. FromDHCP comes from its FromDHCP flag, and DNSManual
    ''' comes from its DNSManual entry, the last one when several appear.
    ''' </summary>
    Public Structure DNSInformationStructure
        Public FromDHCP As Boolean
        Public DNSManual As DNSManualStructure
    End Structure

    ''' <summary>
    ''' Type and IPv4Address hold the device's text unchanged.
    ''' </summary>
    Public Structure DNSManualStructure
        Public Type As String
        Public IPv4Address As String
    End Structure

    ''' <summary>
    ''' Filled by GetHostname; Name stays Nothing until a reply provides it.
    ''' </summary>
    Public Structure HostnameInformationStructure
        Public FromDHCP As Boolean
        Public Name As String
    End Structure

    Public Structure NetworkGatewayStructure
        Public IPv4Address As String
        Public IPv6Address As String
    End Structure

    ''' <summary>
    ''' Filled by GetNetworkInterfaces. Token comes from the element's token attribute, and a
    ''' tokened element is required before any field here is set.
    ''' </summary>
    Public Structure NetworkInterfacesStructure
        Public Token As String
        Public Enabled As Boolean
        Public Info As InfoStructure
        Public Link As LinkStructure
        Public IPv4 As IPv4Structure
        Public IPv6 As IPv6Structure
    End Structure

    ''' <summary>
    ''' MTU stays 0 until a numeric MTU is read.
    ''' </summary>
    Public Structure InfoStructure
        Public Name As String
        Public HwAddress As String
        Public MTU As Integer
    End Structure

    Public Structure LinkStructure
        Public AdminSettings As LinkSettingsStructure
        Public OperSettings As LinkSettingsStructure
    End Structure

    ''' <summary>
    ''' Shared by AdminSettings and OperSettings; Speed stays 0 until numeric text is read.
    ''' </summary>
    Public Structure LinkSettingsStructure
        Public AutoNegotiation As Boolean
        Public Speed As Integer
        Public Duplex As String
    End Structure

    ''' <summary>
    ''' Address and PrefixLength come only from Manual config entries, and DHCP comes from the
    ''' Config's DHCP flag.
    ''' </summary>
    Public Structure IPv4Structure
        Public Enabled As Boolean
        Public Address As String
        Public PrefixLength As Integer
        Public DHCP As Boolean
    End Structure

    ''' <summary>
    ''' Address and PrefixLength hold the LinkLocal values, while values read under FromDHCP live in
    ''' the FromDHCP member.
    ''' </summary>
    Public Structure IPv6Structure
        Public Enabled As Boolean
        Public AcceptRouterAdvert As Boolean
        Public Address As String
        Public PrefixLength As Integer
        Public DHCP As Boolean
        Public FromDHCP As IPv6FromDHCPStructure
    End Structure

    Public Structure IPv6FromDHCPStructure
        Public Address As String
        Public PrefixLength As Integer
    End Structure

    ''' <summary>
    ''' One entry of m_NetworkProtocols; its dictionary key is this Name upper-cased, or the empty
    ''' string when Name is Nothing.
    ''' </summary>
    Public Structure NetworkProtocolStructure
        Public Name As String
        Public Enabled As Boolean
        Public Port As Integer
    End Structure

End Class
End Namespace
