Imports SysUtility

Namespace MediaConf
    ''' <summary>
    ''' The media service of one camera: its profiles, and the OSDs on the first video source
    ''' configuration. The constructor reads both, with network calls.
    ''' </summary>
    Public Class ClsMediaConf
        Private m_Profiles As ClsProfiles
        Private m_OSD As ClsOSD

        Public ReadOnly Property Profiles As ClsProfiles
            Get
                Return m_Profiles
            End Get
        End Property

        Public ReadOnly Property OSD As ClsOSD
            Get
                Return m_OSD
            End Get
        End Property

        Sub New(ByVal http As ClsHttp, ByVal seriveAddress As String, ByVal loginID As Integer)
            m_Profiles = New ClsProfiles(http, seriveAddress, loginID)
            m_OSD = New ClsOSD(http, seriveAddress, loginID, m_Profiles.VideoSourceConfigurationToken)
        End Sub
    End Class
End Namespace
