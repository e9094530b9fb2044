Imports System.Runtime.InteropServices

''' <summary>
''' First tab of CtlDeviceConfig. A stored device fills it from its ONVIF identity; a logged-in
''' device fills it from the SDK's device parameters, and only that path can be applied.
''' </summary>
Public Class CtlDeviceInfo

    Public Sub Init()
        CTxtDeviceName.Text = ""
        CTxtDeviceNo.Text = ""
        CTxtManufacturer.Text = ""
        CTxtModel.Text = ""
        CTxtSerialNumber.Text = ""
        CTxtFirmwareVersion.Text = ""
        CTxtHardwareVersion.Text = ""
        CTxtChannelNum.Text = ""
        ChkRecycleRecord.Checked = False
        SetLang()
    End Sub

    Private Sub SetLang()
        CTxtDeviceName.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtDeviceName").GetText
        CTxtDeviceNo.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtDeviceNo").GetText
        CTxtManufacturer.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtManufacturer").GetText
        CTxtModel.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtModel").GetText
        CTxtSerialNumber.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtSerialNumber").GetText
        CTxtFirmwareVersion.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtFirmwareVersion").GetText
        CTxtHardwareVersion.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtHardwareVersion").GetText
        CTxtChannelNum.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("CTxtChannelNum").GetText
        ChkRecycleRecord.Text = G_LangWK.GetUnit("controls").GetUnit("ctldeviceinfo").GetUnit("ChkRecycleRecord").GetText
    End Sub

    Public Sub LoadDeviceInfo(devInfo As ClsDBDevices.DBDeviceInfo)
        CTxtDeviceName.Text = devInfo.DeviceName
        CTxtChannelNum.Text = devInfo.TotalChannel
        ' Without ONVIF data the identity boxes keep their previous values.
        If devInfo.ONVIF IsNot Nothing Then
            With devInfo.ONVIF.DeviceManagement.DeviceInformation
                CTxtManufacturer.Text = .Manufacturer
                CTxtModel.Text = .Model
                CTxtSerialNumber.Text = .SerialNumber
                CTxtFirmwareVersion.Text = .FirmwareVersion
                CTxtHardwareVersion.Text = .HardwareId
            End With
        End If
    End Sub

    Public Sub LoadDeviceConfig(loginID As Integer)
        Dim devCfg As ClsHCNetSDK.NET_DVR_DEVICECFG_V40
        If GetDeviceConfig(loginID, devCfg) Then
            CTxtDeviceName.Text = devCfg.sDVRName
            CTxtDeviceNo.Text = devCfg.dwDVRID
            CTxtModel.Text = devCfg.byDevTypeName
            CTxtSerialNumber.Text = devCfg.sSerialNumber
            ' V<major>.<minor>.<revision> build <yyMMdd>: version &H5050003 with build date
            ' &H7E80C0F (0xYYYYMMDD) reads "V5.5.3 build 241215".
            CTxtFirmwareVersion.Text = "V" & ((devCfg.dwSoftwareVersion >> 24) And &HFF) & "." & _
                ((devCfg.dwSoftwareVersion >> 16) And &HFF) & "." & (devCfg.dwSoftwareVersion And &HFFFF) & _
                " build " & Format(((devCfg.dwSoftwareBuildDate >> 16) And &HFFFF) Mod 100, "00") & _
                Format((devCfg.dwSoftwareBuildDate >> 8) And &HFF, "00") & Format(devCfg.dwSoftwareBuildDate And &HFF, "00")
            CTxtHardwareVersion.Text = "0x" & Hex(devCfg.dwHardwareVersion)
            CTxtChannelNum.Text = CInt(devCfg.byChanNum) + CInt(devCfg.byIPChanNum)
            ChkRecycleRecord.Checked = (devCfg.dwRecycleRecord = 1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the device's parameters again and writes them back with the edited name, number and
    ''' recycle flag, so the fields this page does not show keep the device's values.
    ''' </summary>
    Public Sub ApplyDeviceInfo(loginID As Integer)
        Dim devCfg As ClsHCNetSDK.NET_DVR_DEVICECFG_V40
        If GetDeviceConfig(loginID, devCfg) Then
            devCfg.sDVRName = CTxtDeviceName.Text.Trim
            devCfg.dwDVRID = CUInt(Val(CTxtDeviceNo.Text))
            devCfg.dwRecycleRecord = IIf(ChkRecycleRecord.Checked, 1, 0)
            If CtlDeviceConfig.SetDVRConfig(loginID, ClsHCNetSDK.NET_DVR_SET_DEVICECFG_V40, devCfg) Then
                LoadDeviceConfig(loginID)
            End If
        End If
    End Sub

    Private Function GetDeviceConfig(loginID As Integer, ByRef devCfg As ClsHCNetSDK.NET_DVR_DEVICECFG_V40) As Boolean
        devCfg.dwSize = CUInt(Marshal.SizeOf(devCfg))
        Return CtlDeviceConfig.GetDVRConfig(loginID, ClsHCNetSDK.NET_DVR_GET_DEVICECFG_V40, devCfg)
    End Function

End Class
