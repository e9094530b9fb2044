''' <summary>
''' A user control that shows one device's network settings in captioned text boxes and sends edited
''' settings back through ClsSADP. LoadDeviceInfo fills the boxes and reveals the info panel.
''' btnModify_Click reads the boxes back and packs each address into a fixed-size ASCII byte array
''' inside a SADP_DEV_NET_PARAM. It then calls SADP_ModifyDeviceNetParam with the trimmed MAC and
''' admin password. The host learns the outcome through DeviceModifiedEvent and learns of a cancel
''' through CancelClickEvent, while SetLang fills captions from the G_LangWK tree.
''' </summary>
Public Class ctlSADPDeviceInfo

    Public Event CancelClickEvent()
    ''' <summary>
    ''' Raised after each modify call with its success flag, but not when the port text fails to
    ''' parse, because that path returns earlier.
    ''' </summary>
    Public Event DeviceModifiedEvent(ByVal macAddress As String, ByVal devNetParam As ClsSADP.SADP_DEV_NET_PARAM, ByVal modifiedSuccess As Boolean)

    '加载设备信息
    Public Sub LoadDeviceInfo(mac As String, softwareVersion As String, serialNumber As String, ip As String, port As String, subnetMask As String, gateway As String, ipv6 As String, ipv6Gateway As String, ipv6SubnetPrefixLen As String, httpPort As String)

        CTxtMACAddress.Text = mac
        CTxtSoftwareVersion.Text = softwareVersion
        CTxtSerialNumber.Text = serialNumber
        CTxtIP.Text = ip
        CTxtPort.Text = port
        CTxtSubnetMask.Text = subnetMask
        CTxtGateway.Text = gateway
        CTxtIPv6.Text = ipv6
        CTxtGatewayIPv6.Text = ipv6Gateway
        CTxtIPv6SubnetPrefixLength.Text = ipv6SubnetPrefixLen
        CTxtHttpPort.Text = httpPort

        ' The panel is shown once every field holds the new values; the admin password box is not
        ' reset here, so it keeps whatever was typed before.
        plDeviceInfo.Visible = True
    End Sub

    '修改设备网络
    Private Sub btnModify_Click(sender As Object, e As EventArgs) Handles btnModify.Click
        Dim devNetParam As ClsSADP.SADP_DEV_NET_PARAM

        devNetParam = New ClsSADP.SADP_DEV_NET_PARAM()

        Dim macAddress As String = Trim(CTxtMACAddress.Text)
        Dim adminPWD As String = Trim(CTxtAdminPWD.Text)

        '设置设备的参数
        Dim enc As System.Text.Encoding = System.Text.Encoding.ASCII

        Dim arr As Byte()
        ' ReDim gives 16 zeroed bytes (indices 0 to 15), so any bytes the text does not fill stay
        ' zero.
        ReDim arr(15)

        enc.GetBytes(Trim(CTxtIP.Text)).CopyTo(arr, 0)
        devNetParam.szIPv4Address = arr

        Dim portValue As UShort
        ' The port is checked before anything else is sent, and must be a whole number from 0 to
        ' 65535; on failure no event is raised.
        If Not UShort.TryParse(Trim(CTxtPort.Text), portValue) Then
            MsgBox("Invalid port.", MsgBoxStyle.Information, G_MSG_TITLE)
            Return
        End If
        devNetParam.wPort = portValue

        ' ReDim without Preserve makes a new array, so the array already assigned to szIPv4Address
        ' is not overwritten by the next field.
        ReDim arr(15)
        For i As Integer = 0 To 15
            arr(i) = 0
        Next
        enc.GetBytes(Trim(CTxtSubnetMask.Text)).CopyTo(arr, 0)
        devNetParam.szIPv4SubNetMask = arr

        ReDim arr(15)
        For i As Integer = 0 To 15
            arr(i) = 0
        Next
        enc.GetBytes(Trim(CTxtGateway.Text)).CopyTo(arr, 0)
        devNetParam.szIPv4Gateway = arr

        ' The IPv6 fields use 128-byte buffers, so longer text overflows them in the same way as
        ' the IPv4 fields.
        ReDim arr(127)
        For i As Integer = 0 To 127
            arr(i) = 0
        Next
        enc.GetBytes(Trim(CTxtIPv6.Text)).CopyTo(arr, 0)
        devNetParam.szIPv6Address = arr

        ReDim arr(127)
        For i As Integer = 0 To 127
            arr(i) = 0
        Next
        enc.GetBytes(Trim(CTxtGatewayIPv6.Text)).CopyTo(arr, 0)
        devNetParam.szIPv6Gateway = arr

        ' The text is converted implicitly to the field's type, so text that cannot convert throws
        ' here rather than showing a message like the port does.
        devNetParam.byIPv6MaskLen = CTxtIPv6SubnetPrefixLength.Text

        devNetParam.wHttpPort = CTxtHttpPort.Text
        ' IIf evaluates both branches and returns Object, so 1 or 0 is converted to the field's
        ' type.
        devNetParam.byDhcpEnable = IIf(chkEnableDHCP.Checked, 1, 0)

        devNetParam.dwSDKOverTLSPort = 0

        ' The 122-byte reserved block is sent as all zeros.
        ReDim arr(121)
        For i As Integer = 0 To 121
            arr(i) = 0
        Next
        devNetParam.byRes = arr

        ' Only a return value of 1 counts as success; the same filled devNetParam goes to the
        ' handler in both branches, so it can apply the new values.
        If ClsSADP.SADP_ModifyDeviceNetParam(macAddress, adminPWD, devNetParam) = 1 Then
            RaiseEvent DeviceModifiedEvent(macAddress, devNetParam, True)
        Else
            ' The error text is read right after the failed call, before the event handler runs
            ' any further library calls.
            MsgBox(ClsSADP.SADP_GetLastErrorMsg(), MsgBoxStyle.Information, G_MSG_TITLE)
            RaiseEvent DeviceModifiedEvent(macAddress, devNetParam, False)
            Return
        End If

    End Sub

    '取消
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel only raises the event; the host decides what to hide or reset.
        RaiseEvent CancelClickEvent()
    End Sub

    '复制mac地址
    Private Sub btnMACAddressCopy_Click(sender As Object, e As EventArgs) Handles btnMACAddressCopy.Click
        ' The text is copied untrimmed, and WinForms rejects an empty string here with an
        ' exception.
        Clipboard.SetText(CTxtMACAddress.Text)
    End Sub

    '复制软件版本
    Private Sub btnSoftwareVersionCopy_Click(sender As Object, e As EventArgs) Handles btnSoftwareVersionCopy.Click
        Clipboard.SetText(CTxtSoftwareVersion.Text)
    End Sub

    Private Sub btnSerialNumberCopy_Click(sender As Object, e As EventArgs) Handles btnSerialNumberCopy.Click
        Clipboard.SetText(CTxtSerialNumber.Text)
    End Sub

    Public Sub SetLang()
        ' Each caption is looked up by a key path that mirrors the control nesting, so a renamed
        ' or moved control needs its path changed to match the language data.
        grpNetworkInfo.Text = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getText

        grpIPv4.Text = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv4").getText
        CTxtIP.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv4").getUnit("ctxtIP").getText
        CTxtSubnetMask.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv4").getUnit("ctxtSubnetMask").getText
        CTxtGateway.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv4").getUnit("ctxtGateway").getText

        grpIPv6.Text = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv6").getText
        CTxtIPv6.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv6").getUnit("ctxtIPv6").getText
        CTxtIPv6SubnetPrefixLength.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv6").getUnit("ctxtIPv6SubnetPrefixLength").getText
        CTxtGatewayIPv6.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("grpIPv6").getUnit("ctxtGatewayIPv6").getText

        CTxtAdmin.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("ctxtAdmin").getText
        CTxtAdminPWD.CaptionL = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("grpNetworkInfo").getUnit("ctxtAdminPWD").getText


        btnModify.Text = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("btnModify").getText
        btnCancel.Text = G_LangWK.getUnit("controls").getUnit("ctlSADPDeviceInfo").getUnit("btnCancel").getText
    End Sub

End Class
