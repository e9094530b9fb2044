' Stand-in for the network cameras/recorders that the vendor SDK DLLs talk to: the simulated devices
' read from devices.config (beside DeviceSDK.dll) and the state every SDK stand-in file shares
' (sessions, live views, the SDK's local config, the last error). All state is guarded by SimState.SyncRoot.
Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' One PTZ position: pan 0..360 degrees, tilt 0..90 degrees, zoom 1..ZoomMax, focus and iris 0..100.
''' </summary>
Friend Structure PTZPosition
    Public Pan As Double
    Public Tilt As Double
    Public Zoom As Double
    Public Focus As Double
    Public Iris As Double
End Structure

''' <summary>
''' One simulated device. Fields are read and written under SimState.SyncRoot. Other partial files
''' may add fields and read their own settings in LoadMore.
''' </summary>
Partial Friend Class SimDevice
    Public Const ZoomMax As Double = 30

    ' Identity
    Public Name As String
    Public DeviceID As Integer
    Public Model As String
    Public SerialNumber As String
    Public MAC As String
    Public FirmwareVersion As String
    Public DSPVersion As String
    Public DeviceType As String
    Public BootTime As DateTime
    Public User As String
    Public Password As String

    ' Network parameters
    Public IPv4Address As String
    Public SubnetMask As String
    Public Gateway As String
    Public IPv6Address As String
    Public IPv6Gateway As String
    Public IPv6PrefixLength As Byte
    Public DhcpEnabled As Boolean
    Public Dns1 As String
    Public Dns2 As String
    Public MTU As Integer
    Public Hostname As String
    Public SdkPort As Integer
    Public HttpPort As Integer

    ' Video
    Public ChannelCount As Integer
    Public StartChannel As Integer = 1
    Public PresetCount As Integer
    Public DefaultColour As Integer() = {6, 6, 6, 6}
    Public Width As Integer
    Public Height As Integer

    ' Clock: device time = local time + ClockOffset
    Public ClockOffset As TimeSpan = TimeSpan.Zero
    Public TimeZone As String

    ' PTZ head (one per device) and its stored presets
    Public ReadOnly Presets As New Dictionary(Of Integer, PTZPosition)
    Private m_Base As PTZPosition
    Private m_MoveCmd As Integer
    Private m_MoveSpeed As Integer
    Private m_MoveSince As DateTime

    Public Sub New()
        m_Base.Zoom = 1
        m_Base.Focus = 50
        m_Base.Iris = 50
    End Sub

    Public ReadOnly Property Clock As DateTime
        Get
            Return DateTime.Now + ClockOffset
        End Get
    End Property

    Public Function ValidChannel(channel As Integer) As Boolean
        Return channel >= StartChannel AndAlso channel < StartChannel + ChannelCount
    End Function

    ''' <summary>
    ''' Current PTZ position, the running move included.
    ''' </summary>
    Public Function Position() As PTZPosition
        Dim p As PTZPosition = m_Base
        If m_MoveCmd = 0 Then Return p
        Dim secs As Double = (DateTime.Now - m_MoveSince).TotalSeconds
        Dim s As Double = m_MoveSpeed
        Select Case m_MoveCmd
            Case ClsHCNetSDK.ZOOM_IN : p.Zoom += 0.5 * s * secs
            Case ClsHCNetSDK.ZOOM_OUT : p.Zoom -= 0.5 * s * secs
            Case ClsHCNetSDK.FOCUS_NEAR : p.Focus -= 5 * s * secs
            Case ClsHCNetSDK.FOCUS_FAR : p.Focus += 5 * s * secs
            Case ClsHCNetSDK.IRIS_OPEN : p.Iris += 5 * s * secs
            Case ClsHCNetSDK.IRIS_CLOSE : p.Iris -= 5 * s * secs
            Case ClsHCNetSDK.TILT_UP : p.Tilt -= 4 * s * secs
            Case ClsHCNetSDK.TILT_DOWN : p.Tilt += 4 * s * secs
            Case ClsHCNetSDK.PAN_LEFT : p.Pan -= 6 * s * secs
            Case ClsHCNetSDK.PAN_RIGHT, ClsHCNetSDK.PAN_AUTO : p.Pan += 6 * s * secs
            Case ClsHCNetSDK.UP_LEFT : p.Tilt -= 4 * s * secs : p.Pan -= 6 * s * secs
            Case ClsHCNetSDK.UP_RIGHT : p.Tilt -= 4 * s * secs : p.Pan += 6 * s * secs
            Case ClsHCNetSDK.DOWN_LEFT : p.Tilt += 4 * s * secs : p.Pan -= 6 * s * secs
            Case ClsHCNetSDK.DOWN_RIGHT : p.Tilt += 4 * s * secs : p.Pan += 6 * s * secs
        End Select
        Return Clamp(p)
    End Function

    Private Shared Function Clamp(p As PTZPosition) As PTZPosition
        p.Pan = p.Pan Mod 360
        If p.Pan < 0 Then p.Pan += 360
        p.Tilt = Math.Max(0, Math.Min(90, p.Tilt))
        p.Zoom = Math.Max(1, Math.Min(ZoomMax, p.Zoom))
        p.Focus = Math.Max(0, Math.Min(100, p.Focus))
        p.Iris = Math.Max(0, Math.Min(100, p.Iris))
        Return p
    End Function

    ''' <summary>
    ''' Starts a move (PTZ command code) at speed 1..7; a running move is taken into the position first.
    ''' </summary>
    Public Sub StartMove(cmd As Integer, speed As Integer)
        m_Base = Position()
        m_MoveCmd = cmd
        m_MoveSpeed = speed
        m_MoveSince = DateTime.Now
    End Sub

    Public Sub StopMove()
        m_Base = Position()
        m_MoveCmd = 0
    End Sub

    Public Sub MoveTo(p As PTZPosition)
        m_Base = Clamp(p)
        m_MoveCmd = 0
    End Sub

    ''' <summary>
    ''' Reads the devices of devices.config.
    ''' </summary>
    Public Shared Function LoadAll(path As String) As List(Of SimDevice)
        Dim list As New List(Of SimDevice)
        If Not File.Exists(path) Then Return list
        Dim doc As New XmlDocument
        doc.Load(path)
        For Each nd As XmlNode In doc.SelectNodes("/Devices/Device")
            Dim d As New SimDevice
            d.Name = Text(nd, "Name", "Device")
            d.DeviceID = CInt(Text(nd, "DeviceID", "255"))
            d.Model = Text(nd, "Model", "")
            d.SerialNumber = Text(nd, "SerialNumber", "")
            d.MAC = Text(nd, "MAC", "")
            d.FirmwareVersion = Text(nd, "FirmwareVersion", "")
            d.DSPVersion = Text(nd, "DSPVersion", "")
            d.DeviceType = Text(nd, "DeviceType", "IPCamera")
            d.IPv4Address = Text(nd, "Address", "127.0.0.1")
            d.SubnetMask = Text(nd, "SubnetMask", "255.255.255.0")
            d.Gateway = Text(nd, "Gateway", "")
            d.IPv6Address = Text(nd, "IPv6Address", "")
            d.IPv6Gateway = Text(nd, "IPv6Gateway", "")
            d.IPv6PrefixLength = CByte(Text(nd, "IPv6PrefixLength", "64"))
            d.DhcpEnabled = (LCase(Text(nd, "Dhcp", "false")) = "true")
            d.Dns1 = Text(nd, "DNS1", "")
            d.Dns2 = Text(nd, "DNS2", "")
            d.MTU = CInt(Text(nd, "MTU", "1500"))
            d.Hostname = Text(nd, "Hostname", "")
            d.SdkPort = CInt(Text(nd, "SdkPort", "8000"))
            d.HttpPort = CInt(Text(nd, "HttpPort", "80"))
            d.User = Text(nd, "User", "")
            d.Password = Text(nd, "Password", "")
            d.ChannelCount = CInt(Text(nd, "Channels", "1"))
            d.PresetCount = CInt(Text(nd, "Presets", "0"))
            Dim cs As String() = Split(Text(nd, "Colour", "6,6,6,6"), ",")
            For i As Integer = 0 To Math.Min(3, cs.Length - 1)
                d.DefaultColour(i) = CInt(Trim(cs(i)))
            Next
            d.Width = CInt(Text(nd, "Width", "704"))
            d.Height = CInt(Text(nd, "Height", "576"))
            d.TimeZone = Text(nd, "TimeZone", "")
            d.BootTime = DateTime.Now
            d.LoadMore(nd)
            list.Add(d)
        Next
        Return list
    End Function

    ''' <summary>
    ''' Other partial files read their own settings of a &lt;Device&gt; here (with Text).
    ''' </summary>
    Partial Private Sub LoadMore(nd As XmlNode)
    End Sub

    ''' <summary>
    ''' The text of a setting of a &lt;Device&gt; element, or def when it is missing.
    ''' </summary>
    Friend Shared Function Text(nd As XmlNode, name As String, def As String) As String
        Dim c As XmlNode = nd.SelectSingleNode(name)
        If c Is Nothing Then Return def
        Return c.InnerText.Trim()
    End Function
End Class

''' <summary>
''' One login session (lUserID) on a simulated device.
''' </summary>
Friend Class SimSession
    Public UserID As Integer
    Public Device As SimDevice
    Public UserName As String
End Class

''' <summary>
''' Shared state of the SDK stand-in. Every entry point takes SyncLock SyncRoot around its use of
''' this state and calls the program's callbacks outside that lock.
''' </summary>
Partial Friend NotInheritable Class SimState
    Public Shared ReadOnly SyncRoot As New Object
    Private Shared m_Devices As List(Of SimDevice)
    Public Shared ReadOnly Sessions As New Dictionary(Of Integer, SimSession)
    Public Shared Initialized As Boolean
    Public Shared NextUserID As Integer = 0
    ''' <summary>
    ''' Error of the calling thread's last SDK call (NET_DVR_GetLastError).
    ''' </summary>
    <ThreadStatic> Public Shared LastError As UInteger
    Public Shared LogDir As String
    Public Shared LogLevel As Integer

    ''' <summary>
    ''' The simulated devices, loaded on first use from devices.config beside this assembly.
    ''' </summary>
    Public Shared ReadOnly Property Devices As List(Of SimDevice)
        Get
            SyncLock SyncRoot
                If m_Devices Is Nothing Then
                    m_Devices = SimDevice.LoadAll(ConfigPath())
                End If
                Return m_Devices
            End SyncLock
        End Get
    End Property

    Public Shared Function ConfigPath() As String
        Return Path.Combine(Path.GetDirectoryName(GetType(SimState).Assembly.Location), "devices.config")
    End Function

    ''' <summary>
    ''' The device answering at this address and SDK port, or Nothing.
    ''' </summary>
    Public Shared Function FindDevice(address As String, port As Integer) As SimDevice
        For Each d As SimDevice In Devices
            If d.IPv4Address = address AndAlso d.SdkPort = port Then Return d
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The session of a login id, or Nothing (then LastError is NET_DVR_USERNOTEXIST or NOINIT).
    ''' </summary>
    Public Shared Function Session(lUserID As Integer) As SimSession
        SyncLock SyncRoot
            If Not Initialized Then
                LastError = ClsHCNetSDK.NET_DVR_NOINIT
                Return Nothing
            End If
            Dim s As SimSession = Nothing
            If Sessions.TryGetValue(lUserID, s) Then Return s
            LastError = ClsHCNetSDK.NET_DVR_USERNOTEXIST
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' The device of a login id, or Nothing with LastError set.
    ''' </summary>
    Public Shared Function DeviceOfSession(lUserID As Integer) As SimDevice
        Dim s As SimSession = Session(lUserID)
        If s Is Nothing Then Return Nothing
        Return s.Device
    End Function

    Public Shared Function Fail(code As UInteger) As Boolean
        SyncLock SyncRoot
            LastError = code
        End SyncLock
        Return False
    End Function

    Public Shared Function Ok() As Boolean
        SyncLock SyncRoot
            LastError = ClsHCNetSDK.NET_DVR_NOERROR
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' Appends a line to the SDK log when NET_DVR_SetLogToFile gave a folder and a level above 0.
    ''' </summary>
    Public Shared Sub WriteLog(msg As String)
        Try
            Dim dir As String
            SyncLock SyncRoot
                If LogLevel <= 0 OrElse String.IsNullOrEmpty(LogDir) Then Return
                dir = LogDir
                Directory.CreateDirectory(dir)
                File.AppendAllText(Path.Combine(dir, "DeviceSDK_" & DateTime.Now.ToString("yyyyMMdd") & ".log"),
                                   DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & msg & vbCrLf)
            End SyncLock
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A path from the program (backslashes) as this system writes it.
    ''' </summary>
    Public Shared Function LocalPath(p As String) As String
        If p Is Nothing Then Return Nothing
        If Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
        Return p
    End Function

    ''' <summary>
    ''' ASCII text of a NUL-padded byte field.
    ''' </summary>
    Public Shared Function FromBytes(b As Byte()) As String
        If b Is Nothing Then Return ""
        Dim n As Integer = Array.IndexOf(b, CByte(0))
        If n < 0 Then n = b.Length
        Return Encoding.Default.GetString(b, 0, n)
    End Function

    ''' <summary>
    ''' Text as a NUL-padded byte field of the given size (cut to size - 1 bytes).
    ''' </summary>
    Public Shared Function ToBytes(s As String, size As Integer) As Byte()
        Dim b(size - 1) As Byte
        If Not String.IsNullOrEmpty(s) Then
            Dim src As Byte() = Encoding.ASCII.GetBytes(s)
            Array.Copy(src, b, Math.Min(src.Length, size - 1))
        End If
        Return b
    End Function
End Class
