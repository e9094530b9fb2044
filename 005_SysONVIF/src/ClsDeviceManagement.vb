' Queries an ONVIF device-management endpoint over a shared ClsHttp connection and caches the
' answers for read-only properties. The constructor runs Init, which loads the service list, reads
' the device clock, copies that clock into the login's G_Auths entry, fetches device information
' and then hands network queries to a ClsNetwork. Each request builds a SOAP 1.2 envelope,
' converts it to bytes, connects, sets the action header, writes, reads the reply and walks the
' returned XML by local name, ignoring prefixes and letter case. Read or parse failures are
' swallowed, so fields keep whatever values they held before the call.
Imports System.Xml
Imports SysONVIF.DeviceManagement
Imports SysUtility

Public Class ClsDeviceManagement
    ''' <summary>
    ''' Holds the parsed GetSystemDateAndTime reply. Members declared with Dim in a Structure are
    ''' Public, so callers can read each one directly.
    ''' </summary>
    Public Structure SystemDateAndTimeStructure
        Dim DateTimeType As String
        Dim DaylightSavings As Boolean
        Dim TimeZone As String
        Dim UTCDateTime As Date
        Dim LocalDateTime As Date
    End Structure

    ''' <summary>
    ''' Holds the text of each GetDeviceInformation field. A field stays Nothing if the reply lacks
    ''' its element.
    ''' </summary>
    Public Structure DeviceInformationStructure
        Dim Manufacturer As String
        Dim Model As String
        Dim FirmwareVersion As String
        Dim SerialNumber As String
        Dim HardwareId As String
    End Structure

    ''' <summary>
    ''' The single HTTP helper shared by every request in this class and passed on to ClsServices
    ''' and ClsNetwork, so calls on it must not overlap.
    ''' </summary>
    Private m_Http As ClsHttp
    Private m_SeriveAddress As String
    Private m_Services As ClsServices
    ''' <summary>
    ''' Reset to a fresh structure at each Init, so a failed clock read leaves both dates at Date's
    ''' default (0001-01-01 00:00:00).
    ''' </summary>
    Private m_SystemDateAndTime As SystemDateAndTimeStructure
    Private m_DeviceInformation As DeviceInformationStructure

    ''' <summary>
    ''' Created only in Init, after the clock and device information are loaded. The network
    ''' properties below forward to it.
    ''' </summary>
    Private m_Network As ClsNetwork

    ''' <summary>
    ''' Index into the global G_Auths table. It selects the credentials that Init updates and that
    ''' GetSecurityHeader uses.
    ''' </summary>
    Private m_LoginID As Integer

    Public ReadOnly Property Services() As ClsServices
        Get
            Return m_Services
        End Get
    End Property

    ''' <summary>
    ''' Because the value is a Structure, callers get a copy, and changing it does not change the
    ''' cached fields.
    ''' </summary>
    Public ReadOnly Property SystemDateAndTime() As SystemDateAndTimeStructure
        Get
            Return m_SystemDateAndTime
        End Get
    End Property

    Public ReadOnly Property DeviceInformation() As DeviceInformationStructure
        Get
            Return m_DeviceInformation
        End Get
    End Property

    ''' <summary>
    ''' These five properties return whatever ClsNetwork cached during Init, not live device values.
    ''' </summary>
    Public ReadOnly Property DNSInformation() As ClsNetwork.DNSInformationStructure
        Get
            Return m_Network.DNSInformation
        End Get
    End Property

    Public ReadOnly Property HostnameInformation() As ClsNetwork.HostnameInformationStructure
        Get
            Return m_Network.HostnameInformation
        End Get
    End Property

    Public ReadOnly Property NetworkGateway() As ClsNetwork.NetworkGatewayStructure
        Get
            Return m_Network.NetworkGateway
        End Get
    End Property

    Public ReadOnly Property NetworkInterfaces() As ClsNetwork.NetworkInterfacesStructure
        Get
            Return m_Network.NetworkInterfaces
        End Get
    End Property

    Public ReadOnly Property NetworkProtocols() As Dictionary(Of String, ClsNetwork.NetworkProtocolStructure)
        Get
            Return m_Network.NetworkProtocols
        End Get
    End Property

    Public ReadOnly Property LoginID() As Integer
        Get
            Return m_LoginID
        End Get
    End Property

    ''' <summary>
    ''' All queries run inside the constructor, so building the object performs network I/O. An
    ''' exception from Connect or Write escapes and aborts construction.
    ''' </summary>
    Public Sub New(ByVal http As ClsHttp, ByVal seriveAddress As String, ByVal loginID As Integer)
        m_Http = http
        m_SeriveAddress = seriveAddress
        m_LoginID = loginID

        Init()
    End Sub

    ''' <summary>
    ''' Public so callers can refresh everything. A repeat call replaces m_Services and m_Network
    ''' and resets the clock. Device information is not reset, so fields missing from a new reply
    ''' keep their old text.
    ''' </summary>
    Public Sub Init()
        ' Auth is read before any request is sent and written back after the clock is known.
        Dim Auth As ClsAuthentication = G_Auths(m_LoginID)

        m_Services = New ClsServices(m_Http, m_SeriveAddress)
        m_SystemDateAndTime = New SystemDateAndTimeStructure

        ' The service list is requested before any other call, using the same connection and
        ' address.
        m_Services.GetServices()

        ' The clock is read with an envelope that has no security header. It must come before
        ' GetDeviceInformation, which is the first request here to call GetSecurityHeader.
        GetSystemDateAndTime()
        ' If the clock reply failed to parse, these copies receive Date's default value, not the
        ' device's time.
        Auth.OrigUTCDateTime = m_SystemDateAndTime.UTCDateTime
        Auth.OrigLocalDateTime = m_SystemDateAndTime.LocalDateTime
        ' The assignment writes Auth back into the table, so the update takes effect whether
        ' ClsAuthentication is a class or a structure.
        G_Auths(m_LoginID) = Auth

        ' The GetDeviceInformation envelope includes GetSecurityHeader(m_LoginID), so it runs
        ' after G_Auths holds the device clock.
        GetDeviceInformation()

        ' ClsNetwork gets the same HTTP helper, address and login. Its five Get calls run in this
        ' order and fill the data behind the network properties.
        m_Network = New ClsNetwork(m_Http, m_SeriveAddress, m_LoginID)
        m_Network.GetDNS()
        m_Network.GetHostname()
        m_Network.GetNetworkDefaultGateway()
        m_Network.GetNetworkInterfaces()
        m_Network.GetNetworkProtocols()
    End Sub

    ''' <summary>
    ''' Sends GetSystemDateAndTime and fills m_SystemDateAndTime from the reply. Only fields whose
    ''' elements appear are overwritten.
    ''' </summary>
    Public Sub GetSystemDateAndTime()
        Dim xmlDoc As New XmlDocument
        Dim xmlNodeEnvelope As XmlNode
        Dim xmlNodeBody As XmlNode
        Dim xmlNodeGetSystemDateAndTimeResponse As XmlNode
        Dim xmlNodeSystemDateAndTime As XmlNode
        Dim xmlNodeDateTimeType As XmlNode
        Dim xmlNodeDaylightSavings As XmlNode
        Dim xmlNodeTimeZone As XmlNode
        Dim xmlNodeUTCDateTime As XmlNode
        Dim xmlNodeLocalDateTime As XmlNode
        Dim strMessage As String
        Dim Enc As Text.Encoding
        Dim bytContents() As Byte

        ' The body carries only the bare request element and has no security header.
        strMessage = "<?xml version=""1.0"" encoding=""utf-8""?>" & _
            "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">" & _
            "<s:Body>" & _
            "<tds:GetSystemDateAndTime />" & _
            "</s:Body>" & _
            "</s:Envelope>"

        bytContents = clsUtility.StrToBase64Bytes(strMessage)

        ' Connect, SetONVIFHeader and Write sit outside the Try, so a failure in any of them
        ' propagates to the caller.
        m_Http.Connect(m_SeriveAddress)

        ' The action string is wrapped in literal double quotes, matching the quoted SOAPAction
        ' form.
        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetSystemDateAndTime""")

        m_Http.Write(bytContents)

        ' Everything from Read to the last assignment is inside the Try. A failure partway keeps
        ' the fields already assigned, and the rest stay unchanged.
        Try
            Dim strResponse As String = m_Http.Read

            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(strResponse)

            ' Each level compares upper-cased local names, so prefixes such as s: or tds: and any
            ' letter case are accepted. Unknown elements at any level are skipped.
            For Each xmlNodeEnvelope In xmlDoc.ChildNodes
                If UCase(xmlNodeEnvelope.LocalName) = UCase("Envelope") Then
                    For Each xmlNodeBody In xmlNodeEnvelope.ChildNodes
                        If UCase(xmlNodeBody.LocalName) = UCase("Body") Then
                            For Each xmlNodeGetSystemDateAndTimeResponse In xmlNodeBody.ChildNodes
                                If UCase(xmlNodeGetSystemDateAndTimeResponse.LocalName) = UCase("GetSystemDateAndTimeResponse") Then
                                    For Each xmlNodeSystemDateAndTime In xmlNodeGetSystemDateAndTimeResponse.ChildNodes
                                        If UCase(xmlNodeSystemDateAndTime.LocalName) = UCase("SystemDateAndTime") Then
                                            For Each xmlNodeDateTimeType In xmlNodeSystemDateAndTime.ChildNodes
                                                If UCase(xmlNodeDateTimeType.LocalName) = UCase("DateTimeType") Then
                                                    ' InnerText is stored as-is, without trimming.
                                                    m_SystemDateAndTime.DateTimeType = xmlNodeDateTimeType.InnerText
                                                ElseIf UCase(xmlNodeDateTimeType.LocalName) = UCase("DaylightSavings") Then
                                                    ' Only the text TRUE, after trimming and in any
                                                    ' letter case, gives True. Any other text, such as 1
                                                    ' or an empty element, gives False.
                                                    If UCase(Trim(xmlNodeDateTimeType.InnerText)) = "TRUE" Then
                                                        m_SystemDateAndTime.DaylightSavings = True
                                                    Else
                                                        m_SystemDateAndTime.DaylightSavings = False
                                                    End If
                                                ElseIf UCase(xmlNodeDateTimeType.LocalName) = UCase("TimeZone") Then
                                                    m_SystemDateAndTime.TimeZone = xmlNodeDateTimeType.InnerText
                                                ElseIf UCase(xmlNodeDateTimeType.LocalName) = UCase("UTCDateTime") Then
                                                    ' Each part starts at a default, so missing elements
                                                    ' still yield a valid date. For example, Date
                                                    ' 2020/3/4 with Time Hour 9 and Minute 5 but no
                                                    ' Second becomes 2020-03-04 09:05:00. A reply with
                                                    ' no Date at all becomes 1900-01-01.
                                                    Dim strHour As String
                                                    Dim strMinute As String
                                                    Dim strSecond As String
                                                    Dim strYear As String
                                                    Dim strMonth As String
                                                    Dim strDay As String
                                                    Dim xmlNodeUTCDateTimeDetail As XmlNode
                                                    Dim xmlNodeUTCTimeDetail As XmlNode
                                                    Dim xmlNodeUTCDateDetail As XmlNode

                                                    strHour = "00"
                                                    strMinute = "00"
                                                    strSecond = "00"
                                                    strYear = "1900"
                                                    strMonth = "01"
                                                    strDay = "01"

                                                    ' If Time or Date appears more than once, the last
                                                    ' value seen for each part wins.
                                                    For Each xmlNodeUTCDateTimeDetail In xmlNodeDateTimeType.ChildNodes
                                                        If UCase(xmlNodeUTCDateTimeDetail.LocalName) = UCase("Time") Then
                                                            For Each xmlNodeUTCTimeDetail In xmlNodeUTCDateTimeDetail.ChildNodes
                                                                If UCase(xmlNodeUTCTimeDetail.LocalName) = UCase("Hour") Then
                                                                    strHour = xmlNodeUTCTimeDetail.InnerText
                                                                ElseIf UCase(xmlNodeUTCTimeDetail.LocalName) = UCase("Minute") Then
                                                                    strMinute = xmlNodeUTCTimeDetail.InnerText
                                                                ElseIf UCase(xmlNodeUTCTimeDetail.LocalName) = UCase("Second") Then
                                                                    strSecond = xmlNodeUTCTimeDetail.InnerText
                                                                End If
                                                            Next
                                                        ElseIf UCase(xmlNodeUTCDateTimeDetail.LocalName) = UCase("Date") Then
                                                            For Each xmlNodeUTCDateDetail In xmlNodeUTCDateTimeDetail.ChildNodes
                                                                If UCase(xmlNodeUTCDateDetail.LocalName) = UCase("Year") Then
                                                                    strYear = xmlNodeUTCDateDetail.InnerText
                                                                ElseIf UCase(xmlNodeUTCDateDetail.LocalName) = UCase("Month") Then
                                                                    strMonth = xmlNodeUTCDateDetail.InnerText
                                                                ElseIf UCase(xmlNodeUTCDateDetail.LocalName) = UCase("Day") Then
                                                                    strDay = xmlNodeUTCDateDetail.InnerText
                                                                End If
                                                            Next
                                                        End If
                                                    Next

                                                    ' Integer.Parse fails on non-numeric or
                                                    ' padded-with-letters text, and the Date constructor
                                                    ' rejects out-of-range parts such as Month 13.
                                                    ' Either error lands in the Catch, leaving
                                                    ' UTCDateTime unchanged, and LocalDateTime too if it
                                                    ' had not yet been read.
                                                    m_SystemDateAndTime.UTCDateTime = New Date(Integer.Parse(strYear), Integer.Parse(strMonth), Integer.Parse(strDay), Integer.Parse(strHour), Integer.Parse(strMinute), Integer.Parse(strSecond))
                                                ElseIf UCase(xmlNodeDateTimeType.LocalName) = UCase("LocalDateTime") Then
                                                    ' Mirrors the UTC branch, with the same 1900-01-01
                                                    ' 00:00:00 defaults and the last-value-wins rule.
                                                    Dim strHour As String
                                                    Dim strMinute As String
                                                    Dim strSecond As String
                                                    Dim strYear As String
                                                    Dim strMonth As String
                                                    Dim strDay As String
                                                    Dim xmlNodeLocalDateTimeDetail As XmlNode
                                                    Dim xmlNodeLocalTimeDetail As XmlNode
                                                    Dim xmlNodeLocalDateDetail As XmlNode

                                                    strHour = "00"
                                                    strMinute = "00"
                                                    strSecond = "00"
                                                    strYear = "1900"
                                                    strMonth = "01"
                                                    strDay = "01"

                                                    For Each xmlNodeLocalDateTimeDetail In xmlNodeDateTimeType.ChildNodes
                                                        If UCase(xmlNodeLocalDateTimeDetail.LocalName) = UCase("Time") Then
                                                            For Each xmlNodeLocalTimeDetail In xmlNodeLocalDateTimeDetail.ChildNodes
                                                                If UCase(xmlNodeLocalTimeDetail.LocalName) = UCase("Hour") Then
                                                                    strHour = xmlNodeLocalTimeDetail.InnerText
                                                                ElseIf UCase(xmlNodeLocalTimeDetail.LocalName) = UCase("Minute") Then
                                                                    strMinute = xmlNodeLocalTimeDetail.InnerText
                                                                ElseIf UCase(xmlNodeLocalTimeDetail.LocalName) = UCase("Second") Then
                                                                    strSecond = xmlNodeLocalTimeDetail.InnerText
                                                                End If
                                                            Next
                                                        ElseIf UCase(xmlNodeLocalDateTimeDetail.LocalName) = UCase("Date") Then
                                                            For Each xmlNodeLocalDateDetail In xmlNodeLocalDateTimeDetail.ChildNodes
                                                                If UCase(xmlNodeLocalDateDetail.LocalName) = UCase("Year") Then
                                                                    strYear = xmlNodeLocalDateDetail.InnerText
                                                                ElseIf UCase(xmlNodeLocalDateDetail.LocalName) = UCase("Month") Then
                                                                    strMonth = xmlNodeLocalDateDetail.InnerText
                                                                ElseIf UCase(xmlNodeLocalDateDetail.LocalName) = UCase("Day") Then
                                                                    strDay = xmlNodeLocalDateDetail.InnerText
                                                                End If
                                                            Next
                                                        End If
                                                    Next

                                                    ' This date is built only from the reply's parts.
                                                    ' Neither TimeZone nor DaylightSavings is applied to
                                                    ' it.
                                                    m_SystemDateAndTime.LocalDateTime = New Date(Integer.Parse(strYear), Integer.Parse(strMonth), Integer.Parse(strDay), Integer.Parse(strHour), Integer.Parse(strMinute), Integer.Parse(strSecond))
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
            'Do Nothing Here
        End Try
    End Sub

    ''' <summary>
    ''' Sends an authenticated GetDeviceInformation and copies each known child element's text into
    ''' m_DeviceInformation.
    ''' </summary>
    Public Sub GetDeviceInformation()
        Dim xmlDoc As New XmlDocument
        Dim xmlNodeEnvelope As XmlNode
        Dim xmlNodeBody As XmlNode
        Dim xmlNodeGetDeviceInformationResponse As XmlNode
        Dim strMessage As String
        Dim Enc As Text.Encoding
        Dim bytContents() As Byte

        ' The empty string literal is concatenated with the security header. GetSecurityHeader is
        ' called at this point, so it sees the G_Auths entry as Init left it.
        strMessage = "<?xml version=""1.0"" encoding=""utf-8""?>" & _
            "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">" & _
            "" & GetSecurityHeader(m_LoginID) & _
            "<s:Body>" & _
            "<tds:GetDeviceInformation/>" & _
            "</s:Body>" & _
            "</s:Envelope>"

        ' Converts the message with the same helper and sequence as GetSystemDateAndTime. Only the
        ' action and body differ.
        bytContents = clsUtility.StrToBase64Bytes(strMessage)

        m_Http.Connect(m_SeriveAddress)

        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetDeviceInformation""")

        m_Http.Write(bytContents)

        ' As in GetSystemDateAndTime, a read or XML error is swallowed, and fields set before the
        ' failure keep their new values.
        Try
            Dim strResponse As String = m_Http.Read

            xmlDoc = New XmlDocument
            xmlDoc.LoadXml(strResponse)

            For Each xmlNodeEnvelope In xmlDoc.ChildNodes
                If UCase(xmlNodeEnvelope.LocalName) = UCase("Envelope") Then
                    For Each xmlNodeBody In xmlNodeEnvelope.ChildNodes
                        If UCase(xmlNodeBody.LocalName) = UCase("Body") Then
                            For Each xmlNodeGetDeviceInformationResponse In xmlNodeBody.ChildNodes
                                If UCase(xmlNodeGetDeviceInformationResponse.LocalName) = UCase("GetDeviceInformationResponse") Then
                                    ' Element order in the reply does not matter. A repeated
                                    ' element overwrites the earlier value, and unlisted elements
                                    ' are ignored.
                                    For Each xmlNodeDeviceInfo As XmlNode In xmlNodeGetDeviceInformationResponse.ChildNodes
                                        If UCase(xmlNodeDeviceInfo.LocalName) = UCase("Manufacturer") Then
                                            m_DeviceInformation.Manufacturer = xmlNodeDeviceInfo.InnerText
                                        ElseIf UCase(xmlNodeDeviceInfo.LocalName) = UCase("Model") Then
                                            m_DeviceInformation.Model = xmlNodeDeviceInfo.InnerText
                                        ElseIf UCase(xmlNodeDeviceInfo.LocalName) = UCase("FirmwareVersion") Then
                                            m_DeviceInformation.FirmwareVersion = xmlNodeDeviceInfo.InnerText
                                        ElseIf UCase(xmlNodeDeviceInfo.LocalName) = UCase("SerialNumber") Then
                                            m_DeviceInformation.SerialNumber = xmlNodeDeviceInfo.InnerText
                                        ElseIf UCase(xmlNodeDeviceInfo.LocalName) = UCase("HardwareId") Then
                                            m_DeviceInformation.HardwareId = xmlNodeDeviceInfo.InnerText
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            'Do Nothing Here
        End Try
    End Sub
End Class
