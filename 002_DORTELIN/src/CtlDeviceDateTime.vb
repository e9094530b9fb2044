' Shows a device's local clock, and for ONVIF devices its UTC clock, in two date-time controls.
' One overload copies values already held in the ONVIF device info; the other reads the clock from
' the HCNetSDK by login ID into TimeConfig.
Imports System.Runtime.InteropServices

Public Class CtlDeviceDateTime

    Public Sub LoadDeviceTime(devInfo As ClsDBDevices.DBDeviceInfo)
        ' Without ONVIF data, both controls keep their previous values.
        If devInfo.ONVIF IsNot Nothing Then
            CDtLocalDateTime.Value = devInfo.ONVIF.DeviceManagement.SystemDateAndTime.LocalDateTime
            CDUTCDateTime.Value = devInfo.ONVIF.DeviceManagement.SystemDateAndTime.UTCDateTime
        End If
    End Sub

    Public Sub LoadDeviceTime(loginID As Integer)
        Dim dwReturn As UInteger = 0
        Dim dwSize As Integer = Marshal.SizeOf(TimeConfig)
        Dim ptrSetup As IntPtr = Marshal.AllocHGlobal(dwSize)
        Dim TimeString As String = ""
        ' The current TimeConfig is copied into the unmanaged buffer, which the SDK call then
        ' overwrites with the device time.
        Marshal.StructureToPtr(TimeConfig, ptrSetup, False)
        ' On failure, the SDK's ANSI error text is shown and TimeConfig and the control are left
        ' unchanged.
        If Not ClsHCNetSDK.NET_DVR_GetDVRConfig(loginID, ClsHCNetSDK.NET_DVR_GET_TIMECFG, -1, ptrSetup, CUInt(dwSize), dwReturn) Then
            Dim iErr As Integer
            iErr = CInt(ClsHCNetSDK.NET_DVR_GetLastError())
            Dim errMsg As IntPtr
            errMsg = ClsHCNetSDK.NET_DVR_GetErrorMsg(iErr)
            MessageBox.Show(Marshal.PtrToStringAnsi(errMsg))
        Else
            TimeConfig = CType(Marshal.PtrToStructure(ptrSetup, GetType(ClsHCNetSDK.NET_DVR_TIME)), ClsHCNetSDK.NET_DVR_TIME)
            ' Fields are joined without zero padding as year-month-day hour:minute:second, then
            ' parsed with the current culture's rules.
            TimeString = Convert.ToString(TimeConfig.dwYear) + "-" + Convert.ToString(TimeConfig.dwMonth) + "-" _
        + Convert.ToString(TimeConfig.dwDay) + " " + Convert.ToString(TimeConfig.dwHour) + ":" _
        + Convert.ToString(TimeConfig.dwMinute) + ":" + Convert.ToString(TimeConfig.dwSecond)
            CDtLocalDateTime.Value = Convert.ToDateTime(TimeString)
        End If
        Marshal.FreeHGlobal(ptrSetup)
    End Sub

    ''' <summary>
    ''' Holds the last time structure read from the SDK and serves as the template marshalled before
    ''' each read.
    ''' </summary>
    Public Property TimeConfig As ClsHCNetSDK.NET_DVR_TIME

End Class
