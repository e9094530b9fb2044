' Stand-in for the Windows firewall type library (HNetCfg.dll, imported as NetFwTypeLib): the firewall
' manager (ProgId "HNetCfg.FwMgr") with its local policy, current profile and list of authorized
' applications, and the authorized application (ProgId "HNetCfg.FwAuthorizedApplication"). The list
' is kept in memory for the life of the process, shared by every manager, like the host's firewall.
Imports System.Runtime.InteropServices

Namespace NetFwTypeLib

    Public Enum NET_FW_SCOPE_
        NET_FW_SCOPE_ALL = 0
        NET_FW_SCOPE_LOCAL_SUBNET = 1
        NET_FW_SCOPE_CUSTOM = 2
    End Enum

    Public Enum NET_FW_IP_VERSION_
        NET_FW_IP_VERSION_V4 = 0
        NET_FW_IP_VERSION_V6 = 1
        NET_FW_IP_VERSION_ANY = 2
    End Enum

    Public Enum NET_FW_PROFILE_TYPE_
        NET_FW_PROFILE_DOMAIN = 0
        NET_FW_PROFILE_STANDARD = 1
        NET_FW_PROFILE_CURRENT = 2
    End Enum

    Public Interface INetFwAuthorizedApplication
        Property Name As String
        Property ProcessImageFileName As String
        Property IpVersion As NET_FW_IP_VERSION_
        Property Scope As NET_FW_SCOPE_
        Property RemoteAddresses As String
        Property Enabled As Boolean
    End Interface

    Public Interface INetFwAuthorizedApplications
        Inherits IEnumerable
        ReadOnly Property Count As Integer
        Sub Add(app As INetFwAuthorizedApplication)
        Sub Remove(imageFileName As String)
        Function Item(imageFileName As String) As INetFwAuthorizedApplication
    End Interface

    Public Interface INetFwProfile
        ReadOnly Property Type As NET_FW_PROFILE_TYPE_
        Property FirewallEnabled As Boolean
        ReadOnly Property AuthorizedApplications As INetFwAuthorizedApplications
    End Interface

    Public Interface INetFwPolicy
        ReadOnly Property CurrentProfile As INetFwProfile
        Function GetProfileByType(profileType As NET_FW_PROFILE_TYPE_) As INetFwProfile
    End Interface

    Public Interface INetFwMgr
        ReadOnly Property LocalPolicy As INetFwPolicy
        ReadOnly Property CurrentProfileType As NET_FW_PROFILE_TYPE_
    End Interface

    <ComVisible(True), ProgId("HNetCfg.FwAuthorizedApplication")>
    Public Class NetFwAuthorizedApplication
        Implements INetFwAuthorizedApplication
        Public Property Name As String Implements INetFwAuthorizedApplication.Name
        Public Property ProcessImageFileName As String Implements INetFwAuthorizedApplication.ProcessImageFileName
        Public Property IpVersion As NET_FW_IP_VERSION_ = NET_FW_IP_VERSION_.NET_FW_IP_VERSION_ANY Implements INetFwAuthorizedApplication.IpVersion
        Public Property Scope As NET_FW_SCOPE_ = NET_FW_SCOPE_.NET_FW_SCOPE_ALL Implements INetFwAuthorizedApplication.Scope
        Public Property RemoteAddresses As String = "*" Implements INetFwAuthorizedApplication.RemoteAddresses
        Public Property Enabled As Boolean = True Implements INetFwAuthorizedApplication.Enabled
    End Class

    ''' <summary>
    ''' Authorized applications of one profile, keyed by image file name (case-insensitive).
    ''' </summary>
    Friend Class NetFwAuthorizedApplications
        Implements INetFwAuthorizedApplications
        Private ReadOnly m_Apps As New List(Of INetFwAuthorizedApplication)

        Public ReadOnly Property Count As Integer Implements INetFwAuthorizedApplications.Count
            Get
                SyncLock m_Apps
                    Return m_Apps.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Adds the application, replacing an entry with the same image file name.
        ''' </summary>
        Public Sub Add(app As INetFwAuthorizedApplication) Implements INetFwAuthorizedApplications.Add
            If app Is Nothing OrElse String.IsNullOrEmpty(app.ProcessImageFileName) Then Throw New ArgumentException("The application has no ProcessImageFileName.")
            SyncLock m_Apps
                m_Apps.RemoveAll(Function(a) String.Equals(a.ProcessImageFileName, app.ProcessImageFileName, StringComparison.OrdinalIgnoreCase))
                m_Apps.Add(app)
            End SyncLock
        End Sub

        Public Sub Remove(imageFileName As String) Implements INetFwAuthorizedApplications.Remove
            SyncLock m_Apps
                m_Apps.RemoveAll(Function(a) String.Equals(a.ProcessImageFileName, imageFileName, StringComparison.OrdinalIgnoreCase))
            End SyncLock
        End Sub

        Public Function Item(imageFileName As String) As INetFwAuthorizedApplication Implements INetFwAuthorizedApplications.Item
            SyncLock m_Apps
                Dim app As INetFwAuthorizedApplication = m_Apps.FirstOrDefault(Function(a) String.Equals(a.ProcessImageFileName, imageFileName, StringComparison.OrdinalIgnoreCase))
                If app Is Nothing Then Throw New IO.FileNotFoundException("No authorized application " & imageFileName)
                Return app
            End SyncLock
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            SyncLock m_Apps
                Return m_Apps.ToArray().GetEnumerator()
            End SyncLock
        End Function
    End Class

    Friend Class NetFwProfile
        Implements INetFwProfile
        Private ReadOnly m_Type As NET_FW_PROFILE_TYPE_
        Private ReadOnly m_Apps As New NetFwAuthorizedApplications

        Public Sub New(type As NET_FW_PROFILE_TYPE_)
            m_Type = type
        End Sub

        Public ReadOnly Property Type As NET_FW_PROFILE_TYPE_ Implements INetFwProfile.Type
            Get
                Return m_Type
            End Get
        End Property

        ''' <summary>
        ''' Setting this only changes a flag held in memory, while on Windows it turns the firewall
        ''' of that profile on or off for the whole host.
        ''' </summary>
        Public Property FirewallEnabled As Boolean = True Implements INetFwProfile.FirewallEnabled

        Public ReadOnly Property AuthorizedApplications As INetFwAuthorizedApplications Implements INetFwProfile.AuthorizedApplications
            Get
                Return m_Apps
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The host's local policy: a domain and a standard profile; the current one is standard.
    ''' </summary>
    Friend Class NetFwPolicy
        Implements INetFwPolicy
        Friend Shared ReadOnly Host As New NetFwPolicy
        Private ReadOnly m_Domain As New NetFwProfile(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN)
        Private ReadOnly m_Standard As New NetFwProfile(NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD)

        Public ReadOnly Property CurrentProfile As INetFwProfile Implements INetFwPolicy.CurrentProfile
            Get
                ' This is always the standard profile, while the Windows policy returns the
                ' profile in effect, which is the domain profile when the machine is connected to
                ' its domain.
                Return m_Standard
            End Get
        End Property

        Public Function GetProfileByType(profileType As NET_FW_PROFILE_TYPE_) As INetFwProfile Implements INetFwPolicy.GetProfileByType
            Select Case profileType
                Case NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_DOMAIN : Return m_Domain
                Case Else : Return m_Standard
            End Select
        End Function
    End Class

    <ComVisible(True), ProgId("HNetCfg.FwMgr")>
    Public Class NetFwMgr
        Implements INetFwMgr

        Public ReadOnly Property LocalPolicy As INetFwPolicy Implements INetFwMgr.LocalPolicy
            Get
                Return NetFwPolicy.Host
            End Get
        End Property

        Public ReadOnly Property CurrentProfileType As NET_FW_PROFILE_TYPE_ Implements INetFwMgr.CurrentProfileType
            Get
                ' This is fixed to standard, matching CurrentProfile, whereas the Windows manager
                ' reports whichever profile type is in effect.
                Return NET_FW_PROFILE_TYPE_.NET_FW_PROFILE_STANDARD
            End Get
        End Property
    End Class

End Namespace
