' Stand-in for the vendor's network device SDK (HCNetSDK.dll and its .NET wrapper class ClsHCNetSDK):
' start-up and local config, login/logout, errors, PTZ and presets, abilities, ISAPI XML and device
' config (time) answered from the simulated devices of devices.config (SimDevice.vb).
' Live view, recording, capture, sound and talk: ClsHCNetSDK.LiveView.vb.
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class ClsHCNetSDK

#Region "Constants"
    ' Error codes (NET_DVR_GetLastError)
    Public Const NET_DVR_NOERROR As UInteger = 0
    Public Const NET_DVR_PASSWORD_ERROR As UInteger = 1
    Public Const NET_DVR_NOENOUGHPRI As UInteger = 2
    Public Const NET_DVR_NOINIT As UInteger = 3
    Public Const NET_DVR_CHANNEL_ERROR As UInteger = 4
    Public Const NET_DVR_OVER_MAXLINK As UInteger = 5
    Public Const NET_DVR_NETWORK_FAIL_CONNECT As UInteger = 7
    Public Const NET_DVR_ORDER_ERROR As UInteger = 12
    Public Const NET_DVR_PARAMETER_ERROR As UInteger = 17
    Public Const NET_DVR_NOSUPPORT As UInteger = 23
    Public Const NET_DVR_DVROPRATEFAILED As UInteger = 29
    Public Const NET_DVR_DVRVOICEOPENED As UInteger = 31
    Public Const NET_DVR_CREATEFILE_ERROR As UInteger = 34
    Public Const NET_DVR_FILEOPENFAIL As UInteger = 35
    Public Const NET_DVR_NOENOUGH_BUF As UInteger = 43
    Public Const NET_DVR_USERNOTEXIST As UInteger = 47

    ' Local config types (NET_DVR_GetSDKLocalCfg / NET_DVR_SetSDKLocalCfg)
    Public Const NET_SDK_LOCAL_CFG_TYPE_GENERAL As Integer = 17

    ' Ability types (NET_DVR_GetDeviceAbility)
    Public Const DEVICE_ABILITY_INFO As UInteger = 17

    ' Device config commands (NET_DVR_GetDVRConfig / NET_DVR_SetDVRConfig)
    Public Const NET_DVR_GET_TIMECFG As UInteger = 118
    Public Const NET_DVR_SET_TIMECFG As UInteger = 119

    ' PTZ commands (NET_DVR_PTZControlWithSpeed_Other)
    Public Const ZOOM_IN As Integer = 11
    Public Const ZOOM_OUT As Integer = 12
    Public Const FOCUS_NEAR As Integer = 13
    Public Const FOCUS_FAR As Integer = 14
    Public Const IRIS_OPEN As Integer = 15
    Public Const IRIS_CLOSE As Integer = 16
    Public Const TILT_UP As Integer = 21
    Public Const TILT_DOWN As Integer = 22
    Public Const PAN_LEFT As Integer = 23
    Public Const PAN_RIGHT As Integer = 24
    Public Const UP_LEFT As Integer = 25
    Public Const UP_RIGHT As Integer = 26
    Public Const DOWN_LEFT As Integer = 27
    Public Const DOWN_RIGHT As Integer = 28
    Public Const PAN_AUTO As Integer = 29

    ' Preset commands (NET_DVR_PTZPreset_Other)
    Public Const SET_PRESET As Integer = 8
    Public Const CLE_PRESET As Integer = 9
    Public Const GOTO_PRESET As Integer = 39

    Public Const SERIALNO_LEN As Integer = 48
    Public Const NET_DVR_DEV_ADDRESS_MAX_LEN As Integer = 129
    Public Const NET_DVR_LOGIN_USERNAME_MAX_LEN As Integer = 64
    Public Const NET_DVR_LOGIN_PASSWD_MAX_LEN As Integer = 64
#End Region

#Region "Structures"
    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_LOCAL_GENERAL_CFG
        Public byExceptionCbDirectly As Byte
        Public byNotSplitRecordFile As Byte
        Public byResumeUpgradeEnable As Byte
        Public byAlarmJsonPictureSeparate As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
        Public byRes As Byte()
        Public i64FileSize As ULong
        Public dwResumeUpgradeTimeout As UInteger
        Public byAlarmReconnectMode As Byte
        Public byStdXmlBufferSize As Byte
        Public byMultiplexing As Byte
        Public byFastUpgrade As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=232)>
        Public byRes1 As Byte()
    End Structure

    Public Delegate Sub LOGINRESULTCALLBACK(lUserID As Integer, dwResult As UInteger, ByRef lpDeviceInfo As NET_DVR_DEVICEINFO_V30, pUser As IntPtr)

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_USER_LOGIN_INFO
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=NET_DVR_DEV_ADDRESS_MAX_LEN)>
        Public sDeviceAddress As Byte()
        Public byUseTransport As Byte
        Public wPort As UShort
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=NET_DVR_LOGIN_USERNAME_MAX_LEN)>
        Public sUserName As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=NET_DVR_LOGIN_PASSWD_MAX_LEN)>
        Public sPassword As Byte()
        Public cbLoginResult As LOGINRESULTCALLBACK
        Public pUser As IntPtr
        <MarshalAs(UnmanagedType.Bool)>
        Public bUseAsynLogin As Boolean
        Public byProxyType As Byte
        Public byUseUTCTime As Byte
        Public byLoginMode As Byte
        Public byHttps As Byte
        Public iProxyID As Integer
        Public byVerifyMode As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=119)>
        Public byRes3 As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_DEVICEINFO_V30
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=SERIALNO_LEN)>
        Public sSerialNumber As Byte()
        Public byAlarmInPortNum As Byte
        Public byAlarmOutPortNum As Byte
        Public byDiskNum As Byte
        Public byDVRType As Byte
        Public byChanNum As Byte
        Public byStartChan As Byte
        Public byAudioChanNum As Byte
        Public byIPChanNum As Byte
        Public byZeroChanNum As Byte
        Public byMainProto As Byte
        Public bySubProto As Byte
        Public bySupport As Byte
        Public bySupport1 As Byte
        Public bySupport2 As Byte
        Public wDevType As UShort
        Public bySupport3 As Byte
        Public byMultiStreamProto As Byte
        Public byStartDChan As Byte
        Public byStartDTalkChan As Byte
        Public byHighDChanNum As Byte
        Public bySupport4 As Byte
        Public byLanguageType As Byte
        Public byVoiceInChanNum As Byte
        Public byStartVoiceInChanNo As Byte
        Public bySupport5 As Byte
        Public bySupport6 As Byte
        Public byMirrorChanNum As Byte
        Public wStartMirrorChanNo As UShort
        Public bySupport7 As Byte
        Public byRes2 As Byte
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_DEVICEINFO_V40
        Public struDeviceV30 As NET_DVR_DEVICEINFO_V30
        Public bySupportLock As Byte
        Public byRetryLoginTime As Byte
        Public byPasswordLevel As Byte
        Public byProxyType As Byte
        Public dwSurplusLockTime As UInteger
        Public byCharEncodeType As Byte
        Public bySupportDev5 As Byte
        Public bySupport As Byte
        Public byLoginMode As Byte
        Public dwOEMCode As UInteger
        Public iResidualValidity As Integer
        Public byResidualValidity As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=243)>
        Public byRes2 As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_IPCHANINFO
        Public byEnable As Byte
        Public byIPID As Byte
        Public byIPIDHigh As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=33)>
        Public byRes As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_IPCHANINFO_V40
        Public byEnable As Byte
        Public byRes1 As Byte
        Public wIPID As UShort
        Public dwChannel As UInteger
        Public byTransProtocol As Byte
        Public byTransMode As Byte
        Public byFactoryType As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=241)>
        Public byRes As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_TIME
        Public dwYear As UInteger
        Public dwMonth As UInteger
        Public dwDay As UInteger
        Public dwHour As UInteger
        Public dwMinute As UInteger
        Public dwSecond As UInteger
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_XML_CONFIG_INPUT
        Public dwSize As UInteger
        Public lpRequestUrl As IntPtr
        Public dwRequestUrlLen As UInteger
        Public lpInBuffer As IntPtr
        Public dwInBufferSize As UInteger
        Public dwRecvTimeOut As UInteger
        Public byForceEncrpt As Byte
        Public byNumOfMultiPart As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
        Public byRes As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_XML_CONFIG_OUTPUT
        Public dwSize As UInteger
        Public lpOutBuffer As IntPtr
        Public dwOutBufferSize As UInteger
        Public dwReturnedXMLSize As UInteger
        Public lpStatusBuffer As IntPtr
        Public dwStatusSize As UInteger
        Public lpDataBuffer As IntPtr
        Public byNumOfMultiPart As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=23)>
        Public byRes As Byte()
    End Structure
#End Region

#Region "Start-up, local config, log"
    Private Shared m_LocalCfg As NET_DVR_LOCAL_GENERAL_CFG = NewLocalCfg()

    Private Shared Function NewLocalCfg() As NET_DVR_LOCAL_GENERAL_CFG
        Dim c As New NET_DVR_LOCAL_GENERAL_CFG
        c.byRes = New Byte(3) {}
        c.byRes1 = New Byte(231) {}
        Return c
    End Function

    ''' <summary>
    ''' The local config as last set (recordings are cut at i64FileSize unless byNotSplitRecordFile is 1).
    ''' </summary>
    Friend Shared ReadOnly Property LocalCfg As NET_DVR_LOCAL_GENERAL_CFG
        Get
            SyncLock SimState.SyncRoot
                Return m_LocalCfg
            End SyncLock
        End Get
    End Property

    Public Shared Function NET_DVR_Init() As Boolean
        SyncLock SimState.SyncRoot
            Dim unused = SimState.Devices
            SimState.Initialized = True
            SimState.LastError = NET_DVR_NOERROR
        End SyncLock
        SimState.WriteLog("NET_DVR_Init: " & SimState.Devices.Count & " simulated device(s)")
        Return True
    End Function

    ''' <summary>
    ''' Ends every live view and session.
    ''' </summary>
    Public Shared Function NET_DVR_Cleanup() As Boolean
        SyncLock SimState.SyncRoot
            If Not SimState.Initialized Then Return SimState.Fail(NET_DVR_NOINIT)
        End SyncLock
        StopAllRealPlays()
        SyncLock SimState.SyncRoot
            SimState.Sessions.Clear()
            SimState.Initialized = False
            SimState.LastError = NET_DVR_NOERROR
        End SyncLock
        SimState.WriteLog("NET_DVR_Cleanup")
        Return True
    End Function

    ''' <summary>
    ''' nLogLevel and the folder are only stored, and bAutoDel is ignored. The real SDK writes its
    ''' own log files into strLogDir and can delete old ones.
    ''' </summary>
    Public Shared Function NET_DVR_SetLogToFile(nLogLevel As Integer, strLogDir As String, bAutoDel As Boolean) As Boolean
        SyncLock SimState.SyncRoot
            SimState.LogLevel = nLogLevel
            SimState.LogDir = SimState.LocalPath(strLogDir)
        End SyncLock
        Return SimState.Ok()
    End Function

    Public Shared Function NET_DVR_GetSDKLocalCfg(enumType As Integer, lpOutBuff As IntPtr) As Boolean
        ' Only the general config type is accepted; any other enumType fails with 17. The real SDK
        ' accepts several other local config types.
        If enumType <> NET_SDK_LOCAL_CFG_TYPE_GENERAL OrElse lpOutBuff = IntPtr.Zero Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
        SyncLock SimState.SyncRoot
            If Not SimState.Initialized Then Return SimState.Fail(NET_DVR_NOINIT)
            Marshal.StructureToPtr(m_LocalCfg, lpOutBuff, False)
        End SyncLock
        Return SimState.Ok()
    End Function

    Public Shared Function NET_DVR_SetSDKLocalCfg(enumType As Integer, lpInBuff As IntPtr) As Boolean
        If enumType <> NET_SDK_LOCAL_CFG_TYPE_GENERAL OrElse lpInBuff = IntPtr.Zero Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
        SyncLock SimState.SyncRoot
            If Not SimState.Initialized Then Return SimState.Fail(NET_DVR_NOINIT)
            m_LocalCfg = CType(Marshal.PtrToStructure(lpInBuff, GetType(NET_DVR_LOCAL_GENERAL_CFG)), NET_DVR_LOCAL_GENERAL_CFG)
        End SyncLock
        SimState.WriteLog("NET_DVR_SetSDKLocalCfg: i64FileSize=" & LocalCfg.i64FileSize & " byNotSplitRecordFile=" & LocalCfg.byNotSplitRecordFile)
        Return SimState.Ok()
    End Function
#End Region

#Region "Errors"
    Private Shared ReadOnly m_ErrorMsgPtrs As New Dictionary(Of Integer, IntPtr)

    Friend Shared Function ErrorText(code As UInteger) As String
        Select Case code
            Case NET_DVR_NOERROR : Return "No error."
            Case NET_DVR_PASSWORD_ERROR : Return "User name or password error."
            Case NET_DVR_NOENOUGHPRI : Return "Not enough permission."
            Case NET_DVR_NOINIT : Return "SDK not initialized."
            Case NET_DVR_CHANNEL_ERROR : Return "Channel number error."
            Case NET_DVR_OVER_MAXLINK : Return "Too many connections to the device."
            Case NET_DVR_NETWORK_FAIL_CONNECT : Return "Connection to the device failed: no device at this address and port."
            Case NET_DVR_ORDER_ERROR : Return "Calling order error."
            Case NET_DVR_PARAMETER_ERROR : Return "Parameter error."
            Case NET_DVR_NOSUPPORT : Return "Not supported by the device."
            Case NET_DVR_DVROPRATEFAILED : Return "Device operation failed."
            Case NET_DVR_DVRVOICEOPENED : Return "Voice talk already in use."
            Case NET_DVR_CREATEFILE_ERROR : Return "Failed to create the file."
            Case NET_DVR_FILEOPENFAIL : Return "Failed to open the file."
            Case NET_DVR_NOENOUGH_BUF : Return "Buffer too small."
            Case NET_DVR_USERNOTEXIST : Return "User ID does not exist (not logged in)."
            Case Else : Return "Error " & code & "."
        End Select
    End Function

    Public Shared Function NET_DVR_GetLastError() As UInteger
        SyncLock SimState.SyncRoot
            Return SimState.LastError
        End SyncLock
    End Function

    Public Shared Function NET_DVR_GetLastErrorMsg() As String
        Dim code As UInteger = NET_DVR_GetLastError()
        Return ErrorText(code)
    End Function

    ''' <summary>
    ''' An ANSI string pointer to the text of the error code; the SDK owns the memory.
    ''' </summary>
    Public Shared Function NET_DVR_GetErrorMsg(ByRef pErrorNo As Integer) As IntPtr
        SyncLock SimState.SyncRoot
            pErrorNo = CInt(SimState.LastError)
            Dim p As IntPtr
            If Not m_ErrorMsgPtrs.TryGetValue(pErrorNo, p) Then
                p = Marshal.StringToHGlobalAnsi(ErrorText(CUInt(pErrorNo)))
                m_ErrorMsgPtrs.Add(pErrorNo, p)
            End If
            Return p
        End SyncLock
    End Function
#End Region

#Region "Login / logout"
    ''' <summary>
    ''' Returns a session id of 0 or more and fills lpDeviceInfo; -1 with error 1 for a wrong user or
    ''' password, 7 when no simulated device answers at that address and port.
    ''' </summary>
    Public Shared Function NET_DVR_Login_V40(ByRef pLoginInfo As NET_DVR_USER_LOGIN_INFO, ByRef lpDeviceInfo As NET_DVR_DEVICEINFO_V40) As Integer
        ' bUseAsynLogin and cbLoginResult are ignored, so login is always synchronous here. With
        ' asynchronous login, the real SDK returns at once and reports the result through
        ' cbLoginResult.
        Dim address As String = SimState.FromBytes(pLoginInfo.sDeviceAddress).Trim()
        Dim user As String = SimState.FromBytes(pLoginInfo.sUserName)
        Dim pwd As String = SimState.FromBytes(pLoginInfo.sPassword)
        Dim id As Integer
        SyncLock SimState.SyncRoot
            If Not SimState.Initialized Then
                SimState.LastError = NET_DVR_NOINIT
                Return -1
            End If
            Dim dev As SimDevice = SimState.FindDevice(address, pLoginInfo.wPort)
            If dev Is Nothing Then
                SimState.LastError = NET_DVR_NETWORK_FAIL_CONNECT
                SimState.WriteLog("NET_DVR_Login_V40 " & address & ":" & pLoginInfo.wPort & " no device")
                Return -1
            End If
            If user <> dev.User OrElse pwd <> dev.Password Then
                SimState.LastError = NET_DVR_PASSWORD_ERROR
                SimState.WriteLog("NET_DVR_Login_V40 " & address & ":" & pLoginInfo.wPort & " wrong user or password")
                Return -1
            End If
            id = SimState.NextUserID
            SimState.NextUserID += 1
            SimState.Sessions.Add(id, New SimSession With {.UserID = id, .Device = dev, .UserName = user})
            lpDeviceInfo = DeviceInfoOf(dev)
            SimState.LastError = NET_DVR_NOERROR
        End SyncLock
        SimState.WriteLog("NET_DVR_Login_V40 " & address & ":" & pLoginInfo.wPort & " lUserID=" & id)
        Return id
    End Function

    ''' <summary>
    ''' Only the serial number, channel counts and a few fixed values are filled in. Alarm ports,
    ''' disk count, device type and the support bits stay 0, where the real SDK reports what the
    ''' device says.
    ''' </summary>
    Friend Shared Function DeviceInfoOf(dev As SimDevice) As NET_DVR_DEVICEINFO_V40
        Dim info As New NET_DVR_DEVICEINFO_V40
        info.byRes2 = New Byte(242) {}
        info.struDeviceV30.sSerialNumber = SimState.ToBytes(dev.SerialNumber, SERIALNO_LEN)
        info.struDeviceV30.byChanNum = CByte(dev.ChannelCount)
        info.struDeviceV30.byStartChan = CByte(dev.StartChannel)
        info.struDeviceV30.byAudioChanNum = 1
        info.struDeviceV30.byIPChanNum = 0
        info.struDeviceV30.byStartDChan = 0
        info.struDeviceV30.byMainProto = 0
        info.struDeviceV30.bySubProto = 0
        info.byPasswordLevel = 2
        info.byCharEncodeType = 6
        Return info
    End Function

    ''' <summary>
    ''' Ends the session and the live views opened through it.
    ''' </summary>
    Public Shared Function NET_DVR_Logout(lUserID As Integer) As Boolean
        If SimState.Session(lUserID) Is Nothing Then Return False
        StopRealPlaysOfSession(lUserID)
        SyncLock SimState.SyncRoot
            SimState.Sessions.Remove(lUserID)
        End SyncLock
        SimState.WriteLog("NET_DVR_Logout lUserID=" & lUserID)
        Return SimState.Ok()
    End Function

    Public Shared Function NET_DVR_Logout_V30(lUserID As Integer) As Boolean
        Return NET_DVR_Logout(lUserID)
    End Function
#End Region

#Region "PTZ and presets"
    ''' <summary>
    ''' Starts (dwStop 0) or stops (dwStop 1) a pan/tilt/zoom/focus/iris move at speed 1..7.
    ''' </summary>
    Public Shared Function NET_DVR_PTZControlWithSpeed_Other(lUserID As Integer, lChannel As Integer, dwPTZCommand As UInteger, dwStop As UInteger, dwSpeed As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim dev As SimDevice = SimState.DeviceOfSession(lUserID)
            If dev Is Nothing Then Return False
            If Not dev.ValidChannel(lChannel) Then Return SimState.Fail(NET_DVR_CHANNEL_ERROR)
            ' The real SDK also defines commands outside these ranges, such as light, wiper and
            ' fan control. Here they fail with 17.
            Select Case CInt(dwPTZCommand)
                Case ZOOM_IN To IRIS_CLOSE, TILT_UP To PAN_AUTO
                Case Else
                    Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            End Select
            If dwSpeed < 1 OrElse dwSpeed > 7 OrElse dwStop > 1 Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            If dwStop = 1 Then
                dev.StopMove()
            Else
                dev.StartMove(CInt(dwPTZCommand), CInt(dwSpeed))
            End If
            Return SimState.Ok()
        End SyncLock
    End Function

    ''' <summary>
    ''' Preset 1..Presets: set (8) stores the current position, clear (9) removes it, go to (39) moves
    ''' to it (fails when none is stored).
    ''' </summary>
    Public Shared Function NET_DVR_PTZPreset_Other(lUserID As Integer, lChannel As Integer, dwPTZPresetCmd As UInteger, dwPresetIndex As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim dev As SimDevice = SimState.DeviceOfSession(lUserID)
            If dev Is Nothing Then Return False
            If Not dev.ValidChannel(lChannel) Then Return SimState.Fail(NET_DVR_CHANNEL_ERROR)
            If dwPresetIndex < 1 OrElse dwPresetIndex > dev.PresetCount Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            Dim index As Integer = CInt(dwPresetIndex)
            Select Case CInt(dwPTZPresetCmd)
                Case SET_PRESET
                    dev.Presets(index) = dev.Position()
                Case CLE_PRESET
                    dev.Presets.Remove(index)
                Case GOTO_PRESET
                    Dim p As PTZPosition
                    If Not dev.Presets.TryGetValue(index, p) Then Return SimState.Fail(NET_DVR_DVROPRATEFAILED)
                    dev.MoveTo(p)
                Case Else
                    Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            End Select
            Return SimState.Ok()
        End SyncLock
    End Function
#End Region

#Region "Abilities"
    ''' <summary>
    ''' DEVICE_ABILITY_INFO (17): answers a &lt;PTZAbility&gt; or &lt;VideoPicAbility&gt; request with XML
    ''' from the device's state, NUL-terminated within pOutBuf.
    ''' </summary>
    Public Shared Function NET_DVR_GetDeviceAbility(lUserID As Integer, dwAbilityType As UInteger, pInBuf As IntPtr, dwInLength As UInteger, pOutBuf As IntPtr, dwOutLength As UInteger) As Boolean
        Dim reply As String
        SyncLock SimState.SyncRoot
            Dim dev As SimDevice = SimState.DeviceOfSession(lUserID)
            If dev Is Nothing Then Return False
            If pOutBuf = IntPtr.Zero OrElse dwOutLength = 0 OrElse pInBuf = IntPtr.Zero OrElse dwInLength = 0 Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            Marshal.WriteByte(pOutBuf, 0)
            ' Any ability type other than 17 fails with 23 here, and so does any request root
            ' other than the two below. The real SDK answers several ability types.
            If dwAbilityType <> DEVICE_ABILITY_INFO Then Return SimState.Fail(NET_DVR_NOSUPPORT)
            Dim req As XElement
            Try
                req = XDocument.Parse(Marshal.PtrToStringAnsi(pInBuf, CInt(dwInLength)).TrimEnd(ChrW(0))).Root
            Catch ex As Exception
                Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            End Try
            Dim chText As String = CStr(req.Elements().Where(Function(x) LCase(x.Name.LocalName) = "channelno").Select(Function(x) x.Value).FirstOrDefault())
            Dim channel As Integer
            If Not Integer.TryParse(chText, channel) OrElse Not dev.ValidChannel(channel) Then Return SimState.Fail(NET_DVR_CHANNEL_ERROR)
            Select Case req.Name.LocalName
                Case "PTZAbility"
                    reply = PTZAbilityXml(dev, channel)
                Case "VideoPicAbility"
                    reply = VideoPicAbilityXml(dev, channel)
                Case Else
                    Return SimState.Fail(NET_DVR_NOSUPPORT)
            End Select
            If Not WriteAnsi(reply, pOutBuf, dwOutLength) Then Return SimState.Fail(NET_DVR_NOENOUGH_BUF)
        End SyncLock
        Return SimState.Ok()
    End Function

    Private Shared Function PTZAbilityXml(dev As SimDevice, channel As Integer) As String
        Dim x As New XElement("PTZAbility", New XAttribute("version", "2.0"),
            New XElement("channelNO", channel),
            New XElement("PTZControl",
                New XElement("controlType", New XAttribute("opt", "pan,tilt,zoom,focus,iris,autoPan"))),
            New XElement("Preset",
                New XElement("presetNum", New XAttribute("min", 1), New XAttribute("max", dev.PresetCount)),
                New XElement("nameLen", New XAttribute("min", 0), New XAttribute("max", 0))))
        Return XmlText(x)
    End Function

    Private Shared Function VideoPicAbilityXml(dev As SimDevice, channel As Integer) As String
        Dim x As New XElement("VideoPicAbility", New XAttribute("version", "2.0"),
            New XElement("channelNO", channel),
            New XElement("OSD",
                New XElement("ChannelName", New XElement("enabled", "true")),
                New XElement("Week", New XElement("enabled", "true")),
                New XElement("OSDType", New XAttribute("opt", "chineseYearMonthDay,yearMonthDay,monthDayYear,dayMonthYear")),
                New XElement("OSDAttrib", New XAttribute("opt", "1,2,3,4")),
                New XElement("OSDHourType", New XAttribute("opt", "24hour,12hour")),
                New XElement("FontSize", New XAttribute("opt", "16*16,32*32,48*48,64*64,auto")),
                New XElement("OSDColorType", New XAttribute("opt", "0,1")),
                New XElement("alignment", New XAttribute("opt", "customize,alignLeft,alignRight")),
                New XElement("boundary", New XAttribute("min", 0), New XAttribute("max", 3)),
                New XElement("OSDCharactersNum", 44)))
        Return XmlText(x)
    End Function

    Private Shared Function XmlText(x As XElement) As String
        Return "<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf & x.ToString(SaveOptions.DisableFormatting)
    End Function

    ''' <summary>
    ''' Writes s as ANSI bytes with a NUL into buf; False when it does not fit in size.
    ''' </summary>
    Friend Shared Function WriteAnsi(s As String, buf As IntPtr, size As UInteger) As Boolean
        If buf = IntPtr.Zero OrElse size = 0 Then Return False
        Dim b As Byte() = Encoding.Default.GetBytes(s)
        If b.Length + 1 > size Then
            Marshal.WriteByte(buf, 0)
            Return False
        End If
        Marshal.Copy(b, 0, buf, b.Length)
        Marshal.WriteByte(buf, b.Length, 0)
        Return True
    End Function
#End Region

#Region "ISAPI XML"
    Private Const ISAPI_NS As String = "http://www.isapi.org/ver20/XMLSchema"

    ''' <summary>
    ''' Answers "GET /ISAPI/..." for what the device knows (System/deviceInfo, System/time,
    ''' PTZCtrl/channels/N/capabilities and /status); anything else fails with a status XML.
    ''' </summary>
    Public Shared Function NET_DVR_STDXMLConfig(lUserID As Integer, ByRef lpInputParam As NET_DVR_XML_CONFIG_INPUT, ByRef lpOutputParam As NET_DVR_XML_CONFIG_OUTPUT) As Boolean
        Dim url As String = ""
        If lpInputParam.lpRequestUrl <> IntPtr.Zero AndAlso lpInputParam.dwRequestUrlLen > 0 Then
            url = Marshal.PtrToStringAnsi(lpInputParam.lpRequestUrl, CInt(lpInputParam.dwRequestUrlLen)).TrimEnd(ChrW(0)).Trim()
        End If
        Dim method As String = ""
        Dim path As String = url
        Dim sp As Integer = url.IndexOf(" "c)
        If sp > 0 Then
            method = UCase(url.Substring(0, sp))
            path = url.Substring(sp + 1).Trim()
        End If
        If path.Contains("?") Then path = path.Substring(0, path.IndexOf("?"c))
        If lpOutputParam.lpOutBuffer <> IntPtr.Zero AndAlso lpOutputParam.dwOutBufferSize > 0 Then Marshal.WriteByte(lpOutputParam.lpOutBuffer, 0)
        lpOutputParam.dwReturnedXMLSize = 0

        Dim reply As XElement = Nothing
        Dim status As Integer = 1
        Dim statusString As String = "OK"
        Dim subStatus As String = "ok"
        SyncLock SimState.SyncRoot
            Dim dev As SimDevice = SimState.DeviceOfSession(lUserID)
            If dev Is Nothing Then Return False
            Dim parts As String() = path.Trim("/"c).Split("/"c)
            ' Only GET of the four paths below is answered, from the stub's own state. The real
            ' SDK passes any method and ISAPI URL, including PUT, POST and DELETE, to the device
            ' and returns its answer.
            If method <> "GET" OrElse parts.Length < 3 OrElse parts(0) <> "ISAPI" Then
                status = 4 : statusString = "Invalid Operation" : subStatus = "notSupport"
            ElseIf parts.Length = 3 AndAlso parts(1) = "System" AndAlso parts(2) = "deviceInfo" Then
                reply = DeviceInfoXml(dev)
            ElseIf parts.Length = 3 AndAlso parts(1) = "System" AndAlso parts(2) = "time" Then
                reply = TimeXml(dev)
            ElseIf parts.Length = 5 AndAlso parts(1) = "PTZCtrl" AndAlso parts(2) = "channels" AndAlso (parts(4) = "capabilities" OrElse parts(4) = "status") Then
                Dim ch As Integer
                If Not Integer.TryParse(parts(3), ch) OrElse Not dev.ValidChannel(ch) Then
                    status = 4 : statusString = "Invalid Operation" : subStatus = "invalidID"
                ElseIf parts(4) = "capabilities" Then
                    reply = PTZCapabilitiesXml(dev)
                Else
                    reply = PTZStatusXml(dev)
                End If
            Else
                status = 4 : statusString = "Invalid Operation" : subStatus = "notSupport"
            End If
        End SyncLock

        Dim ns As XNamespace = ISAPI_NS
        Dim statusXml As New XElement(ns + "ResponseStatus", New XAttribute("version", "2.0"),
            New XElement(ns + "requestURL", path),
            New XElement(ns + "statusCode", status),
            New XElement(ns + "statusString", statusString),
            New XElement(ns + "subStatusCode", subStatus))
        WriteAnsi(XmlText(statusXml), lpOutputParam.lpStatusBuffer, lpOutputParam.dwStatusSize)
        If reply Is Nothing Then Return SimState.Fail(NET_DVR_NOSUPPORT)
        Dim text As String = XmlText(reply)
        If Not WriteAnsi(text, lpOutputParam.lpOutBuffer, lpOutputParam.dwOutBufferSize) Then Return SimState.Fail(NET_DVR_NOENOUGH_BUF)
        lpOutputParam.dwReturnedXMLSize = CUInt(Encoding.Default.GetByteCount(text))
        Return SimState.Ok()
    End Function

    Private Shared Function DeviceInfoXml(dev As SimDevice) As XElement
        Dim ns As XNamespace = ISAPI_NS
        Return New XElement(ns + "DeviceInfo", New XAttribute("version", "2.0"),
            New XElement(ns + "deviceName", dev.Name),
            New XElement(ns + "deviceID", dev.SerialNumber),
            New XElement(ns + "model", dev.Model),
            New XElement(ns + "serialNumber", dev.SerialNumber),
            New XElement(ns + "macAddress", dev.MAC.Replace("-"c, ":"c).ToLower()),
            New XElement(ns + "firmwareVersion", dev.FirmwareVersion),
            New XElement(ns + "encoderVersion", dev.DSPVersion),
            New XElement(ns + "deviceType", dev.DeviceType),
            New XElement(ns + "videoInputChannels", dev.ChannelCount))
    End Function

    Private Shared Function TimeXml(dev As SimDevice) As XElement
        Dim ns As XNamespace = ISAPI_NS
        Dim t As New DateTimeOffset(dev.Clock)
        Return New XElement(ns + "Time", New XAttribute("version", "2.0"),
            New XElement(ns + "timeMode", "manual"),
            New XElement(ns + "localTime", t.ToString("yyyy-MM-dd'T'HH:mm:sszzz")),
            New XElement(ns + "timeZone", dev.TimeZone))
    End Function

    Private Shared Function PTZCapabilitiesXml(dev As SimDevice) As XElement
        Dim ns As XNamespace = ISAPI_NS
        Return New XElement(ns + "PTZChanelCap", New XAttribute("version", "2.0"),
            New XElement(ns + "AbsolutePanTiltPositionSpace",
                New XElement(ns + "XRange", New XElement(ns + "Min", 0), New XElement(ns + "Max", 3600)),
                New XElement(ns + "YRange", New XElement(ns + "Min", 0), New XElement(ns + "Max", 900))),
            New XElement(ns + "AbsoluteZoomSpace",
                New XElement(ns + "ZRange", New XElement(ns + "Min", 10), New XElement(ns + "Max", CInt(SimDevice.ZoomMax * 10)))),
            New XElement(ns + "maxPresetNum", dev.PresetCount),
            New XElement(ns + "maxPatrolNum", 0),
            New XElement(ns + "presetNameSupport", "false"),
            New XElement(ns + "wiperStatusSupport", "false"),
            New XElement(ns + "isSupportPosition3D", "false"),
            New XElement(ns + "isSupportPTZTrackStatus", "false"),
            New XElement(ns + "isSpportPtzlimiteds", "false"))
    End Function

    Private Shared Function PTZStatusXml(dev As SimDevice) As XElement
        Dim ns As XNamespace = ISAPI_NS
        Dim p As PTZPosition = dev.Position()
        Return New XElement(ns + "PTZStatus", New XAttribute("version", "2.0"),
            New XElement(ns + "AbsoluteHigh",
                New XElement(ns + "elevation", CInt(p.Tilt * 10)),
                New XElement(ns + "azimuth", CInt(p.Pan * 10)),
                New XElement(ns + "absoluteZoom", CInt(p.Zoom * 10))))
    End Function
#End Region

#Region "Device config"
    ''' <summary>
    ''' Other partial files answer further commands here: set result to 1 when done, to -1 after
    ''' SimState.Fail(code); leave it 0 for commands they do not know. Called under SimState.SyncRoot.
    ''' </summary>
    Partial Private Shared Sub GetDVRConfigMore(dev As SimDevice, dwCommand As UInteger, lChannel As Integer, lpOutBuffer As IntPtr, dwOutBufferSize As UInteger, ByRef lpBytesReturned As UInteger, ByRef result As Integer)
    End Sub

    ''' <summary>
    ''' Same as GetDVRConfigMore for NET_DVR_SetDVRConfig.
    ''' </summary>
    Partial Private Shared Sub SetDVRConfigMore(dev As SimDevice, dwCommand As UInteger, lChannel As Integer, lpInBuffer As IntPtr, dwInBufferSize As UInteger, ByRef result As Integer)
    End Sub

    ''' <summary>
    ''' NET_DVR_GET_TIMECFG fills NET_DVR_TIME from the device's clock.
    ''' </summary>
    Public Shared Function NET_DVR_GetDVRConfig(lUserID As Integer, dwCommand As UInteger, lChannel As Integer, lpOutBuffer As IntPtr, dwOutBufferSize As UInteger, ByRef lpBytesReturned As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim dev As SimDevice = SimState.DeviceOfSession(lUserID)
            If dev Is Nothing Then Return False
            If lpOutBuffer = IntPtr.Zero Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            If dwCommand = NET_DVR_GET_TIMECFG Then
                Dim size As Integer = Marshal.SizeOf(GetType(NET_DVR_TIME))
                If dwOutBufferSize < size Then Return SimState.Fail(NET_DVR_NOENOUGH_BUF)
                Dim c As DateTime = dev.Clock
                Dim t As New NET_DVR_TIME With {.dwYear = CUInt(c.Year), .dwMonth = CUInt(c.Month), .dwDay = CUInt(c.Day),
                                                .dwHour = CUInt(c.Hour), .dwMinute = CUInt(c.Minute), .dwSecond = CUInt(c.Second)}
                Marshal.StructureToPtr(t, lpOutBuffer, False)
                lpBytesReturned = CUInt(size)
                Return SimState.Ok()
            End If
            Dim result As Integer = 0
            ' Commands other than the time config that no GetDVRConfigMore handles fail with 23
            ' here. The real SDK supports many more configuration commands.
            GetDVRConfigMore(dev, dwCommand, lChannel, lpOutBuffer, dwOutBufferSize, lpBytesReturned, result)
            If result = 0 Then Return SimState.Fail(NET_DVR_NOSUPPORT)
            If result < 0 Then Return False
            Return SimState.Ok()
        End SyncLock
    End Function

    ''' <summary>
    ''' NET_DVR_SET_TIMECFG sets the device's clock from NET_DVR_TIME.
    ''' </summary>
    Public Shared Function NET_DVR_SetDVRConfig(lUserID As Integer, dwCommand As UInteger, lChannel As Integer, lpInBuffer As IntPtr, dwInBufferSize As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim dev As SimDevice = SimState.DeviceOfSession(lUserID)
            If dev Is Nothing Then Return False
            If lpInBuffer = IntPtr.Zero Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            If dwCommand = NET_DVR_SET_TIMECFG Then
                If dwInBufferSize < Marshal.SizeOf(GetType(NET_DVR_TIME)) Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
                Dim t As NET_DVR_TIME = CType(Marshal.PtrToStructure(lpInBuffer, GetType(NET_DVR_TIME)), NET_DVR_TIME)
                Dim c As DateTime
                Try
                    c = New DateTime(CInt(t.dwYear), CInt(t.dwMonth), CInt(t.dwDay), CInt(t.dwHour), CInt(t.dwMinute), CInt(t.dwSecond))
                Catch ex As Exception
                    Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
                End Try
                dev.ClockOffset = c - DateTime.Now
                Return SimState.Ok()
            End If
            Dim result As Integer = 0
            SetDVRConfigMore(dev, dwCommand, lChannel, lpInBuffer, dwInBufferSize, result)
            If result = 0 Then Return SimState.Fail(NET_DVR_NOSUPPORT)
            If result < 0 Then Return False
            Return SimState.Ok()
        End SyncLock
    End Function
#End Region

End Class
