' Stand-in for the live-view part of the vendor's network device SDK (HCNetSDK.dll): real play into a
' window (the simulated device's moving synthetic picture) with its stream callbacks, draw callback,
' colour per live view, saving the stream to a file, capture to a picture file, sound and voice talk.
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class ClsHCNetSDK

    ' Stream data types of REALDATACALLBACK
    Public Const NET_DVR_SYSHEAD As UInteger = 1
    Public Const NET_DVR_STREAMDATA As UInteger = 2
    Public Const NET_DVR_AUDIOSTREAMDATA As UInteger = 3

    Public Delegate Sub REALDATACALLBACK(lRealHandle As Integer, dwDataType As UInteger, pBuffer As IntPtr, dwBufSize As UInteger, pUser As IntPtr)
    Public Delegate Sub DRAWFUN(lRealHandle As Integer, hDc As IntPtr, dwUser As UInteger)
    Public Delegate Sub VOICEDATACALLBACKV30(lVoiceComHandle As Integer, pRecvDataBuffer As IntPtr, dwBufSize As UInteger, byAudioFlag As Byte, pUser As IntPtr)

    <StructLayout(LayoutKind.Sequential)>
    Public Structure NET_DVR_PREVIEWINFO
        Public lChannel As Integer
        Public dwStreamType As UInteger
        Public dwLinkMode As UInteger
        Public hPlayWnd As IntPtr
        <MarshalAs(UnmanagedType.Bool)>
        Public bBlocked As Boolean
        <MarshalAs(UnmanagedType.Bool)>
        Public bPassbackRecord As Boolean
        Public byPreviewMode As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)>
        Public byStreamID As Byte()
        Public byProtoType As Byte
        Public byRes1 As Byte
        Public byVideoCodingType As Byte
        Public dwDisplayBufNum As UInteger
        Public byNPQMode As Byte
        Public byRecvMetaData As Byte
        Public byDataType As Byte
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=213)>
        Public byRes As Byte()
    End Structure

    ''' <summary>
    ''' One live view (lRealHandle). Fields are used under SimState.SyncRoot.
    ''' </summary>
    Friend Class SimRealPlay
        Public Handle As Integer
        Public Session As SimSession
        Public Device As SimDevice
        Public Channel As Integer
        Public StreamType As Integer
        Public Header As SimStreamHeader
        Public Colour As Integer()
        Public DataCallBack As REALDATACALLBACK
        Public User As IntPtr
        Public DrawFun As DRAWFUN
        Public DrawUser As UInteger
        Public Painter As SimPicture.WindowPainter
        Public Timer As Threading.Timer
        Public Started As DateTime
        Public FrameCount As Integer
        Public LastFrame As SimFrame
        Public Recorder As SimRecorder
        Public HeaderSent As Boolean
        Public Stopped As Boolean
        Public InTick As Integer

        ''' <summary>
        ''' The frame the device sends now (call under SimState.SyncRoot).
        ''' </summary>
        Public Function NextFrame() As SimFrame
            Dim f As New SimFrame
            f.Number = FrameCount
            f.TimeMs = CInt((DateTime.Now - Started).TotalMilliseconds)
            f.ClockTicks = Device.Clock.Ticks
            f.Position = Device.Position()
            f.Colour = DirectCast(Colour.Clone(), Integer())
            FrameCount += 1
            LastFrame = f
            Return f
        End Function
    End Class

    Private Shared ReadOnly m_Plays As New Dictionary(Of Integer, SimRealPlay)
    Private Shared m_NextPlayHandle As Integer = 0
    Private Shared m_SoundHandle As Integer = -1

    ''' <summary>
    ''' The live view of a handle, or Nothing with LastError set (call under SimState.SyncRoot).
    ''' </summary>
    Friend Shared Function Play(lRealHandle As Integer) As SimRealPlay
        SyncLock SimState.SyncRoot
            If Not SimState.Initialized Then
                SimState.LastError = NET_DVR_NOINIT
                Return Nothing
            End If
            Dim p As SimRealPlay = Nothing
            If m_Plays.TryGetValue(lRealHandle, p) Then Return p
            SimState.LastError = NET_DVR_PARAMETER_ERROR
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' Starts a live view of lpPreviewInfo.lChannel: draws the device's picture into hPlayWnd (if not
    ''' 0) ten times a second and hands the stream (header, then frames) to fRealDataCallBack_V30 if
    ''' one is given. Returns the live-view handle, or -1.
    ''' </summary>
    Public Shared Function NET_DVR_RealPlay_V40(iUserID As Integer, ByRef lpPreviewInfo As NET_DVR_PREVIEWINFO, fRealDataCallBack_V30 As REALDATACALLBACK, pUser As IntPtr) As Integer
        ' The preview fields other than lChannel, dwStreamType and hPlayWnd are ignored here,
        ' including dwLinkMode, bBlocked and byProtoType. The real SDK uses them to choose the
        ' transport and whether stream fetching blocks.
        Dim p As New SimRealPlay
        SyncLock SimState.SyncRoot
            Dim s As SimSession = SimState.Session(iUserID)
            If s Is Nothing Then Return -1
            If Not s.Device.ValidChannel(lpPreviewInfo.lChannel) Then
                SimState.LastError = NET_DVR_CHANNEL_ERROR
                Return -1
            End If
            If lpPreviewInfo.dwStreamType > 2 Then
                SimState.LastError = NET_DVR_PARAMETER_ERROR
                Return -1
            End If
            p.Handle = m_NextPlayHandle
            m_NextPlayHandle += 1
            p.Session = s
            p.Device = s.Device
            p.Channel = lpPreviewInfo.lChannel
            p.StreamType = CInt(lpPreviewInfo.dwStreamType)
            Dim div As Integer = If(p.StreamType = 0, 1, 2)
            p.Header = New SimStreamHeader With {.DeviceName = s.Device.Name, .Channel = p.Channel, .Width = s.Device.Width \ div,
                                                 .Height = s.Device.Height \ div, .Fps = 10, .StartTicks = s.Device.Clock.Ticks}
            p.Colour = DirectCast(s.Device.DefaultColour.Clone(), Integer())
            p.DataCallBack = fRealDataCallBack_V30
            p.User = pUser
            p.Painter = New SimPicture.WindowPainter(lpPreviewInfo.hPlayWnd)
            p.Started = DateTime.Now
            p.NextFrame()
            m_Plays.Add(p.Handle, p)
            Dim play As SimRealPlay = p
            p.Timer = New Threading.Timer(Sub(state) RealPlayTick(play), Nothing, 0, 1000 \ p.Header.Fps)
            SimState.LastError = NET_DVR_NOERROR
        End SyncLock
        SimState.WriteLog("NET_DVR_RealPlay_V40 lUserID=" & iUserID & " channel=" & p.Channel & " lRealHandle=" & p.Handle)
        Return p.Handle
    End Function

    Private Shared Sub RealPlayTick(p As SimRealPlay)
        If Interlocked.Exchange(p.InTick, 1) = 1 Then Return
        Try
            Dim f As SimFrame
            Dim sendHeader As Boolean
            Dim cb As REALDATACALLBACK
            Dim draw As DRAWFUN
            SyncLock SimState.SyncRoot
                If p.Stopped Then Return
                f = p.NextFrame()
                If p.Recorder IsNot Nothing Then p.Recorder.Write(f)
                cb = p.DataCallBack
                sendHeader = Not p.HeaderSent
                p.HeaderSent = True
                draw = p.DrawFun
            End SyncLock
            If cb IsNot Nothing Then
                ' The callback gets this stub's own SimStreamHeader and SimFrame bytes, made up on
                ' a timer. The real SDK passes the device's encoded stream instead.
                If sendHeader Then SendBlock(cb, p, NET_DVR_SYSHEAD, p.Header.ToBytes())
                SendBlock(cb, p, NET_DVR_STREAMDATA, f.ToBytes())
            End If
            p.Painter.Paint(p.Header, f, draw, p.Handle, p.DrawUser)
        Catch ex As Exception
            SimState.WriteLog("RealPlay " & p.Handle & ": " & ex.Message)
        Finally
            Interlocked.Exchange(p.InTick, 0)
        End Try
    End Sub

    Private Shared Sub SendBlock(cb As REALDATACALLBACK, p As SimRealPlay, dataType As UInteger, data As Byte())
        Dim buf As IntPtr = Marshal.AllocHGlobal(data.Length)
        Try
            Marshal.Copy(data, 0, buf, data.Length)
            cb(p.Handle, dataType, buf, CUInt(data.Length), p.User)
        Finally
            Marshal.FreeHGlobal(buf)
        End Try
    End Sub

    Public Shared Function NET_DVR_StopRealPlay(iRealHandle As Integer) As Boolean
        Dim p As SimRealPlay
        SyncLock SimState.SyncRoot
            p = Play(iRealHandle)
            If p Is Nothing Then Return False
            StopPlay(p)
            SimState.LastError = NET_DVR_NOERROR
        End SyncLock
        SimState.WriteLog("NET_DVR_StopRealPlay lRealHandle=" & iRealHandle)
        Return True
    End Function

    ''' <summary>
    ''' Ends a live view (under SimState.SyncRoot): timer, recording, sound, window picture.
    ''' </summary>
    Private Shared Sub StopPlay(p As SimRealPlay)
        p.Stopped = True
        p.Timer.Dispose()
        If p.Recorder IsNot Nothing Then
            p.Recorder.Close()
            p.Recorder = Nothing
        End If
        If m_SoundHandle = p.Handle Then m_SoundHandle = -1
        m_Plays.Remove(p.Handle)
        p.Painter.Clear()
    End Sub

    ''' <summary>
    ''' Ends the live views and voice talks of a session.
    ''' </summary>
    Friend Shared Sub StopRealPlaysOfSession(lUserID As Integer)
        SyncLock SimState.SyncRoot
            For Each p As SimRealPlay In m_Plays.Values.ToList()
                If p.Session.UserID = lUserID Then StopPlay(p)
            Next
            For Each v As SimVoiceCom In m_Voices.Values.ToList()
                If v.Session.UserID = lUserID Then StopVoice(v)
            Next
        End SyncLock
    End Sub

    Friend Shared Sub StopAllRealPlays()
        SyncLock SimState.SyncRoot
            For Each p As SimRealPlay In m_Plays.Values.ToList()
                StopPlay(p)
            Next
            For Each v As SimVoiceCom In m_Voices.Values.ToList()
                StopVoice(v)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' The draw callback is called with a device context of each picture before it is shown.
    ''' </summary>
    Public Shared Function NET_DVR_RigisterDrawFun(lRealHandle As Integer, fDrawFun As DRAWFUN, dwUser As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimRealPlay = Play(lRealHandle)
            If p Is Nothing Then Return False
            p.DrawFun = fDrawFun
            p.DrawUser = dwUser
        End SyncLock
        Return SimState.Ok()
    End Function

#Region "Colour"
    Public Shared Function NET_DVR_ClientGetVideoEffect(lRealHandle As Integer, ByRef pBrightValue As Integer, ByRef pContrastValue As Integer, ByRef pSaturationValue As Integer, ByRef pHueValue As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimRealPlay = Play(lRealHandle)
            If p Is Nothing Then Return False
            pBrightValue = p.Colour(0)
            pContrastValue = p.Colour(1)
            pSaturationValue = p.Colour(2)
            pHueValue = p.Colour(3)
        End SyncLock
        Return SimState.Ok()
    End Function

    ''' <summary>
    ''' Values 1..10; the picture of this live view changes with them.
    ''' </summary>
    Public Shared Function NET_DVR_ClientSetVideoEffect(lRealHandle As Integer, dwBrightValue As Integer, dwContrastValue As Integer, dwSaturationValue As Integer, dwHueValue As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimRealPlay = Play(lRealHandle)
            If p Is Nothing Then Return False
            Dim v As Integer() = {dwBrightValue, dwContrastValue, dwSaturationValue, dwHueValue}
            If v.Any(Function(x) x < 1 OrElse x > 10) Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            p.Colour = v
        End SyncLock
        Return SimState.Ok()
    End Function
#End Region

#Region "Recording and capture"
    ''' <summary>
    ''' Saves the live view's stream to sFileName (the stand-in's stream format, readable by
    ''' PlayM4_OpenFile), cut at the local config's i64FileSize unless byNotSplitRecordFile is 1.
    ''' </summary>
    Public Shared Function NET_DVR_SaveRealData(lRealHandle As Integer, sFileName As String) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimRealPlay = Play(lRealHandle)
            If p Is Nothing Then Return False
            If String.IsNullOrEmpty(sFileName) Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            If p.Recorder IsNot Nothing Then Return SimState.Fail(NET_DVR_ORDER_ERROR)
            Dim cfg As NET_DVR_LOCAL_GENERAL_CFG = m_LocalCfg
            Dim limit As ULong = If(cfg.byNotSplitRecordFile = 1, 0UL, cfg.i64FileSize)
            Try
                p.Recorder = New SimRecorder(sFileName, p.Header, limit)
            Catch ex As Exception
                SimState.WriteLog("NET_DVR_SaveRealData " & sFileName & ": " & ex.Message)
                Return SimState.Fail(NET_DVR_CREATEFILE_ERROR)
            End Try
        End SyncLock
        SimState.WriteLog("NET_DVR_SaveRealData lRealHandle=" & lRealHandle & " " & sFileName)
        Return SimState.Ok()
    End Function

    Public Shared Function NET_DVR_StopSaveRealData(lRealHandle As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimRealPlay = Play(lRealHandle)
            If p Is Nothing Then Return False
            If p.Recorder Is Nothing Then Return SimState.Fail(NET_DVR_ORDER_ERROR)
            p.Recorder.Write(p.NextFrame())
            p.Recorder.Close()
            p.Recorder = Nothing
        End SyncLock
        SimState.WriteLog("NET_DVR_StopSaveRealData lRealHandle=" & lRealHandle)
        Return SimState.Ok()
    End Function

    ''' <summary>
    ''' Writes the live view's current picture (stream size) to sPicFileName: JPEG for .jpg/.jpeg,
    ''' PNG for .png, else BMP.
    ''' </summary>
    Public Shared Function NET_DVR_CapturePicture(lRealHandle As Integer, sPicFileName As String) As Boolean
        Dim hd As SimStreamHeader
        Dim f As SimFrame
        SyncLock SimState.SyncRoot
            Dim p As SimRealPlay = Play(lRealHandle)
            If p Is Nothing Then Return False
            If String.IsNullOrEmpty(sPicFileName) Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            hd = p.Header
            f = p.NextFrame()
        End SyncLock
        If Not SimPicture.SavePicture(hd, f, sPicFileName) Then Return SimState.Fail(NET_DVR_CREATEFILE_ERROR)
        Return SimState.Ok()
    End Function
#End Region

#Region "Sound and voice talk"
    ''' <summary>
    ''' Sound of one live view at a time: opening another closes the previous one.
    ''' </summary>
    Public Shared Function NET_DVR_OpenSound(lRealHandle As Integer) As Boolean
        ' No audio is decoded or played here: only m_SoundHandle is set. The real SDK plays the
        ' live view's audio through the computer's sound device.
        SyncLock SimState.SyncRoot
            If Play(lRealHandle) Is Nothing Then Return False
            m_SoundHandle = lRealHandle
        End SyncLock
        Return SimState.Ok()
    End Function

    Public Shared Function NET_DVR_CloseSound() As Boolean
        SyncLock SimState.SyncRoot
            If Not SimState.Initialized Then Return SimState.Fail(NET_DVR_NOINIT)
            If m_SoundHandle < 0 Then Return SimState.Fail(NET_DVR_ORDER_ERROR)
            m_SoundHandle = -1
        End SyncLock
        Return SimState.Ok()
    End Function

    ''' <summary>
    ''' The live view whose sound is on, or -1.
    ''' </summary>
    Friend Shared ReadOnly Property SoundHandle As Integer
        Get
            SyncLock SimState.SyncRoot
                Return m_SoundHandle
            End SyncLock
        End Get
    End Property

    Friend Class SimVoiceCom
        Public Handle As Integer
        Public Session As SimSession
        Public CallBack As VOICEDATACALLBACKV30
        Public User As IntPtr
        Public Timer As Threading.Timer
        Public Stopped As Boolean
    End Class

    Private Shared ReadOnly m_Voices As New Dictionary(Of Integer, SimVoiceCom)
    Private Shared m_NextVoiceHandle As Integer = 0

    ''' <summary>
    ''' Starts voice talk with the device (one at a time per device); the device's audio (silence,
    ''' 320 bytes every 40 ms) goes to fVoiceDataCallBack if one is given.
    ''' </summary>
    Public Shared Function NET_DVR_StartVoiceCom_V30(lUserID As Integer, dwVoiceChan As UInteger, bNeedCBNoEncData As Boolean, fVoiceDataCallBack As VOICEDATACALLBACKV30, pUser As IntPtr) As Integer
        Dim v As New SimVoiceCom
        SyncLock SimState.SyncRoot
            Dim s As SimSession = SimState.Session(lUserID)
            If s Is Nothing Then Return -1
            If dwVoiceChan < 1 OrElse dwVoiceChan > CUInt(s.Device.ChannelCount) Then
                SimState.LastError = NET_DVR_CHANNEL_ERROR
                Return -1
            End If
            If m_Voices.Values.Any(Function(x) x.Session.Device Is s.Device) Then
                SimState.LastError = NET_DVR_DVRVOICEOPENED
                Return -1
            End If
            v.Handle = m_NextVoiceHandle
            m_NextVoiceHandle += 1
            v.Session = s
            v.CallBack = fVoiceDataCallBack
            v.User = pUser
            m_Voices.Add(v.Handle, v)
            If fVoiceDataCallBack IsNot Nothing Then
                Dim voice As SimVoiceCom = v
                v.Timer = New Threading.Timer(Sub(state) VoiceTick(voice), Nothing, 40, 40)
            End If
            SimState.LastError = NET_DVR_NOERROR
        End SyncLock
        Return v.Handle
    End Function

    Private Shared Sub VoiceTick(v As SimVoiceCom)
        Dim cb As VOICEDATACALLBACKV30
        SyncLock SimState.SyncRoot
            If v.Stopped Then Return
            cb = v.CallBack
        End SyncLock
        Dim buf As IntPtr = Marshal.AllocHGlobal(320)
        Try
            Marshal.Copy(New Byte(319) {}, 0, buf, 320)
            cb(v.Handle, buf, 320, 1, v.User)
        Catch ex As Exception
        Finally
            Marshal.FreeHGlobal(buf)
        End Try
    End Sub

    Private Shared Sub StopVoice(v As SimVoiceCom)
        v.Stopped = True
        If v.Timer IsNot Nothing Then v.Timer.Dispose()
        m_Voices.Remove(v.Handle)
    End Sub

    Public Shared Function NET_DVR_StopVoiceCom(lVoiceComHandle As Integer) As Boolean
        SyncLock SimState.SyncRoot
            If Not SimState.Initialized Then Return SimState.Fail(NET_DVR_NOINIT)
            Dim v As SimVoiceCom = Nothing
            If Not m_Voices.TryGetValue(lVoiceComHandle, v) Then Return SimState.Fail(NET_DVR_PARAMETER_ERROR)
            StopVoice(v)
        End SyncLock
        Return SimState.Ok()
    End Function
#End Region

End Class
