Imports System.Runtime.InteropServices
''' <summary>
''' Holds one device's connection and login details together with SDK structures kept for it.
''' </summary>
Public Class DEVICE_INFO
    Public nListNum As Integer
    Public LoginID As Integer
    Public DeviceID As Integer
    ''' <summary>
    ''' When marshaled, ByValTStr fields become fixed inline character arrays of SizeConst including
    ''' the terminator, so longer strings are cut. For example, UserName keeps at most 7 characters.
    ''' </summary>
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=60)> Public DeviceName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=15)> Public DeviceIP As String
    Public DevicePort As Integer
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=8)> Public UserName As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=8)> Public Password As String
    Public TotalChannel As Integer
    Public NetComm As SDK_CONFIG_NET_COMMON_V2
    Public NetDeviceInfo As H264_DVR_DEVICEINFO
    Public SerialID As Byte
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)> Public ServerIP As String
    Public ServerPort As Integer
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public SerialNumber As String
    Public PointID As Integer
End Class
