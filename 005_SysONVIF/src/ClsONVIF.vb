Imports SysUtility

''' <summary>
''' One camera reached over ONVIF for one login. Construction registers the credentials in
''' G_Auths and reads the device (clock, identity, network) and its media settings (profiles,
''' OSDs), so it sends network requests and can throw from them.
''' </summary>
Public Class ClsONVIF
    Private m_Http As ClsHttp
    Private m_DeviceAddress As String
    Private m_LoginID As Integer

    Private m_DeviceManagement As ClsDeviceManagement
    Private m_MediaConf As MediaConf.ClsMediaConf

    Public ReadOnly Property DeviceManagement() As ClsDeviceManagement
        Get
            Return m_DeviceManagement
        End Get
    End Property

    Public ReadOnly Property MediaConf() As MediaConf.ClsMediaConf
        Get
            Return m_MediaConf
        End Get
    End Property

    Public ReadOnly Property LoginID() As Integer
        Get
            Return m_LoginID
        End Get
    End Property

    ''' <summary>
    ''' ip is the host part of the device address, http://ip/onvif/device_service. The media
    ''' service is used at the address the device lists for ONVIF_WSDL_MEDIA, or at the device
    ''' address when it lists none.
    ''' </summary>
    Public Sub New(ByVal ip As String, ByVal user As String, ByVal password As String)
        If G_Auths Is Nothing Then
            G_Auths = New Dictionary(Of Integer, ClsAuthentication)
        End If
        m_LoginID = GetNewLoginID()
        G_Auths.Add(m_LoginID, New ClsAuthentication(user, password))

        m_Http = New ClsHttp
        m_DeviceAddress = "http://" & ip & "/onvif/device_service"
        m_DeviceManagement = New ClsDeviceManagement(m_Http, m_DeviceAddress, m_LoginID)

        Dim mediaAddress As String = m_DeviceManagement.Services.XAddr(ONVIF_WSDL_MEDIA)
        If mediaAddress = "" Then
            mediaAddress = m_DeviceAddress
        End If
        m_MediaConf = New MediaConf.ClsMediaConf(m_Http, mediaAddress, m_LoginID)
    End Sub
End Class
