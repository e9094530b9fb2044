' Stand-in for the vendor's device discovery SDK (Sadp.dll and its .NET wrapper class ClsSADP): a
' search reports each simulated device of devices.config through the find callback, and a device's
' network settings can be changed with its admin password (seen by later searches and logins).
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class ClsSADP

    ' Error codes (SADP_GetLastError)
    Public Const SADP_NOERROR As UInteger = 0
    Public Const SADP_NOT_START As UInteger = 2001
    Public Const SADP_PARAMETER_ERROR As UInteger = 2002
    Public Const SADP_DEVICE_NOT_FOUND As UInteger = 2003
    Public Const SADP_PASSWORD_ERROR As UInteger = 2004

    <StructLayout(LayoutKind.Sequential)>
    Public Structure SADP_DEVICE_INFO
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Public szSeries As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48)>
        Public szSerialNO As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
        Public szMAC As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public szIPv4Address As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public szIPv4SubnetMask As Byte()
        Public dwDeviceType As UInteger
        Public dwPort As UInteger
        Public dwNumberOfEncoders As UInteger
        Public dwHardDiskNumber As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48)>
        Public szDeviceSoftwareVersion As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48)>
        Public szDSPVersion As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=48)>
        Public szBootTime As Byte()
        Public iResult As Integer
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Public szDevDesc As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Public szOEMinfo As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public szIPv4Gateway As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)>
        Public szIPv6Address As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)>
        Public szIPv6Gateway As Byte()
        Public byIPv6MaskLen As Byte
        Public bySupport As Byte
        Public byDhcpEnabled As Byte
        Public byDeviceAbility As Byte
        Public wHttpPort As UShort
        Public wDigitalChannelNum As UShort
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public szCmsIPv4 As Byte()
        Public wCmsPort As UShort
        Public byOEMCode As Byte
        Public byActivated As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
        Public szBaseDesc As Byte()
        Public bySupport1 As Byte
        Public byHCPlatform As Byte
        Public byEnableHCPlatform As Byte
        Public byEZVIZCode As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
        Public byRes As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure SADP_DEVICE_INFO_V40
        Public struSadpDeviceInfo As SADP_DEVICE_INFO
        Public byLicensed As Byte
        Public bySystemMode As Byte
        Public byControllerType As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=17)>
        Public szEhmoeVersion As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=428)>
        Public byRes As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure SADP_DEV_NET_PARAM
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public szIPv4Address As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public szIPv4SubNetMask As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)>
        Public szIPv4Gateway As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)>
        Public szIPv6Address As Byte()
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=128)>
        Public szIPv6Gateway As Byte()
        Public wPort As UShort
        Public byIPv6MaskLen As Byte
        Public byDhcpEnable As Byte
        Public wHttpPort As UShort
        Public dwSDKOverTLSPort As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=122)>
        Public byRes As Byte()
    End Structure

    Public Delegate Sub PDEVICE_FIND_CALLBACK_V40(lpDeviceInfoV40 As SADP_DEVICE_INFO_V40, pUserData As IntPtr)

    Private Shared m_CallBack As PDEVICE_FIND_CALLBACK_V40
    Private Shared m_UserData As IntPtr
    Private Shared m_Started As Boolean
    Private Shared m_Interval As UInteger
    Private Shared m_LastError As UInteger
    Private Shared m_Generation As Integer

    ''' <summary>
    ''' Starts a search: shortly after, on another thread, the callback gets each simulated device once.
    ''' </summary>
    Public Shared Function SADP_Start_V40(pDeviceFindCallBack As PDEVICE_FIND_CALLBACK_V40, bInstallNPF As Integer, pUserData As IntPtr) As Integer
        If pDeviceFindCallBack Is Nothing Then Return Fail(SADP_PARAMETER_ERROR)
        Dim generation As Integer
        SyncLock SimState.SyncRoot
            m_CallBack = pDeviceFindCallBack
            m_UserData = pUserData
            m_Started = True
            m_Generation += 1
            generation = m_Generation
            m_LastError = SADP_NOERROR
        End SyncLock
        Dim t As New Thread(Sub() Search(generation))
        t.IsBackground = True
        t.Start()
        Return 1
    End Function

    Private Shared Sub Search(generation As Integer)
        Thread.Sleep(50)
        Dim infos As New List(Of SADP_DEVICE_INFO_V40)
        Dim cb As PDEVICE_FIND_CALLBACK_V40
        Dim user As IntPtr
        SyncLock SimState.SyncRoot
            If Not m_Started OrElse generation <> m_Generation Then Return
            cb = m_CallBack
            user = m_UserData
            For Each d As SimDevice In SimState.Devices
                infos.Add(InfoOf(d))
            Next
        End SyncLock
        For Each info As SADP_DEVICE_INFO_V40 In infos
            SyncLock SimState.SyncRoot
                If Not m_Started OrElse generation <> m_Generation Then Return
            End SyncLock
            Try
                cb(info, user)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Shared Function InfoOf(d As SimDevice) As SADP_DEVICE_INFO_V40
        Dim v As New SADP_DEVICE_INFO_V40
        v.szEhmoeVersion = New Byte(16) {}
        v.byRes = New Byte(427) {}
        Dim i As New SADP_DEVICE_INFO
        i.szSeries = SimState.ToBytes(d.Model, 12)
        i.szSerialNO = SimState.ToBytes(d.SerialNumber, 48)
        i.szMAC = SimState.ToBytes(d.MAC, 20)
        i.szIPv4Address = SimState.ToBytes(d.IPv4Address, 16)
        i.szIPv4SubnetMask = SimState.ToBytes(d.SubnetMask, 16)
        i.dwPort = CUInt(d.SdkPort)
        i.dwNumberOfEncoders = CUInt(d.ChannelCount)
        i.szDeviceSoftwareVersion = SimState.ToBytes(d.FirmwareVersion, 48)
        i.szDSPVersion = SimState.ToBytes(d.DSPVersion, 48)
        i.szBootTime = SimState.ToBytes(d.BootTime.ToString("yyyy-MM-dd HH:mm:ss"), 48)
        i.szDevDesc = SimState.ToBytes(d.DeviceType, 24)
        i.szOEMinfo = New Byte(23) {}
        i.szIPv4Gateway = SimState.ToBytes(d.Gateway, 16)
        i.szIPv6Address = SimState.ToBytes(d.IPv6Address, 46)
        i.szIPv6Gateway = SimState.ToBytes(d.IPv6Gateway, 46)
        i.byIPv6MaskLen = d.IPv6PrefixLength
        ' Bit flags: IPv6 (&H1), changing IPv6 (&H2) and DHCP (&H4) are supported.
        i.bySupport = CByte(&H1 Or &H2 Or &H4)
        i.byDhcpEnabled = If(d.DhcpEnabled, CByte(1), CByte(0))
        i.wHttpPort = CUShort(d.HttpPort)
        i.wDigitalChannelNum = CUShort(d.ChannelCount)
        i.szCmsIPv4 = New Byte(15) {}
        i.byActivated = 0
        i.szBaseDesc = SimState.ToBytes(d.Model, 24)
        i.byRes = New Byte(11) {}
        v.struSadpDeviceInfo = i
        Return v
    End Function

    Public Shared Function SADP_SetAutoRequestInterval(dwInterval As UInteger) As Integer
        SyncLock SimState.SyncRoot
            If Not m_Started Then Return Fail(SADP_NOT_START)
            ' The interval is stored, but nothing in this stub reads it, so a search runs only
            ' once per SADP_Start_V40. The real SDK uses this interval to keep re-sending its
            ' discovery request.
            m_Interval = dwInterval
            m_LastError = SADP_NOERROR
        End SyncLock
        Return 1
    End Function

    Public Shared Function SADP_Stop() As Integer
        SyncLock SimState.SyncRoot
            m_Started = False
            m_CallBack = Nothing
            m_LastError = SADP_NOERROR
        End SyncLock
        Return 1
    End Function

    Public Shared Function SADP_Clearup() As Integer
        Return SADP_Stop()
    End Function

    ''' <summary>
    ''' The level, directory and auto-delete flag are ignored, and no log is written in this stub;
    ''' the real SDK call makes the library write its log files to that directory.
    ''' </summary>
    Public Shared Function SADP_SetLogToFile(nLogLevel As Integer, strLogDir As String, bAutoDel As Boolean) As Integer
        Return 1
    End Function

    ''' <summary>
    ''' Changes the network settings of the device with this MAC when sPassword is its admin
    ''' password: 1, else 0 (SADP_GetLastErrorMsg tells why).
    ''' </summary>
    Public Shared Function SADP_ModifyDeviceNetParam(sMAC As String, sPassword As String, ByRef lpNetParam As SADP_DEV_NET_PARAM) As Integer
        Dim mac As String = If(sMAC, "").Replace(vbNullChar, "").Trim()
        Dim ip As String = SimState.FromBytes(lpNetParam.szIPv4Address).Trim()
        Dim mask As String = SimState.FromBytes(lpNetParam.szIPv4SubNetMask).Trim()
        Dim gw As String = SimState.FromBytes(lpNetParam.szIPv4Gateway).Trim()
        Dim ip6 As String = SimState.FromBytes(lpNetParam.szIPv6Address).Trim()
        Dim gw6 As String = SimState.FromBytes(lpNetParam.szIPv6Gateway).Trim()
        If Not IsIPv4(ip) OrElse Not IsIPv4(mask) OrElse (gw <> "" AndAlso Not IsIPv4(gw)) _
            OrElse (ip6 <> "" AndAlso Not IsIPv6(ip6)) OrElse (gw6 <> "" AndAlso Not IsIPv6(gw6)) _
            OrElse lpNetParam.wPort = 0 OrElse lpNetParam.wHttpPort = 0 OrElse lpNetParam.byIPv6MaskLen > 128 Then
            Return Fail(SADP_PARAMETER_ERROR)
        End If
        SyncLock SimState.SyncRoot
            Dim dev As SimDevice = SimState.Devices.FirstOrDefault(Function(d) String.Equals(d.MAC, mac, StringComparison.OrdinalIgnoreCase))
            If dev Is Nothing Then Return Fail(SADP_DEVICE_NOT_FOUND)
            If sPassword <> dev.Password Then Return Fail(SADP_PASSWORD_ERROR)
            dev.IPv4Address = ip
            dev.SubnetMask = mask
            dev.Gateway = gw
            dev.IPv6Address = ip6
            dev.IPv6Gateway = gw6
            dev.IPv6PrefixLength = lpNetParam.byIPv6MaskLen
            dev.DhcpEnabled = (lpNetParam.byDhcpEnable = 1)
            dev.SdkPort = lpNetParam.wPort
            dev.HttpPort = lpNetParam.wHttpPort
            m_LastError = SADP_NOERROR
        End SyncLock
        SimState.WriteLog("SADP_ModifyDeviceNetParam " & mac & " -> " & ip & ":" & lpNetParam.wPort)
        Return 1
    End Function

    Private Shared Function IsIPv4(s As String) As Boolean
        Dim a As IPAddress = Nothing
        Return s.Split("."c).Length = 4 AndAlso IPAddress.TryParse(s, a) AndAlso a.AddressFamily = Sockets.AddressFamily.InterNetwork
    End Function

    Private Shared Function IsIPv6(s As String) As Boolean
        Dim a As IPAddress = Nothing
        Return IPAddress.TryParse(s, a) AndAlso a.AddressFamily = Sockets.AddressFamily.InterNetworkV6
    End Function

    Private Shared Function Fail(code As UInteger) As Integer
        SyncLock SimState.SyncRoot
            m_LastError = code
        End SyncLock
        Return 0
    End Function

    Public Shared Function SADP_GetLastError() As UInteger
        SyncLock SimState.SyncRoot
            Return m_LastError
        End SyncLock
    End Function

    Public Shared Function SADP_GetLastErrorMsg() As String
        Select Case SADP_GetLastError()
            Case SADP_NOERROR : Return "No error."
            Case SADP_NOT_START : Return "The device search is not started."
            Case SADP_PARAMETER_ERROR : Return "Invalid network parameters."
            Case SADP_DEVICE_NOT_FOUND : Return "No device with this MAC address."
            Case SADP_PASSWORD_ERROR : Return "Wrong admin password."
            Case Else : Return "Error " & SADP_GetLastError() & "."
        End Select
    End Function

End Class
