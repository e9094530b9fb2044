Imports System.Runtime.InteropServices

''' <summary>
''' Second tab of CtlDeviceConfig. A stored device fills it from its ONVIF network settings; a
''' logged-in device fills it from the SDK's network parameters of its first network interface, and
''' only that path can be applied.
''' </summary>
Public Class CtlDeviceNetwork

    ''' <summary>
    ''' Empties every box and sets the captions. Calling it before the stored-device
    ''' LoadDeviceNetwork keeps another device's values from showing where there is no ONVIF data.
    ''' </summary>
    Public Sub Init()
        CTxtIPAddress.Text = ""
        CTxtSubnetMask.Text = ""
        CTxtGateway.Text = ""
        CTxtDNS1.Text = ""
        CTxtDNS2.Text = ""
        ChkDHCP.Checked = False
        CTxtHostname.Text = ""
        CTxtMACAddress.Text = ""
        CTxtMTU.Text = ""
        CTxtDevicePort.Text = ""
        CTxtHttpPort.Text = ""
        SetLang()
    End Sub

    Private Sub SetLang()
        CTxtIPAddress.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtIPAddress").GetText
        CTxtSubnetMask.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtSubnetMask").GetText
        CTxtGateway.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtGateway").GetText
        CTxtDNS1.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtDNS1").GetText
        CTxtDNS2.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtDNS2").GetText
        ChkDHCP.Text = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("ChkDHCP").GetText
        CTxtHostname.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtHostname").GetText
        CTxtMACAddress.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtMACAddress").GetText
        CTxtMTU.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtMTU").GetText
        CTxtDevicePort.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtDevicePort").GetText
        CTxtHttpPort.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldevicenetwork").GetUnit("CTxtHttpPort").GetText
    End Sub

    ''' <summary>
    ''' Stored-device path: the port comes from the database record and everything else from the
    ''' device's ONVIF network data. DNS2 is not filled on this path.
    ''' </summary>
    Public Sub LoadDeviceNetwork(devInfo As ClsDBDevices.DBDeviceInfo)
        CTxtDevicePort.Text = devInfo.DevicePort
        ' Without ONVIF data the network boxes keep their previous values.
        If devInfo.ONVIF IsNot Nothing Then
            With devInfo.ONVIF.DeviceManagement
                CTxtHostname.Text = .HostnameInformation.Name
                CTxtDNS1.Text = .DNSInformation.DNSManual.IPv4Address
                CTxtGateway.Text = .NetworkGateway.IPv4Address
                CTxtIPAddress.Text = .NetworkInterfaces.IPv4.Address
                ' ONVIF gives the subnet as a prefix length, while the SDK path and the box hold
                ' dotted text, so it is converted here.
                CTxtSubnetMask.Text = PrefixLengthToMask(.NetworkInterfaces.IPv4.PrefixLength)
                ChkDHCP.Checked = .NetworkInterfaces.IPv4.DHCP
                CTxtMACAddress.Text = .NetworkInterfaces.Info.HwAddress
                CTxtMTU.Text = .NetworkInterfaces.Info.MTU
                ' Protocol keys are upper-cased names.
                If .NetworkProtocols.ContainsKey("HTTP") Then
                    CTxtHttpPort.Text = .NetworkProtocols("HTTP").Port
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Logged-in path: reads the SDK network parameters. Only interface 0 is shown; gateway, DNS,
    ''' HTTP port and DHCP are device-wide fields.
    ''' </summary>
    Public Sub LoadDeviceNetwork(loginID As Integer)
        Dim netCfg As ClsHCNetSDK.NET_DVR_NETCFG_V30
        If GetNetConfig(loginID, netCfg) Then
            With netCfg.struEtherNet(0)
                CTxtIPAddress.Text = .struDVRIP.sIpV4
                CTxtSubnetMask.Text = .struDVRIPMask.sIpV4
                CTxtMTU.Text = .wMTU
                CTxtDevicePort.Text = .wDVRPort
                ' Each MAC byte becomes two lower-case hex digits joined by colons, e.g. bytes 0,
                ' 26, 255 give "00:1a:ff".
                CTxtMACAddress.Text = String.Join(":", Array.ConvertAll(.byMACAddr, Function(b) b.ToString("x2")))
            End With
            CTxtGateway.Text = netCfg.struGatewayIpAddr.sIpV4
            CTxtDNS1.Text = netCfg.struDnsServer1IpAddr.sIpV4
            CTxtDNS2.Text = netCfg.struDnsServer2IpAddr.sIpV4
            CTxtHttpPort.Text = netCfg.wHttpPortNo
            ' Only the value 1 checks the box; any other value reads as DHCP off.
            ChkDHCP.Checked = (netCfg.byUseDhcp = 1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the device's network parameters again and writes them back with the edited values, so
    ''' the second interface and the fields this page does not show keep the device's values.
    ''' </summary>
    Public Sub ApplyDeviceNetwork(loginID As Integer)
        Dim netCfg As ClsHCNetSDK.NET_DVR_NETCFG_V30
        ' Nothing is written when the read fails, so a failed read never sends a half-empty
        ' structure to the device.
        If GetNetConfig(loginID, netCfg) Then
            netCfg.struEtherNet(0).struDVRIP.sIpV4 = CTxtIPAddress.Text.Trim
            netCfg.struEtherNet(0).struDVRIPMask.sIpV4 = CTxtSubnetMask.Text.Trim
            ' Val turns non-numeric text into 0. A value outside 0 to 65535 makes CUShort throw
            ' before SetDVRConfig is reached, so the device is left unchanged.
            netCfg.struEtherNet(0).wMTU = CUShort(Val(CTxtMTU.Text))
            netCfg.struEtherNet(0).wDVRPort = CUShort(Val(CTxtDevicePort.Text))
            netCfg.struGatewayIpAddr.sIpV4 = CTxtGateway.Text.Trim
            netCfg.struDnsServer1IpAddr.sIpV4 = CTxtDNS1.Text.Trim
            netCfg.struDnsServer2IpAddr.sIpV4 = CTxtDNS2.Text.Trim
            netCfg.wHttpPortNo = CUShort(Val(CTxtHttpPort.Text))
            netCfg.byUseDhcp = IIf(ChkDHCP.Checked, 1, 0)
            ' After a successful write the page is read back from the device, so the boxes show
            ' what it actually accepted.
            If CtlDeviceConfig.SetDVRConfig(loginID, ClsHCNetSDK.NET_DVR_SET_NETCFG_V30, netCfg) Then
                LoadDeviceNetwork(loginID)
            End If
        End If
    End Sub

    Private Function GetNetConfig(loginID As Integer, ByRef netCfg As ClsHCNetSDK.NET_DVR_NETCFG_V30) As Boolean
        ' dwSize must carry the marshalled size of the structure before it is passed to
        ' GetDVRConfig. ByRef lets the caller receive the filled structure.
        netCfg.dwSize = CUInt(Marshal.SizeOf(netCfg))
        Return CtlDeviceConfig.GetDVRConfig(loginID, ClsHCNetSDK.NET_DVR_GET_NETCFG_V30, netCfg)
    End Function

    ''' <summary>
    ''' 24 gives "255.255.255.0" and 0 gives "0.0.0.0".
    ''' </summary>
    Private Function PrefixLengthToMask(prefixLength As Integer) As String
        Dim mask As UInteger = 0
        ' The guard matters because a shift by 32 on a UInteger is masked to a shift by 0. Without
        ' it, prefix 0 would give 255.255.255.255. Min caps lengths above 32. For prefix 24:
        ' MaxValue << 8 = &HFFFFFF00.
        If prefixLength > 0 Then mask = UInteger.MaxValue << (32 - Math.Min(prefixLength, 32))
        ' Each octet is taken by shifting and masking the low 8 bits, so &HFFFFFF00 reads
        ' 255.255.255.0.
        Return ((mask >> 24) And &HFF) & "." & ((mask >> 16) And &HFF) & "." & ((mask >> 8) And &HFF) & "." & (mask And &HFF)
    End Function

End Class
