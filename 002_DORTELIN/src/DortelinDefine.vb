''' <summary>
''' Value types and an enum laid out for marshalling to and from native device SDK calls. Field
''' order and the fixed sizes on the arrays and strings set the native layout, so fields must not be
''' reordered or resized.
''' </summary>
Public Structure H264_DVR_CLIENTINFO
    Public nChannel As Integer
    Public nStream As Integer
    Public nMode As Integer
    Public nComType As Integer
    Public hWnd As IntPtr
End Structure

''' <summary>
''' Size:=4 and SizeConst:=4 pin the struct to exactly four bytes, one per octet, so the array must
''' hold exactly four elements when it is marshalled.
''' </summary>
<Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Size:=4)>
Public Structure CONFIG_IPAddress
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
    Public c As Byte()
End Structure

Public Enum DEFAULT_OSD_TXT_FONT
    OSD_TXT_FONT_ARIAL = 1
    OSD_TXT_FONT_SERIF
    OSD_TXT_FONT_SANS
    OSD_TXT_FONT_SIMSUN = 101
    OSD_TXT_FONT_SIMHEI
End Enum

Public Structure CHANNEL_INFO
    <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=64)>
    Public ChannelName As String
    Public ChannelID As Integer
    Public ChannelNo As Integer
    Public UserRight As Integer
    Public PreViewChannel As Integer
    Public StreamType As Integer
    Public DeviceInfo As DEVICE_INFO
    Public CombinCodeMode As Integer
    Public TreeItem As Integer
    Public Flag As Integer
    Public ChannelIndex As Integer
End Structure

Public Structure DSTPoint
    Public iYear As Integer
    Public iMonth As Integer
    Public iWeek As Integer
    Public iWeekDay As Integer
    Public Hour As Integer
    Public Minute As Integer
End Structure
