' Stand-in for the device-parameter and network-parameter part of the vendor's network device SDK
' (HCNetSDK.dll, NET_DVR_GetDVRConfig / NET_DVR_SetDVRConfig with NET_DVR_GET/SET_DEVICECFG_V40 and
' NET_DVR_GET/SET_NETCFG_V30), answered from and written to the simulated device of the session
' (SimDevice.vb). Only the fields the program's device config tabs use are kept in the structures.
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Partial Public Class ClsHCNetSDK

#Region "Device and network config: constants"
    Public Const NET_DVR_GET_NETCFG_V30 As UInteger = 1000
    Public Const NET_DVR_SET_NETCFG_V30 As UInteger = 1001
    Public Const NET_DVR_GET_DEVICECFG_V40 As UInteger = 1100
    Public Const NET_DVR_SET_DEVICECFG_V40 As UInteger = 1101

    Public Const NAME_LEN As Integer = 32
    Public Const DEV_TYPE_NAME_LEN As Integer = 24
    Public Const MACADDR_LEN As Integer = 6
    Public Const MAX_ETHERNET As Integer = 2
#End Region

#Region "Device and network config: structures"
    ''' <summary>
    ''' Device parameters. Version dwSoftwareVersion: major &lt;&lt; 24 | minor &lt;&lt; 16 | revision;
    ''' dwSoftwareBuildDate: 0xYYYYMMDD.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Public Structure NET_DVR_DEVICECFG_V40
        Public dwSize As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=NAME_LEN)>
        Public sDVRName As String
        Public dwDVRID As UInteger
        Public dwRecycleRecord As UInteger
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=SERIALNO_LEN)>
        Public sSerialNumber As String
        Public dwSoftwareVersion As UInteger
        Public dwSoftwareBuildDate As UInteger
        Public dwHardwareVersion As UInteger
        Public byChanNum As Byte
        Public byStartChan As Byte
        Public byIPChanNum As Byte
        Public byRes1 As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=DEV_TYPE_NAME_LEN)>
        Public byDevTypeName As String
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
    Public Structure NET_DVR_IPADDR
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)>
        Public sIpV4 As String
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_ETHERNET_V30
        Public struDVRIP As NET_DVR_IPADDR
        Public struDVRIPMask As NET_DVR_IPADDR
        ''' <summary>
        ''' 1 = 10M half duplex ... 5 = auto.
        ''' </summary>
        Public dwNetInterface As UInteger
        Public wDVRPort As UShort
        Public wMTU As UShort
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=MACADDR_LEN)>
        Public byMACAddr As Byte()
        Public byEthernetPortNo As Byte
        Public byRes As Byte
    End Structure

    ''' <summary>
    ''' Network parameters; the simulated devices have one interface, struEtherNet(0).
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_NETCFG_V30
        Public dwSize As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=MAX_ETHERNET)>
        Public struEtherNet As NET_DVR_ETHERNET_V30()
        Public byUseDhcp As Byte
        Public struDnsServer1IpAddr As NET_DVR_IPADDR
        Public struDnsServer2IpAddr As NET_DVR_IPADDR
        Public wHttpPortNo As UShort
        Public struGatewayIpAddr As NET_DVR_IPADDR
    End Structure
#End Region


#Region "Device and network config: commands"
    ''' <summary>
    ''' Joined to NET_DVR_GetDVRConfig, under SimState.SyncRoot.
    ''' </summary>
    Private Shared Sub GetDVRConfigMore(dev As SimDevice, dwCommand As UInteger, lChannel As Integer, lpOutBuffer As IntPtr, dwOutBufferSize As UInteger, ByRef lpBytesReturned As UInteger, ByRef result As Integer)
        Select Case dwCommand
            Case NET_DVR_GET_DEVICECFG_V40
                Dim size As Integer = Marshal.SizeOf(GetType(NET_DVR_DEVICECFG_V40))
                If dwOutBufferSize < size Then
                    SimState.Fail(NET_DVR_NOENOUGH_BUF)
                    result = -1
                    Return
                End If
                ' In this stub byIPChanNum and dwHardwareVersion are left at 0 and lChannel is
                ' ignored, while the real SDK fills every field from the device's answer.
                Dim cfg As New NET_DVR_DEVICECFG_V40
                cfg.dwSize = CUInt(size)
                cfg.sDVRName = dev.Name
                cfg.dwDVRID = CUInt(dev.DeviceID)
                cfg.dwRecycleRecord = dev.RecycleRecord
                cfg.sSerialNumber = dev.SerialNumber
                ParseVersion(dev.FirmwareVersion, cfg.dwSoftwareVersion, cfg.dwSoftwareBuildDate)
                cfg.byChanNum = CByte(dev.ChannelCount)
                cfg.byStartChan = CByte(dev.StartChannel)
                cfg.byDevTypeName = dev.Model
                Marshal.StructureToPtr(cfg, lpOutBuffer, False)
                lpBytesReturned = CUInt(size)
                result = 1
            Case NET_DVR_GET_NETCFG_V30
                Dim size As Integer = Marshal.SizeOf(GetType(NET_DVR_NETCFG_V30))
                If dwOutBufferSize < size Then
                    SimState.Fail(NET_DVR_NOENOUGH_BUF)
                    result = -1
                    Return
                End If
                Dim cfg As New NET_DVR_NETCFG_V30
                cfg.dwSize = CUInt(size)
                ReDim cfg.struEtherNet(MAX_ETHERNET - 1)
                With cfg.struEtherNet(0)
                    .struDVRIP.sIpV4 = dev.IPv4Address
                    .struDVRIPMask.sIpV4 = dev.SubnetMask
                    ' This stub always reports interface type 5 (auto), while the real SDK returns
                    ' the interface setting the device holds.
                    .dwNetInterface = 5
                    .wDVRPort = CUShort(dev.SdkPort)
                    .wMTU = CUShort(dev.MTU)
                    .byMACAddr = MacBytes(dev.MAC)
                End With
                cfg.byUseDhcp = CByte(IIf(dev.DhcpEnabled, 1, 0))
                cfg.struDnsServer1IpAddr.sIpV4 = dev.Dns1
                cfg.struDnsServer2IpAddr.sIpV4 = dev.Dns2
                cfg.wHttpPortNo = CUShort(dev.HttpPort)
                cfg.struGatewayIpAddr.sIpV4 = dev.Gateway
                Marshal.StructureToPtr(cfg, lpOutBuffer, False)
                lpBytesReturned = CUInt(size)
                result = 1
        End Select
    End Sub

    ''' <summary>
    ''' Joined to NET_DVR_SetDVRConfig, under SimState.SyncRoot. Values a device would refuse
    ''' (an address that is not IPv4, port or MTU 0) fail with NET_DVR_PARAMETER_ERROR and change
    ''' nothing.
    ''' </summary>
    Private Shared Sub SetDVRConfigMore(dev As SimDevice, dwCommand As UInteger, lChannel As Integer, lpInBuffer As IntPtr, dwInBufferSize As UInteger, ByRef result As Integer)
        Select Case dwCommand
            Case NET_DVR_SET_DEVICECFG_V40
                If dwInBufferSize < Marshal.SizeOf(GetType(NET_DVR_DEVICECFG_V40)) Then
                    SimState.Fail(NET_DVR_PARAMETER_ERROR)
                    result = -1
                    Return
                End If
                Dim cfg As NET_DVR_DEVICECFG_V40 = CType(Marshal.PtrToStructure(lpInBuffer, GetType(NET_DVR_DEVICECFG_V40)), NET_DVR_DEVICECFG_V40)
                If String.IsNullOrEmpty(cfg.sDVRName) OrElse cfg.dwRecycleRecord > 1 Then
                    SimState.Fail(NET_DVR_PARAMETER_ERROR)
                    result = -1
                    Return
                End If
                dev.Name = cfg.sDVRName
                dev.DeviceID = CInt(cfg.dwDVRID)
                dev.RecycleRecord = cfg.dwRecycleRecord
                result = 1
            Case NET_DVR_SET_NETCFG_V30
                If dwInBufferSize < Marshal.SizeOf(GetType(NET_DVR_NETCFG_V30)) Then
                    SimState.Fail(NET_DVR_PARAMETER_ERROR)
                    result = -1
                    Return
                End If
                Dim cfg As NET_DVR_NETCFG_V30 = CType(Marshal.PtrToStructure(lpInBuffer, GetType(NET_DVR_NETCFG_V30)), NET_DVR_NETCFG_V30)
                ' Only the first interface's IP, mask, SDK port and MTU are validated and stored
                ' here; the second entry, the MAC and the port number are ignored, whereas the
                ' real call passes the whole structure to the device.
                Dim eth As NET_DVR_ETHERNET_V30 = cfg.struEtherNet(0)
                If Not IsIPv4(eth.struDVRIP.sIpV4, False) OrElse Not IsIPv4(eth.struDVRIPMask.sIpV4, False) _
                    OrElse Not IsIPv4(cfg.struGatewayIpAddr.sIpV4, True) OrElse Not IsIPv4(cfg.struDnsServer1IpAddr.sIpV4, True) _
                    OrElse Not IsIPv4(cfg.struDnsServer2IpAddr.sIpV4, True) _
                    OrElse eth.wDVRPort = 0 OrElse cfg.wHttpPortNo = 0 OrElse eth.wMTU = 0 Then
                    SimState.Fail(NET_DVR_PARAMETER_ERROR)
                    result = -1
                    Return
                End If
                dev.IPv4Address = eth.struDVRIP.sIpV4
                dev.SubnetMask = eth.struDVRIPMask.sIpV4
                dev.SdkPort = eth.wDVRPort
                dev.MTU = eth.wMTU
                dev.DhcpEnabled = (cfg.byUseDhcp = 1)
                dev.Dns1 = cfg.struDnsServer1IpAddr.sIpV4
                dev.Dns2 = cfg.struDnsServer2IpAddr.sIpV4
                dev.HttpPort = cfg.wHttpPortNo
                dev.Gateway = cfg.struGatewayIpAddr.sIpV4
                result = 1
        End Select
    End Sub

    ''' <summary>
    ''' "V1.4.2 build 230510" gives &amp;H1040002 and &amp;H7E7050A; text in another form gives 0 and 0.
    ''' </summary>
    Private Shared Sub ParseVersion(text As String, ByRef version As UInteger, ByRef buildDate As UInteger)
        Dim m As Match = Regex.Match(If(text, ""), "V(\d+)\.(\d+)(?:\.(\d+))?\s*build\s*(\d{2})(\d{2})(\d{2})", RegexOptions.IgnoreCase)
        If Not m.Success Then Return
        version = (CUInt(m.Groups(1).Value) << 24) Or (CUInt(m.Groups(2).Value) << 16) Or CUInt(If(m.Groups(3).Success, m.Groups(3).Value, "0"))
        buildDate = ((2000UI + CUInt(m.Groups(4).Value)) << 16) Or (CUInt(m.Groups(5).Value) << 8) Or CUInt(m.Groups(6).Value)
    End Sub

    ''' <summary>
    ''' "02-00-00-12-34-56" (or with ':') as 6 bytes.
    ''' </summary>
    Private Shared Function MacBytes(mac As String) As Byte()
        Dim b(MACADDR_LEN - 1) As Byte
        Dim parts As String() = Split(Replace(If(mac, ""), ":", "-"), "-")
        For i As Integer = 0 To Math.Min(MACADDR_LEN, parts.Length) - 1
            If parts(i) <> "" Then b(i) = Convert.ToByte(parts(i), 16)
        Next
        Return b
    End Function

    Private Shared Function IsIPv4(text As String, emptyAllowed As Boolean) As Boolean
        If String.IsNullOrEmpty(text) Then Return emptyAllowed
        Dim ip As IPAddress = Nothing
        Return IPAddress.TryParse(text, ip) AndAlso ip.AddressFamily = Sockets.AddressFamily.InterNetwork AndAlso text.Split("."c).Length = 4
    End Function
#End Region

End Class

''' <summary>
''' What a simulated device keeps beyond SimDevice.vb's settings for the device parameters.
''' </summary>
Partial Friend Class SimDevice
    ''' <summary>
    ''' 1 = overwrite the oldest recordings when the disk is full.
    ''' </summary>
    Public RecycleRecord As UInteger = 1
End Class
