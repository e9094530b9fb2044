' Stand-in for a second vendor's network device SDK (NetSdk.dll and its .NET wrapper class ClsXMSDK)
' with its top-level types. No device of that kind exists here: the SDK starts, and every login fails
' with its "no such device" code, so every call on a login id fails too.
Imports System.Runtime.InteropServices

Public Enum SocketStyle
    TCPSOCKET = 0
    UDPSOCKET
    MULTICASTSOCKET
    RTPSOCKET
    RTSPSOCKET
End Enum

<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
Public Structure H264_DVR_DEVICEINFO
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
    Public sSoftWareVersion As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
    Public sHardWareVersion As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
    Public sEncryptVersion As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
    Public sSerialNumber As String
    Public byChanNum As Integer
    Public iVideoOutChannel As Integer
    Public byAlarmInPortNum As Integer
    Public byAlarmOutPortNum As Integer
    Public iTalkInChannel As Integer
    Public iTalkOutChannel As Integer
    Public iExtraChannel As Integer
    Public iAudioInChannel As Integer
    Public iCombineSwitch As Integer
    Public iDigChannel As Integer
    Public uiDeviceRunTime As UInteger
    Public deviceTye As Integer
End Structure

<StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
Public Structure SDK_CONFIG_NET_COMMON_V2
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
    Public HostName As String
    Public HostIP As UInteger
    Public Submask As UInteger
    Public Gateway As UInteger
    Public HttpPort As Integer
    Public TCPPort As Integer
    Public SSLPort As Integer
    Public UDPPort As Integer
    Public MaxConn As Integer
    Public MonMode As Integer
    Public MaxBps As Integer
    Public TransferPlan As Integer
    Public bUseHSDownLoad As Byte
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)>
    Public sMac As String
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=64)>
    Public sSn As String
    Public DeviceType As Integer
End Structure

<StructLayout(LayoutKind.Sequential)>
Public Structure SDK_NetAlarmInfo
    Public iEvent As Integer
    Public iState As Integer
End Structure

<StructLayout(LayoutKind.Sequential)>
Public Structure SDK_NetKeyBoardData
    Public Value As Integer
    Public State As Integer
End Structure

<StructLayout(LayoutKind.Sequential)>
Public Structure SDK_TIMESECTION
    Public enable As Integer
    Public startHour As Integer
    Public startMinute As Integer
    Public startSecond As Integer
    Public endHour As Integer
    Public endMinute As Integer
    Public endSecond As Integer
End Structure

<StructLayout(LayoutKind.Sequential)>
Public Structure SDK_VIDEOCOLOR_PARAM
    Public nBrightness As Integer
    Public nContrast As Integer
    Public nSaturation As Integer
    Public nHue As Integer
    Public mGain As Integer
    Public mWhitebalance As Integer
    Public nAcutance As Integer
End Structure

<StructLayout(LayoutKind.Sequential)>
Public Structure SDK_VIDEOCOLOR
    Public tsTimeSection As SDK_TIMESECTION
    Public dstColor As SDK_VIDEOCOLOR_PARAM
    Public iEnable As Integer
End Structure

''' <summary>
''' Colour settings of a channel for two time sections (a class, so that New gives the sections).
''' </summary>
<StructLayout(LayoutKind.Sequential)>
Public Class SDK_CONFIG_MonitorCOLOR
    Public Const N_COLOR_SECTION As Integer = 2
    <MarshalAs(UnmanagedType.ByValArray, SizeConst:=N_COLOR_SECTION)>
    Public dstMonitorColor As SDK_VIDEOCOLOR() = New SDK_VIDEOCOLOR(N_COLOR_SECTION - 1) {}
End Class

Partial Public Class ClsXMSDK

    Public Const H264_DVR_NOERROR As Integer = 0
    Public Const H264_DVR_NOINIT As Integer = -10002
    Public Const H264_DVR_ILLEGAL_PARAM As Integer = -10003
    Public Const H264_DVR_INVALID_HANDLE As Integer = -10004
    Public Const H264_DVR_NOT_EXIST_DEVICE As Integer = -11307

    Public Delegate Sub fDisConnect(lLoginID As Integer, pchDVRIP As String, nDVRPort As Integer, dwUser As IntPtr)
    Public Delegate Function fMessCallBack(lLoginID As Integer, pBuf As String, dwBufLen As UInteger, dwUser As IntPtr) As Boolean

    Private Shared ReadOnly m_Lock As New Object
    Private Shared m_Initialized As Boolean
    Private Shared m_LastError As Integer
    Private Shared m_DisConnect As fDisConnect
    Private Shared m_MessCallBack As fMessCallBack
    Private Shared m_WaitTime As Integer = 5000
    Private Shared m_TryTimes As Integer = 3

    Private Shared Function SetError(code As Integer) As Integer
        SyncLock m_Lock
            m_LastError = code
        End SyncLock
        Return code
    End Function

    ''' <summary>
    ''' dwUser is ignored here and never stored, while the SDK hands it back to the disconnect
    ''' callback.
    ''' </summary>
    Public Shared Function H264_DVR_Init(cbDisConnect As fDisConnect, dwUser As IntPtr) As Integer
        SyncLock m_Lock
            m_Initialized = True
            ' The stored disconnect and message callbacks are never called in this stub, because
            ' no login ever succeeds, whereas the SDK calls them when a logged-in device
            ' disconnects or sends a message.
            m_DisConnect = cbDisConnect
            m_LastError = H264_DVR_NOERROR
        End SyncLock
        Return 1
    End Function

    ''' <summary>
    ''' lUser is ignored here, while the SDK passes it back to the message callback.
    ''' </summary>
    Public Shared Function H264_DVR_SetDVRMessCallBack(cbAlarmcallback As fMessCallBack, lUser As IntPtr) As Boolean
        SyncLock m_Lock
            m_MessCallBack = cbAlarmcallback
        End SyncLock
        Return True
    End Function

    Public Shared Function H264_DVR_SetConnectTime(nWaitTime As Integer, nTryTimes As Integer) As Boolean
        If nWaitTime <= 0 OrElse nTryTimes <= 0 Then
            SetError(H264_DVR_ILLEGAL_PARAM)
            Return False
        End If
        ' The wait time and try count are kept but never used, since H264_DVR_Login fails at once
        ' without a connection attempt, while in the SDK they set the login timeout and retries.
        SyncLock m_Lock
            m_WaitTime = nWaitTime
            m_TryTimes = nTryTimes
        End SyncLock
        Return True
    End Function

    ''' <summary>
    ''' No device of this SDK exists: returns 0 with error (and nError) H264_DVR_NOT_EXIST_DEVICE.
    ''' </summary>
    Public Shared Function H264_DVR_Login(sDVRIP As String, wDVRPort As UShort, sUserName As String, sPassword As String, ByRef lpDeviceInfo As H264_DVR_DEVICEINFO, ByRef nError As Integer, socketType As SocketStyle) As Integer
        nError = SetError(H264_DVR_NOT_EXIST_DEVICE)
        Return 0
    End Function

    Public Shared Function H264_DVR_Logout(lLoginID As Integer) As Integer
        SetError(H264_DVR_INVALID_HANDLE)
        Return 0
    End Function

    Public Shared Function H264_DVR_GetLastError() As Integer
        SyncLock m_Lock
            Return m_LastError
        End SyncLock
    End Function

    Public Shared Function H264_DVR_SetupAlarmChan(lLoginID As Integer) As Boolean
        SetError(H264_DVR_INVALID_HANDLE)
        Return False
    End Function

    Public Shared Function H264_DVR_SendNetAlarmMsg(lLoginID As Integer, ByRef pAlarmInfo As SDK_NetAlarmInfo) As Boolean
        SetError(H264_DVR_INVALID_HANDLE)
        Return False
    End Function

    Public Shared Function H264_DVR_StartLocalVoiceCom(lLoginID As Integer) As Integer
        SetError(H264_DVR_INVALID_HANDLE)
        Return 0
    End Function

    Public Shared Function H264_DVR_StopVoiceCom(lVoiceHandle As Integer) As Boolean
        SetError(H264_DVR_INVALID_HANDLE)
        Return False
    End Function

End Class
