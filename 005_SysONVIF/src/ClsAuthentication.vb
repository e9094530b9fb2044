''' <summary>
''' Credentials of one login, kept in G_Auths under its login ID. GetSecurityHeader builds the
''' WS-Security UsernameToken from them; ClsDeviceManagement.Init stores the camera clock here so
''' that Created follows the camera's time rather than the PC's.
''' </summary>
Public Class ClsAuthentication
    Private m_Username As String
    Private m_Password As String
    Private m_Nonce As String
    Private m_OrigUTCDateTime As DateTime
    Private m_OrigLocalDateTime As DateTime

    ''' <summary>
    ''' The nonce is made once here and stored, so the two reads in GetSecurityHeader (digest and
    ''' Nonce element) see the same value.
    ''' </summary>
    Public Sub New(ByVal username As String, ByVal password As String)
        m_Username = username
        m_Password = password
        m_Nonce = GetNonce(16)
        ' Until the camera clock is read, Created follows the PC clock in UTC.
        m_OrigUTCDateTime = DateTime.UtcNow
        m_OrigLocalDateTime = DateTime.Now
    End Sub

    Public Property Username As String
        Get
            Return m_Username
        End Get
        Set(value As String)
            m_Username = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return m_Password
        End Get
        Set(value As String)
            m_Password = value
        End Set
    End Property

    ''' <summary>
    ''' Base64 text of the nonce, as sent in the Nonce element.
    ''' </summary>
    Public Property Nonce As String
        Get
            Return m_Nonce
        End Get
        Set(value As String)
            m_Nonce = value
        End Set
    End Property

    ''' <summary>
    ''' The camera's UTC time now: the stored camera UTC time moved on by the local time elapsed
    ''' since the stored camera local time, as ModONVIF's Created text.
    ''' </summary>
    Public ReadOnly Property CreatedTime As String
        Get
            Return GetCreatedTimeString(GetCurrentUTCDateTime(m_OrigLocalDateTime, m_OrigUTCDateTime))
        End Get
    End Property

    Public Property OrigUTCDateTime As DateTime
        Get
            Return m_OrigUTCDateTime
        End Get
        Set(value As DateTime)
            m_OrigUTCDateTime = value
        End Set
    End Property

    Public Property OrigLocalDateTime As DateTime
        Get
            Return m_OrigLocalDateTime
        End Get
        Set(value As DateTime)
            m_OrigLocalDateTime = value
        End Set
    End Property
End Class
