Imports System.Xml
Imports SysUtility

''' <summary>
''' The services a device offers (tds:GetServices), keyed by the service namespace, so a service
''' address is found by one of the ONVIF_WSDL_* namespaces in ModONVIF.
''' </summary>
Public Class ClsServices
    Public Structure ServiceStructure
        Dim [Namespace] As String
        Dim XAddr As String
    End Structure

    Private m_Http As ClsHttp
    Private m_SeriveAddress As String
    Private m_Services As Dictionary(Of String, ServiceStructure)

    Public Sub New(ByVal http As ClsHttp, ByVal seriveAddress As String)
        m_Http = http
        m_SeriveAddress = seriveAddress
        m_Services = New Dictionary(Of String, ServiceStructure)
    End Sub

    Public ReadOnly Property Services() As Dictionary(Of String, ServiceStructure)
        Get
            Return m_Services
        End Get
    End Property

    ''' <summary>
    ''' The address of the service with this namespace, or "" when the device did not list it.
    ''' </summary>
    Public ReadOnly Property XAddr(ByVal serviceNamespace As String) As String
        Get
            If m_Services.ContainsKey(serviceNamespace) Then
                Return m_Services(serviceNamespace).XAddr
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Sent without a security header, as devices answer it before login. The list is cleared
    ''' first; Connect and Write failures reach the caller, read and parse failures leave the
    ''' services parsed so far.
    ''' </summary>
    Public Sub GetServices()
        Dim strMessage As String
        Dim bytContents() As Byte

        strMessage = "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">" &
            "<s:Body>" &
            "<tds:GetServices><tds:IncludeCapability>false</tds:IncludeCapability></tds:GetServices>" &
            "</s:Body>" &
            "</s:Envelope>"

        bytContents = clsUtility.StrToBase64Bytes(strMessage)
        m_Services.Clear()

        m_Http.Connect(m_SeriveAddress)
        m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetServices""")
        m_Http.Write(bytContents)

        Try
            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(m_Http.Read)

            For Each xmlNodeEnvelope As XmlNode In xmlDoc.ChildNodes
                If UCase(xmlNodeEnvelope.LocalName) = UCase("Envelope") Then
                    For Each xmlNodeBody As XmlNode In xmlNodeEnvelope.ChildNodes
                        If UCase(xmlNodeBody.LocalName) = UCase("Body") Then
                            For Each xmlNodeResponse As XmlNode In xmlNodeBody.ChildNodes
                                If UCase(xmlNodeResponse.LocalName) = UCase("GetServicesResponse") Then
                                    For Each xmlNodeService As XmlNode In xmlNodeResponse.ChildNodes
                                        If UCase(xmlNodeService.LocalName) = UCase("Service") Then
                                            Dim service As New ServiceStructure
                                            For Each xmlNodeDetail As XmlNode In xmlNodeService.ChildNodes
                                                If UCase(xmlNodeDetail.LocalName) = UCase("Namespace") Then
                                                    service.Namespace = Trim(xmlNodeDetail.InnerText)
                                                ElseIf UCase(xmlNodeDetail.LocalName) = UCase("XAddr") Then
                                                    service.XAddr = Trim(xmlNodeDetail.InnerText)
                                                End If
                                            Next
                                            ' A service without a namespace cannot be looked up and is skipped.
                                            If Not String.IsNullOrEmpty(service.Namespace) Then
                                                m_Services(service.Namespace) = service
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
            'Do Nothing Here
        End Try
    End Sub
End Class
