Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports SysAppCtl
Imports SysONVIF.MediaConf

''' <summary>
''' The live-view body of one tile: connect, delayed preview, capture, recording and its filing,
''' sound, talk, presets, colour, the on-picture texts and the handlers of the tile's own controls.
''' </summary>
Partial Public Class CtlMonitor
    Inherits System.Windows.Forms.UserControl

    ' The picture is turned by this many degrees (0, 90, 180, 270); TsmiRotate adds 90 each click.
    Private m_RotateAngle As Integer

    ' The most plain-text overlays a camera takes; boxes beyond the camera's own are left empty for
    ' new texts.
    Private Const OSD_TEXT_MAX As Integer = 8

    ' The tile whose sound is on: the SDK plays one live view's sound at a time.
    Private Shared m_SoundMonitor As CtlMonitor

#Region "Connect / stop"
    ''' <summary>
    ''' Starts the live view of the device's channel into PicMonitor. Returns the play handle, or -1
    ''' when the device refused it (the reason goes out through MonitorPromptMsgEvent).
    ''' </summary>
    Public Function ConnectRealPlay(ByRef dev As ClsDBDevices.DBDeviceInfo, ByVal channel As Integer, ByVal streamType As Integer) As Integer
        If m_PlayHandle >= 0 Then StopRealPlay()

        Dim previewInfo As New ClsHCNetSDK.NET_DVR_PREVIEWINFO
        previewInfo.lChannel = channel
        previewInfo.dwStreamType = CUInt(streamType)
        previewInfo.dwLinkMode = 0      'TCP
        previewInfo.hPlayWnd = PicMonitor.Handle
        previewInfo.bBlocked = True
        previewInfo.dwDisplayBufNum = CUInt(Math.Max(1, dev.DisplayBufNum))
        previewInfo.byStreamID = New Byte(31) {}
        previewInfo.byRes = New Byte(212) {}

        Dim playHandle As Integer = ClsHCNetSDK.NET_DVR_RealPlay_V40(dev.LoginID, previewInfo, Nothing, IntPtr.Zero)
        If playHandle < 0 Then
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("004").GetText() & ClsHCNetSDK.NET_DVR_GetLastErrorMsg())
            Return -1
        End If

        StartPlaying(dev, playHandle, streamType, 0)
        RaiseEvent MonitorConnected(MonitorIndex, m_DevInfo)
        Return m_PlayHandle
    End Function

    ''' <summary>
    ''' Shows the device's picture delayTime seconds late: the stream is taken through the data
    ''' callback into m_DelayPreviewQueue, and m_DelayPreviewBW hands each block to the player once
    ''' it is delayTime seconds old. LblCountBackwards counts the wait down.
    ''' </summary>
    Public Sub DelayPreview(ByVal dev As ClsDBDevices.DBDeviceInfo, ByVal streamType As Integer, ByVal delayTime As Integer)
        If m_PlayHandle >= 0 Then StopRealPlay()

        m_DelayPreviewQueue = New ConcurrentQueue(Of RealDataCallBackStructure)
        m_RealData = New ClsHCNetSDK.REALDATACALLBACK(AddressOf RealDataCallBack)

        Dim previewInfo As New ClsHCNetSDK.NET_DVR_PREVIEWINFO
        previewInfo.lChannel = dev.Channel
        previewInfo.dwStreamType = CUInt(streamType)
        previewInfo.dwLinkMode = 0
        ' No window: the picture reaches PicMonitor only through the player, late.
        previewInfo.hPlayWnd = IntPtr.Zero
        previewInfo.bBlocked = True
        previewInfo.byStreamID = New Byte(31) {}
        previewInfo.byRes = New Byte(212) {}

        Dim playHandle As Integer = ClsHCNetSDK.NET_DVR_RealPlay_V40(dev.LoginID, previewInfo, m_RealData, IntPtr.Zero)
        If playHandle < 0 Then
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("004").GetText() & ClsHCNetSDK.NET_DVR_GetLastErrorMsg())
            Return
        End If

        StartPlaying(dev, playHandle, streamType, delayTime)
        m_IsDelayPreviewing = True

        LblCountBackwards.Text = CStr(delayTime)
        LblCountBackwards.SetBounds(0, 0, Me.Width, Me.Height)
        LblCountBackwards.Visible = True
        LblCountBackwards.BringToFront()
        LblDelayText.Text = Replace(m_DelayText, "#x#", CStr(delayTime))
        LblDelayText.Visible = True
        TmrDelayPreview.Interval = 1000
        TmrDelayPreview.Enabled = True

        ' A worker still draining an earlier queue stops on its own: it is cancelled in StopRealPlay
        ' and holds its own queue.
        m_DelayPreviewBW = New BackgroundWorker
        m_DelayPreviewBW.WorkerSupportsCancellation = True
        m_DelayPreviewBW.RunWorkerAsync(New Object() {m_DelayPreviewQueue, delayTime, PicMonitor.Handle})

        RaiseEvent MonitorDelayed(MonitorIndex, m_DevInfo)
    End Sub

    ''' <summary>
    ''' Common state of a started live view, direct or delayed.
    ''' </summary>
    Private Sub StartPlaying(ByVal dev As ClsDBDevices.DBDeviceInfo, ByVal playHandle As Integer, ByVal streamType As Integer, ByVal delayTime As Integer)
        m_PlayHandle = playHandle
        m_DevInfo = dev
        m_HCUserID = dev.LoginID
        m_StreamType = streamType
        m_DelayTime = delayTime
        m_bSound = False
        m_iTalkhandle = -1
        m_RotateAngle = 0
        m_RealPlayQueue = New Queue(Of String)

        m_DRAWFUN = New ClsHCNetSDK.DRAWFUN(AddressOf DrawFun)
        ClsHCNetSDK.NET_DVR_RigisterDrawFun(m_PlayHandle, m_DRAWFUN, 0)

        ' Talk is offered only for devices with an audio channel.
        TsmiTalk.Visible = (dev.DeviceInfoV40.struDeviceV30.byAudioChanNum > 0)
        LblDelayText.Text = m_RealTimeText
        LblDelayText.Visible = True

        LoadOSDInfo()
        RefreshInfoFrame()
        If m_TmrOSDInfo Is Nothing Then
            m_TmrOSDInfo = New System.Timers.Timer(1000)
            m_TmrOSDInfo.AutoReset = True
        End If
        m_TmrOSDInfo.Start()
        TmrMonitor.Enabled = True
        TmrRealPlay.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops the live view (and a recording, sound or talk of it) and raises MonitorClosed. False
    ''' when nothing was playing or the device refused the stop.
    ''' </summary>
    Public Function StopRealPlay() As Boolean
        If m_PlayHandle < 0 Then Return False

        If m_IsRecording Then StopRecord()
        If m_iTalkhandle >= 0 Then
            ClsHCNetSDK.NET_DVR_StopVoiceCom(m_iTalkhandle)
            m_iTalkhandle = -1
        End If
        If m_bSound Then
            If m_IsDelayPreviewing Then ClsPlayCtrl.PlayM4_StopSound() Else ClsHCNetSDK.NET_DVR_CloseSound()
            m_bSound = False
            m_SoundMonitor = Nothing
        End If
        ' Both panels report their end while the handle still counts as playing.
        If PlOSDInfoButton.Visible Then SetOSDControl(False)
        If PlRecSaveAsUI.Visible Then
            PlRecSaveAsUI.Visible = False
            RaiseEvent MonitorRecSaveAsSettingUpCompleted(MonitorIndex, m_DevInfo)
        End If

        If m_TmrOSDInfo IsNot Nothing Then m_TmrOSDInfo.Stop()
        TmrMonitor.Enabled = False
        TmrRealPlay.Enabled = False
        TmrDelayPreview.Enabled = False
        If m_IsDelayPreviewing Then
            m_DelayPreviewBW.CancelAsync()
            m_IsDelayPreviewing = False
        End If
        LblCountBackwards.Visible = False
        LblDelayText.Visible = False

        Dim result As Boolean = ClsHCNetSDK.NET_DVR_StopRealPlay(m_PlayHandle)

        m_PlayHandle = -1
        m_StreamType = -1
        m_DelayTime = 0
        m_RotateAngle = 0
        If m_RealPlayQueue IsNot Nothing Then m_RealPlayQueue.Clear()
        PicMonitor1.Visible = False
        If PicMonitor1.Image IsNot Nothing Then
            PicMonitor1.Image.Dispose()
            PicMonitor1.Image = Nothing
        End If
        PlButton.Visible = False
        TsmiOSDInfo.Enabled = False
        PlOSDInfo.Enabled = False
        TsmiTalk.Visible = False
        PicMonitor.Invalidate()

        RaiseEvent MonitorClosed(MonitorIndex, m_DevInfo)
        Return result
    End Function
#End Region

#Region "Delayed preview"
    ''' <summary>
    ''' Runs on an SDK thread: the block is copied, because the buffer is only valid during the call.
    ''' </summary>
    Private Sub RealDataCallBack(ByVal lRealHandle As Integer, ByVal dwDataType As UInteger, ByVal pBuffer As IntPtr, ByVal dwBufSize As UInteger, ByVal pUser As IntPtr)
        If dwBufSize = 0 OrElse pBuffer = IntPtr.Zero Then Return
        Dim data As New RealDataCallBackStructure
        data.dt = Now
        data.lRealHandle = lRealHandle
        data.dwDataType = dwDataType
        data.pBuffer = New Byte(CInt(dwBufSize) - 1) {}
        Marshal.Copy(pBuffer, data.pBuffer, 0, CInt(dwBufSize))
        data.dwBufSize = dwBufSize
        data.pUser = pUser
        Dim queue As ConcurrentQueue(Of RealDataCallBackStructure) = m_DelayPreviewQueue
        If queue IsNot Nothing Then queue.Enqueue(data)
    End Sub

    ''' <summary>
    ''' Opens a player port on the stream header and feeds it each block once the block is the delay
    ''' old, until cancelled. It works on the queue, delay and window it was started with.
    ''' </summary>
    Private Sub m_DelayPreviewBW_DoWork(sender As Object, e As DoWorkEventArgs) Handles m_DelayPreviewBW.DoWork
        Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Dim args As Object() = DirectCast(e.Argument, Object())
        Dim queue As ConcurrentQueue(Of RealDataCallBackStructure) = args(0)
        Dim delay As Integer = args(1)
        Dim hWnd As IntPtr = args(2)
        Dim port As Integer = -1
        Dim item As RealDataCallBackStructure = Nothing

        Do Until worker.CancellationPending
            If queue.TryPeek(item) AndAlso (item.dwDataType = ClsHCNetSDK.NET_DVR_SYSHEAD OrElse item.dt.AddSeconds(delay) <= Now) Then
                queue.TryDequeue(item)
                Dim buf As IntPtr = Marshal.AllocHGlobal(CInt(item.dwBufSize))
                Try
                    Marshal.Copy(item.pBuffer, 0, buf, CInt(item.dwBufSize))
                    If item.dwDataType = ClsHCNetSDK.NET_DVR_SYSHEAD Then
                        If port < 0 AndAlso ClsPlayCtrl.PlayM4_GetPort(port) Then
                            ClsPlayCtrl.PlayM4_SetStreamOpenMode(port, ClsPlayCtrl.STREAME_REALTIME)
                            If ClsPlayCtrl.PlayM4_OpenStream(port, buf, item.dwBufSize, 2 * 1024 * 1024) Then
                                ClsPlayCtrl.PlayM4_Play(port, hWnd)
                            End If
                            m_PlayerPort = port
                        End If
                    ElseIf port >= 0 Then
                        ClsPlayCtrl.PlayM4_InputData(port, buf, item.dwBufSize)
                    End If
                Finally
                    Marshal.FreeHGlobal(buf)
                End Try
            Else
                Threading.Thread.Sleep(10)
            End If
        Loop

        If port >= 0 Then
            ClsPlayCtrl.PlayM4_Stop(port)
            ClsPlayCtrl.PlayM4_CloseStream(port)
            ClsPlayCtrl.PlayM4_FreePort(port)
        End If
        e.Result = port
    End Sub

    Private Sub m_DelayPreviewBW_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_DelayPreviewBW.RunWorkerCompleted
        ' Only the port of the ended worker is released here; a newer delayed preview keeps its own.
        If e.Error Is Nothing AndAlso CInt(e.Result) = m_PlayerPort Then m_PlayerPort = -1
    End Sub

    ''' <summary>
    ''' Counts the wait down once a second; the count goes when the first late picture is due.
    ''' </summary>
    Private Sub TmrDelayPreview_Tick(sender As Object, e As EventArgs) Handles TmrDelayPreview.Tick
        Dim remaining As Integer = CInt(Val(LblCountBackwards.Text)) - 1
        If remaining <= 0 Then
            LblCountBackwards.Visible = False
            TmrDelayPreview.Enabled = False
        Else
            LblCountBackwards.Text = CStr(remaining)
        End If
    End Sub
#End Region

#Region "Capture"
    ''' <summary>
    ''' Captures the current picture into G_Config.PictureFolder, named
    ''' IP_Port_Channel_yyyyMMddHHmmssfff, in PictureFormat. The captures are taken in order by
    ''' TmrRealPlay through m_RealCapture, which raises MonitorPictureCapturedEvent.
    ''' </summary>
    Public Sub CapturePicture()
        If m_PlayHandle < 0 Then Return
        Dim ext As String = LCase(G_Config.PictureFormat)
        If ext = "jpeg" Then ext = "jpg"
        Dim fileName As String = G_Config.PictureFolder & "\" & m_DevInfo.DeviceIP & "_" & m_DevInfo.DevicePort & "_" & m_DevInfo.Channel & "_" & Format(Now, "yyyyMMddHHmmssfff") & "." & ext
        m_RealPlayQueue.Enqueue(fileName & "|" & ext)
        TmrRealPlay.Enabled = True
    End Sub

    ''' <summary>
    ''' The SDK writes a plain bitmap next to the target; it is then saved in the configured format
    ''' and quality (0 best, 1 better, 2 normal) and removed.
    ''' </summary>
    Private Sub m_RealCapture_DoWork(sender As Object, e As DoWorkEventArgs) Handles m_RealCapture.DoWork
        Dim args As Object() = DirectCast(e.Argument, Object())
        Dim playHandle As Integer = args(0)
        Dim fileName As String = args(1)
        Dim quality As Integer = args(2)
        Dim ext As String = args(3)
        Dim tmpName As String = fileName & ".bmp"

        If Not ClsHCNetSDK.NET_DVR_CapturePicture(playHandle, tmpName) Then
            e.Result = New Object() {"", G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("002").GetText() & ClsHCNetSDK.NET_DVR_GetLastErrorMsg()}
            Return
        End If
        Try
            ' Files go through streams: the program's paths use backslashes, which only the
            ' framework's file calls take everywhere.
            Using src As New FileStream(tmpName, FileMode.Open, FileAccess.Read), bmp As New Bitmap(src),
                  dst As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Select Case ext
                    Case "jpg"
                        Dim jpegCodec As ImageCodecInfo = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
                        Using encParams As New EncoderParameters(1)
                            encParams.Param(0) = New EncoderParameter(Encoder.Quality, CLng(Choose(Math.Max(0, Math.Min(2, quality)) + 1, 95, 80, 60)))
                            bmp.Save(dst, jpegCodec, encParams)
                        End Using
                    Case "png"
                        bmp.Save(dst, ImageFormat.Png)
                    Case Else
                        bmp.Save(dst, ImageFormat.Bmp)
                End Select
            End Using
        Finally
            File.Delete(tmpName)
        End Try
        e.Result = New Object() {fileName, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("001").GetText() & fileName}
    End Sub

    Private Sub m_RealCapture_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_RealCapture.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("002").GetText() & e.Error.Message)
            Return
        End If
        Dim result As Object() = DirectCast(e.Result, Object())
        If CStr(result(0)) = "" Then
            RaiseEvent MonitorPromptMsgEvent(CStr(result(1)))
        Else
            RaiseEvent MonitorPictureCapturedEvent(CStr(result(0)), CStr(result(1)))
        End If
    End Sub

    ''' <summary>
    ''' Every 33 ms while a live view runs: starts the next queued capture, and refreshes the turned
    ''' picture through m_RealPlayBW.
    ''' </summary>
    Private Sub TmrRealPlay_Tick(sender As Object, e As EventArgs) Handles TmrRealPlay.Tick
        If m_PlayHandle < 0 Then
            TmrRealPlay.Enabled = False
            Return
        End If
        If m_RealPlayQueue.Count > 0 Then
            If m_RealCapture Is Nothing Then m_RealCapture = New BackgroundWorker
            If Not m_RealCapture.IsBusy Then
                Dim request As String() = Split(m_RealPlayQueue.Dequeue(), "|")
                m_RealCapture.RunWorkerAsync(New Object() {m_PlayHandle, request(0), G_Config.PictureQuality, request(1)})
            End If
        End If
        If m_RotateAngle <> 0 Then
            If m_RealPlayBW Is Nothing Then m_RealPlayBW = New BackgroundWorker
            If Not m_RealPlayBW.IsBusy Then
                m_RealPlayBW.RunWorkerAsync(New Object() {m_PlayHandle, m_RotateAngle, Path.Combine(Path.GetTempPath(), "dortelin_rotate_" & MonitorIndex & ".bmp")})
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the current picture and turns it by the angle.
    ''' </summary>
    Private Sub m_RealPlayBW_DoWork(sender As Object, e As DoWorkEventArgs) Handles m_RealPlayBW.DoWork
        Dim args As Object() = DirectCast(e.Argument, Object())
        Dim tmpName As String = args(2)
        If Not ClsHCNetSDK.NET_DVR_CapturePicture(CInt(args(0)), tmpName) Then Return
        Dim frame As Bitmap
        Using src As New FileStream(tmpName, FileMode.Open, FileAccess.Read), bmp As New Bitmap(src)
            frame = New Bitmap(bmp)
        End Using
        Select Case CInt(args(1))
            Case 90 : frame.RotateFlip(RotateFlipType.Rotate90FlipNone)
            Case 180 : frame.RotateFlip(RotateFlipType.Rotate180FlipNone)
            Case 270 : frame.RotateFlip(RotateFlipType.Rotate270FlipNone)
        End Select
        e.Result = frame
    End Sub

    Private Sub m_RealPlayBW_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_RealPlayBW.RunWorkerCompleted
        If e.Error IsNot Nothing OrElse e.Result Is Nothing Then Return
        Dim frame As Bitmap = DirectCast(e.Result, Bitmap)
        ' A frame that arrives after the picture was turned back or closed is dropped.
        If m_RotateAngle = 0 OrElse m_PlayHandle < 0 Then
            frame.Dispose()
            Return
        End If
        Dim old As Image = PicMonitor1.Image
        PicMonitor1.Image = frame
        If old IsNot Nothing Then old.Dispose()
    End Sub
#End Region

#Region "Recording"
    ''' <summary>
    ''' Starts recording the live view into a working file in G_Config.RecordFolder; the file is
    ''' filed when the recording ends (StopRecord, m_AfterRecBW).
    ''' </summary>
    Public Sub SaveRecord()
        If m_PlayHandle < 0 OrElse m_IsRecording Then Return

        m_VideoStartTime = Now
        m_VideoFolder = G_Config.RecordFolder
        ' The working file lies in the record folder itself, beside the day folders the playback
        ' list reads; only whole recordings go into those.
        m_VideoFileName = m_VideoFolder & "\" & m_DevInfo.DeviceIP & "_" & m_DevInfo.DevicePort & "_" & MonitorIndex & "_" & Format(m_VideoStartTime, "yyyyMMddHHmmss") & ".tmp"
        If Not ClsHCNetSDK.NET_DVR_SaveRealData(m_PlayHandle, m_VideoFileName) Then
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("005").GetText() & ClsHCNetSDK.NET_DVR_GetLastErrorMsg())
            m_IsRecordSaveAs = False
            Return
        End If

        m_IsRecording = True
        m_RecordTime = 0
        m_SwVideo = Stopwatch.StartNew()
        LblRecText.Text = "00:00"
        PicRecFlag.Image = ILstMonitor.Images("record")
        PlRecFlag.Left = Me.Width - PlRecFlag.Width - 3
        PlRecFlag.Visible = True
        PlRecFlag.BringToFront()
        TmrRecord.Enabled = True
        LblRecord.ImageKey = "stop"
        TtMonitor.SetToolTip(LblRecord, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiStopRecord").GetText())

        RaiseEvent MonitorStartRecording(MonitorIndex, m_DevInfo)
    End Sub

    ''' <summary>
    ''' Ends the recording and queues it for m_AfterRecBW, which files it under
    ''' RecordFolder\yyyyMMdd\IP_Port_1\start_end_seconds.mp4.
    ''' </summary>
    Public Sub StopRecord()
        If Not m_IsRecording Then Return

        ClsHCNetSDK.NET_DVR_StopSaveRealData(m_PlayHandle)
        m_SwVideo.Stop()
        m_VideoEndTime = m_VideoStartTime.AddSeconds(Math.Floor(m_SwVideo.Elapsed.TotalSeconds))
        Dim seconds As Integer = CInt(Math.Floor(m_SwVideo.Elapsed.TotalSeconds))

        Dim folder As String = m_VideoFolder & "\" & Format(m_VideoStartTime, "yyyyMMdd") & "\" & m_DevInfo.DeviceIP & "_" & m_DevInfo.DevicePort & "_1"
        Dim name As String = Format(m_VideoStartTime, "yyyyMMddHHmmss") & "_" & Format(m_VideoEndTime, "yyyyMMddHHmmss") & "_" & CStr(seconds).PadLeft(6, "0") & ".mp4"
        Dim saveAs As String = If(m_IsRecordSaveAs, m_RecordSaveAsPath, "")
        ' One line per recording: working file | folder | filed name | save-as copy ("" for none).
        m_RecedList.Enqueue(m_VideoFileName & "|" & folder & "|" & name & "|" & saveAs)

        m_IsRecording = False
        m_IsRecordSaveAs = False
        TmrRecord.Enabled = False
        InitRecFlag()
        LblRecord.ImageKey = "record"
        TtMonitor.SetToolTip(LblRecord, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("LblRecord").GetText())

        If Not m_AfterRecBW.IsBusy Then m_AfterRecBW.RunWorkerAsync()
        RaiseEvent MonitorStopRecording(MonitorIndex, m_DevInfo)
    End Sub

    ''' <summary>
    ''' Moves each ended recording to its filed name and copies a save-as recording to its name.
    ''' The result is the folder and message of the last one.
    ''' </summary>
    Private Sub m_AfterRecBW_DoWork(sender As Object, e As DoWorkEventArgs) Handles m_AfterRecBW.DoWork
        Dim line As String = Nothing
        Dim saved As String() = Nothing
        Do While m_RecedList.TryDequeue(line)
            Dim parts As String() = Split(line, "|")
            Dim workFile As String = parts(0)
            Dim folder As String = parts(1)
            Dim target As String = folder & "\" & parts(2)
            Dim saveAs As String = parts(3)
            If Not File.Exists(workFile) Then Continue Do

            Directory.CreateDirectory(folder)
            If File.Exists(target) Then File.Delete(target)
            File.Move(workFile, target)
            saved = {folder, target}

            If saveAs <> "" Then
                ' The folder and the name are split at the last backslash, the one SaveRecord's
                ' caller put between them.
                Dim saveFolder As String = saveAs.Substring(0, InStrRev(saveAs, "\") - 1)
                Dim saveName As String = Mid(saveAs, InStrRev(saveAs, "\") + 1)
                saveName = saveName.Substring(0, saveName.Length - ".mp4".Length)
                Directory.CreateDirectory(saveFolder)
                ' An existing name gets a number: name(1).mp4, name(2).mp4 ...
                Dim copyName As String = saveAs
                Dim n As Integer = 1
                Do While File.Exists(copyName)
                    copyName = saveFolder & "\" & saveName & "(" & n & ").mp4"
                    n += 1
                Loop
                File.Copy(target, copyName)
                saved = {saveFolder, copyName}
            End If
        Loop
        e.Result = saved
    End Sub

    Private Sub m_AfterRecBW_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_AfterRecBW.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("005").GetText() & e.Error.Message)
        ElseIf e.Result IsNot Nothing Then
            Dim saved As String() = DirectCast(e.Result, String())
            RaiseEvent MonitorRecordSavedEvent(saved(0), G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("003").GetText() & saved(1))
        End If
        ' Recordings that ended while this run was filing are taken now.
        If Not m_RecedList.IsEmpty AndAlso Not m_AfterRecBW.IsBusy Then m_AfterRecBW.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' The recording flag at rest: no picture, the text REC, hidden.
    ''' </summary>
    Public Sub InitRecFlag()
        PicRecFlag.Image = Nothing
        LblRecText.Text = "REC"
        ' Wide enough for the elapsed time (mm:ss or h:mm:ss).
        LblRecText.Width = 60
        PlRecFlag.Width = PicRecFlag.Width + LblRecText.Width
        PlRecFlag.Left = Me.Width - PlRecFlag.Width - 3
        PlRecFlag.Visible = False
    End Sub

    ''' <summary>
    ''' Once a second while recording: the elapsed time, the blinking flag, and a new file when the
    ''' recording reaches RecordDuration (seconds in RecordMode 1, bytes otherwise; the SDK stops
    ''' the file at that size, so the next one starts just before it).
    ''' </summary>
    Private Sub TmrRecord_Tick(sender As Object, e As EventArgs) Handles TmrRecord.Tick
        If Not m_IsRecording Then
            TmrRecord.Enabled = False
            Return
        End If
        m_RecordTime = CInt(Math.Floor(m_SwVideo.Elapsed.TotalSeconds))
        Dim ts As TimeSpan = TimeSpan.FromSeconds(m_RecordTime)
        LblRecText.Text = If(ts.TotalHours >= 1, Format(Int(ts.TotalHours)) & ":" & ts.ToString("mm\:ss"), ts.ToString("mm\:ss"))
        If PicRecFlag.Image Is Nothing Then
            PicRecFlag.Image = ILstMonitor.Images("record")
        Else
            PicRecFlag.Image.Dispose()
            PicRecFlag.Image = Nothing
        End If

        Dim cut As Boolean
        If G_Config.RecordMode = 1 Then
            cut = (m_RecordTime >= G_Config.RecordDuration)
        Else
            Dim fi As New FileInfo(m_VideoFileName)
            cut = fi.Exists AndAlso fi.Length >= G_Config.RecordDuration * 0.99
        End If
        If cut Then
            ' A save-as recording goes on under the same name, numbered on filing.
            Dim saveAs As Boolean = m_IsRecordSaveAs
            StopRecord()
            m_IsRecordSaveAs = saveAs
            SaveRecord()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the oldest filed recording of this tile's device (FrmMain's free-disk alert with
    ''' RecordOverwrite); an emptied day folder goes too.
    ''' </summary>
    Public Sub DeleteOldestRecord()
        If m_DevInfo Is Nothing OrElse Not Directory.Exists(G_Config.RecordFolder) Then Return
        Dim deviceFolder As String = m_DevInfo.DeviceIP & "_" & m_DevInfo.DevicePort & "_1"
        For Each dayDir As String In Directory.GetDirectories(G_Config.RecordFolder).OrderBy(Function(d) Path.GetFileName(d))
            Dim devDir As String = Path.Combine(dayDir, deviceFolder)
            If Not Directory.Exists(devDir) Then Continue For
            ' Names start with the start time, so the first in order is the oldest.
            Dim oldest As String = Directory.GetFiles(devDir, "*.mp4").OrderBy(Function(f) Path.GetFileName(f)).FirstOrDefault()
            If oldest Is Nothing Then Continue For

            File.Delete(oldest)
            If Directory.GetFileSystemEntries(devDir).Length = 0 Then
                Directory.Delete(devDir)
                If Directory.GetFileSystemEntries(dayDir).Length = 0 Then Directory.Delete(dayDir)
            End If
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("010").GetText() & oldest)
            Return
        Next
    End Sub
#End Region

#Region "PTZ preset, colour"
    ''' <summary>
    ''' Moves the live device to the preset and reports it through PTZPresetEvent.
    ''' </summary>
    Public Sub PTZPreset(ByVal presetValue As Integer)
        If m_PlayHandle < 0 Then Return
        Dim success As Boolean = ClsHCNetSDK.NET_DVR_PTZPreset_Other(m_HCUserID, m_DevInfo.Channel, ClsHCNetSDK.GOTO_PRESET, CUInt(presetValue))
        Dim errorMsg As String = If(success, String.Empty, ClsHCNetSDK.NET_DVR_GetLastErrorMsg())
        RaiseEvent PTZPresetEvent(MonitorIndex, m_DevInfo, presetValue, CtlPTZ.PresetActionEnum.GOTO_PRESET, success, errorMsg)
    End Sub

    ''' <summary>
    ''' Brightness, contrast, saturation and hue (1..10) of this live view.
    ''' </summary>
    Public Function SetColor(ByVal brightness As Integer, ByVal contrast As Integer, ByVal saturation As Integer, ByVal hue As Integer) As Boolean
        If m_PlayHandle < 0 Then Return False
        Return ClsHCNetSDK.NET_DVR_ClientSetVideoEffect(m_PlayHandle, brightness, contrast, saturation, hue)
    End Function

    ''' <summary>
    ''' Applies the colour of the channel colour settings (0..100) that covers the current time to
    ''' this live view, on its 1..10 scale.
    ''' </summary>
    Public Function SetDevChnColor(ByVal monitorColor As SDK_CONFIG_MonitorCOLOR) As Boolean
        If m_PlayHandle < 0 OrElse monitorColor Is Nothing OrElse monitorColor.dstMonitorColor Is Nothing Then Return False
        Dim secNow As Integer = Now.Hour * 3600 + Now.Minute * 60 + Now.Second
        For Each mc In monitorColor.dstMonitorColor
            Dim ts = mc.tsTimeSection
            Dim secStart As Integer = ts.startHour * 3600 + ts.startMinute * 60 + ts.startSecond
            Dim secEnd As Integer = ts.endHour * 3600 + ts.endMinute * 60 + ts.endSecond
            If mc.iEnable <> 0 AndAlso ts.enable <> 0 AndAlso secStart <= secNow AndAlso secNow < secEnd Then
                Return SetColor(ColorStep(mc.dstColor.nBrightness), ColorStep(mc.dstColor.nContrast), ColorStep(mc.dstColor.nSaturation), ColorStep(mc.dstColor.nHue))
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 0..100 to 1..10: 50 gives 5, 0 gives 1.
    ''' </summary>
    Private Shared Function ColorStep(ByVal value As Integer) As Integer
        Return Math.Max(1, Math.Min(10, CInt(Math.Round(value / 10))))
    End Function
#End Region

#Region "OSD"
    ''' <summary>
    ''' Builds the overlay boxes from the camera's OSDs and the ones kept in G_OSDs for the device:
    ''' one box per plain text (up to OSD_TEXT_MAX, the rest empty for new texts) and the date and
    ''' time boxes of the date/time overlay. Each box's Tag is its OSDStructure (Nothing for a new
    ''' one). Editing is offered only when the device has ONVIF.
    ''' </summary>
    Public Sub LoadOSDInfo()
        Dim wasEditing As Boolean = PlOSDInfoButton.Visible
        If m_CChkOSD IsNot Nothing Then
            For Each cChkOSD As CtlCheckBox In m_CChkOSD
                Me.Controls.Remove(cChkOSD)
                cChkOSD.Dispose()
            Next
        End If
        If m_CChkOSDDate IsNot Nothing Then
            Me.Controls.Remove(m_CChkOSDDate)
            m_CChkOSDDate.Dispose()
            Me.Controls.Remove(m_CChkOSDTime)
            m_CChkOSDTime.Dispose()
        End If

        m_CChkOSDDate = NewOSDCheckBox(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("osddate").GetText(), 100)
        m_CChkOSDDate.Text = "yyyy-MM-dd"
        m_CChkOSDTime = NewOSDCheckBox(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("osdtime").GetText(), 80)
        m_CChkOSDTime.Text = "HH:mm:ss"

        Dim boxes As New List(Of CtlCheckBox)
        Dim hasONVIF As Boolean = (m_DevInfo IsNot Nothing AndAlso m_DevInfo.ONVIF IsNot Nothing AndAlso m_DevInfo.ONVIF.MediaConf IsNot Nothing AndAlso m_DevInfo.ONVIF.MediaConf.OSD IsNot Nothing)
        m_OSDY = 46
        If hasONVIF Then
            ' On the camera: checked. Kept locally only: unchecked.
            Dim osds As New List(Of KeyValuePair(Of ClsOSD.OSDStructure, Boolean))
            For Each osd As ClsOSD.OSDStructure In m_DevInfo.ONVIF.MediaConf.OSD.OSDs.Values
                osds.Add(New KeyValuePair(Of ClsOSD.OSDStructure, Boolean)(osd, True))
            Next
            For Each osd As ClsOSD.OSDStructure In G_OSDs.OSDs(m_DevInfo.DeviceID)
                If Not m_DevInfo.ONVIF.MediaConf.OSD.OSDs.ContainsKey(osd.Token) Then
                    osds.Add(New KeyValuePair(Of ClsOSD.OSDStructure, Boolean)(osd, False))
                End If
            Next

            For Each kv In osds
                Dim osd As ClsOSD.OSDStructure = kv.Key
                If UCase(osd.Type) <> UCase("Text") Then Continue For
                Select Case UCase(osd.TextString.Type)
                    Case UCase("Plain")
                        If boxes.Count >= OSD_TEXT_MAX Then Continue For
                        Dim box As CtlCheckBox = NewOSDCheckBox(CStr(boxes.Count + 1), 0)
                        box.Text = osd.TextString.PlainText
                        box.Checked = kv.Value
                        box.Tag = osd
                        boxes.Add(box)
                    Case UCase("Date"), UCase("Time"), UCase("DateAndTime")
                        ' The first date/time overlay found is the one edited; the camera's comes first.
                        If m_CChkOSDDate.Tag IsNot Nothing Then Continue For
                        Dim txtType As String = UCase(osd.TextString.Type)
                        m_CChkOSDDate.Checked = kv.Value AndAlso txtType <> UCase("Time")
                        m_CChkOSDTime.Checked = kv.Value AndAlso txtType <> UCase("Date")
                        If Not String.IsNullOrEmpty(osd.TextString.DateFormat) Then m_CChkOSDDate.Text = osd.TextString.DateFormat
                        If Not String.IsNullOrEmpty(osd.TextString.TimeFormat) Then m_CChkOSDTime.Text = osd.TextString.TimeFormat
                        m_CChkOSDDate.Tag = osd
                        m_CChkOSDTime.Tag = osd
                        ' The on-picture line is drawn below a date/time overlay in the upper half.
                        If kv.Value AndAlso osd.Position.Pos.y > 0 Then
                            m_OSDY = CInt((1 - osd.Position.Pos.y) / 2 * PicMonitor.Height) + 24
                        End If
                End Select
            Next
        End If

        ' Empty boxes for new texts, stacked up the left side from above the button panel.
        Dim emptyCount As Integer = 0
        Do While boxes.Count < OSD_TEXT_MAX
            Dim box As CtlCheckBox = NewOSDCheckBox(CStr(boxes.Count + 1), 0)
            emptyCount += 1
            box.Left = 4
            box.Top = Math.Max(0, Me.Height - PlButton.Height - emptyCount * (box.Height + 2))
            boxes.Add(box)
        Loop
        If m_CChkOSDDate.Tag Is Nothing Then
            m_CChkOSDDate.Left = 4
            m_CChkOSDDate.Top = 4
            m_CChkOSDTime.Left = m_CChkOSDDate.Left + m_CChkOSDDate.Width
            m_CChkOSDTime.Top = m_CChkOSDDate.Top
        End If
        m_CChkOSD = boxes.ToArray()

        For Each cChkOSD As CtlCheckBox In m_CChkOSD
            Me.Controls.Add(cChkOSD)
            cChkOSD.BringToFront()
            AddHandler cChkOSD.VisibleChanged, AddressOf CChkOSD_VisibleChanged
        Next
        For Each cChkOSD As CtlCheckBox In New CtlCheckBox() {m_CChkOSDDate, m_CChkOSDTime}
            Me.Controls.Add(cChkOSD)
            cChkOSD.BringToFront()
            AddHandler cChkOSD.VisibleChanged, AddressOf CChkOSD_VisibleChanged
        Next

        TsmiOSDInfo.Enabled = hasONVIF AndAlso m_PlayHandle >= 0
        PlOSDInfo.Enabled = TsmiOSDInfo.Enabled
        If wasEditing AndAlso TsmiOSDInfo.Enabled Then SetOSDControl(True)
    End Sub

    ''' <summary>
    ''' One hidden overlay box: the caption is its drag handle, the check puts it on the camera, the
    ''' text is its text (or the date/time format), and the right caption shows a sample of a format.
    ''' </summary>
    Private Function NewOSDCheckBox(ByVal caption As String, ByVal sampleWidth As Integer) As CtlCheckBox
        Dim box As New CtlCheckBox
        box.Visible = False
        box.CaptionL = caption
        box.CaptionLWidth = 30
        box.CaptionLBackColor = Color.FromArgb(255, 255, 192)
        box.CaptionR = ""
        box.CaptionRWidth = sampleWidth
        box.CaptionRBackColor = Color.Black
        box.CaptionRForeColor = Color.White
        box.Width = If(sampleWidth > 0, 120 + sampleWidth, 200)
        AddHandler box.CaptionLMouseDown, AddressOf CChkOSD_CaptionLMouseDown
        AddHandler box.CaptionLMouseMove, AddressOf CChkOSD_CaptionLMouseMove
        AddHandler box.CaptionLMouseUp, AddressOf CChkOSD_CaptionLMouseUp
        Return box
    End Function

    Private Sub CChkOSD_CaptionLMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        isDragging = True
        startPoint = e.Location
    End Sub

    ''' <summary>
    ''' Drags a box by its caption; the date and time boxes move together.
    ''' </summary>
    Private Sub CChkOSD_CaptionLMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not isDragging Then Return
        Dim dx As Integer = e.X - startPoint.X
        Dim dy As Integer = e.Y - startPoint.Y
        If sender Is m_CChkOSDDate OrElse sender Is m_CChkOSDTime Then
            For Each box As CtlCheckBox In New CtlCheckBox() {m_CChkOSDDate, m_CChkOSDTime}
                box.Left += dx
                box.Top += dy
            Next
        Else
            Dim box As CtlCheckBox = DirectCast(sender, CtlCheckBox)
            box.Left += dx
            box.Top += dy
        End If
    End Sub

    Private Sub CChkOSD_CaptionLMouseUp(ByVal sender As Object, ByVal e As EventArgs)
        isDragging = False
    End Sub

    Private Sub PlOSDInfoButton_MouseDown(sender As Object, e As MouseEventArgs) Handles PlOSDInfoButton.MouseDown
        isDragging = True
        startPoint = e.Location
    End Sub

    Private Sub PlOSDInfoButton_MouseMove(sender As Object, e As MouseEventArgs) Handles PlOSDInfoButton.MouseMove
        If Not isDragging Then Return
        PlOSDInfoButton.Left += e.X - startPoint.X
        PlOSDInfoButton.Top += e.Y - startPoint.Y
    End Sub

    Private Sub PlOSDInfoButton_MouseUp(sender As Object, e As MouseEventArgs) Handles PlOSDInfoButton.MouseUp
        isDragging = False
    End Sub

    Private Sub TsmiOSDInfo_Click(sender As Object, e As EventArgs) Handles TsmiOSDInfo.Click, LblOSDInfo.Click
        If m_PlayHandle < 0 OrElse m_CChkOSDDate Is Nothing OrElse Not TsmiOSDInfo.Enabled Then Return
        ' The boxes show the camera's overlays each time, not what a cancelled edit left in them.
        LoadOSDInfo()
        SetOSDControl(True)
        DrawOSDText()
    End Sub

    ''' <summary>
    ''' Runs on a pool thread once a second: the on-picture line (the time the picture shows, with
    ''' the live or delay text) for DrawFun, then the samples of the date/time boxes on the UI
    ''' thread.
    ''' </summary>
    Private Sub m_TmrOSDInfo_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles m_TmrOSDInfo.Elapsed
        RefreshInfoFrame()
        If Me.IsHandleCreated AndAlso Not Me.IsDisposed Then
            Try
                Me.BeginInvoke(New DrawOSDTextDelegate(AddressOf DrawOSDText))
            Catch ex As InvalidOperationException
                ' The handle went while closing.
            End Try
        End If
    End Sub

    Private Sub RefreshInfoFrame()
        Dim label As String = If(m_DelayTime > 0, Replace(m_DelayText, "#x#", CStr(m_DelayTime)), m_RealTimeText)
        m_strInfoFrame = New String() {label & "  " & Format(Now.AddSeconds(-m_DelayTime), "yyyy-MM-dd HH:mm:ss")}
    End Sub

    ''' <summary>
    ''' While the overlays are edited, the date and time boxes show now in their formats.
    ''' </summary>
    Private Sub DrawOSDText()
        If m_CChkOSDDate Is Nothing OrElse Not m_CChkOSDDate.Visible Then Return
        m_CChkOSDDate.CaptionR = Now.ToString(m_CChkOSDDate.Text, CultureInfo.InvariantCulture)
        m_CChkOSDTime.CaptionR = Now.ToString(m_CChkOSDTime.Text, CultureInfo.InvariantCulture)
    End Sub

    ''' <summary>
    ''' Called by the SDK with each live picture before it is shown: draws the info line on it.
    ''' </summary>
    Private Sub DrawFun(ByVal lRealHandle As Integer, ByVal hDc As IntPtr, ByVal dwUser As UInteger)
        Dim lines As String() = m_strInfoFrame
        If lines Is Nothing OrElse hDc = IntPtr.Zero Then Return
        Using g As Graphics = Graphics.FromHdc(hDc),
              fnt As New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold, GraphicsUnit.Pixel)
            Dim y As Integer = m_OSDY
            For Each line As String In lines
                g.DrawString(line, fnt, Brushes.Black, 9, y + 1)
                g.DrawString(line, fnt, Brushes.White, 8, y)
                y += 16
            Next
        End Using
    End Sub
#End Region

#Region "Tile state: selection, full screen, language"
    ''' <summary>
    ''' The red frame of the selected tile. Hidden controls may miss their anchoring while the tile
    ''' is resized, so these and the other panels shown on demand are placed before they show.
    ''' </summary>
    Public Sub SetSelectedFlag(ByVal isSelected As Boolean)
        LblLeft.SetBounds(0, 0, 2, Me.Height)
        LblRight.SetBounds(Me.Width - 2, 0, 2, Me.Height)
        LblTop.SetBounds(0, 0, Me.Width, 2)
        LblBottom.SetBounds(0, Me.Height - 2, Me.Width, 2)
        For Each lbl As Label In New Label() {LblLeft, LblRight, LblTop, LblBottom}
            lbl.Visible = isSelected
            If isSelected Then lbl.BringToFront()
        Next
    End Sub

    ''' <summary>
    ''' Keeps the state and asks the host (through CtlMonitors and FrmMain) to show or leave full
    ''' screen.
    ''' </summary>
    Public Sub SetFullScreen(ByVal isFullScreen As Boolean)
        m_IsFullScreen = isFullScreen
        TsmiFullScreen.Checked = isFullScreen
        RaiseEvent SetFullScreenEvent(MonitorIndex, isFullScreen)
    End Sub

    Public Sub SetMenuFullScreenStatus(ByVal isFullScreen As Boolean)
        m_IsFullScreen = isFullScreen
        TsmiFullScreen.Checked = isFullScreen
    End Sub

    Public Sub SetLang()
        m_StrWindow = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("window").GetText()
        TsmiCurrentIndex.Text = m_StrWindow & ":" & (MonitorIndex + 1)
        TsmiClose.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiClose").GetText()
        TsmiCloseAll.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiCloseAll").GetText()
        TsmiSound.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiSound").GetText()
        TsmiRecordSaveAs.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiRecordSaveAs").GetText()
        TsmiPicture.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiPicture").GetText()
        TsmiTalk.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiTalk").GetText()
        TsmiOSDInfo.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiOSDInfo").GetText()
        TsmiFullScreen.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiFullScreen").GetText()
        TsmiRotate.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiRotate").GetText()
        SetRecordMenuText()

        TtMonitor.SetToolTip(LblPicture, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("LblPicture").GetText())
        TtMonitor.SetToolTip(LblRecordSaveAs, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("LblRecordSaveAs").GetText())
        TtMonitor.SetToolTip(LblOSDInfo, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("LblOSDInfo").GetText())
        If m_IsRecording Then
            TtMonitor.SetToolTip(LblRecord, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiStopRecord").GetText())
        Else
            TtMonitor.SetToolTip(LblRecord, G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("LblRecord").GetText())
        End If

        CTxtRecSaveAs.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CTxtRecSaveAs").GetText()
        BtnRecSaveAsOK.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("BtnRecSaveAsOK").GetText()
        BtnRecSaveAsCancel.Text = G_LangWK.GetUnit("commons").GetUnit("cancel").GetText()

        m_RealTimeText = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("realtime").GetText()
        m_DelayText = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("delay").GetText()
        m_BufferText = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("buffer").GetText()
    End Sub

    Private Sub SetRecordMenuText()
        If m_IsRecording Then
            TsmiRecord.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiStopRecord").GetText()
        Else
            TsmiRecord.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("CmsMonitor").GetUnit("TsmiRecord").GetText()
        End If
    End Sub
#End Region

#Region "Menu and buttons"
    ''' <summary>
    ''' The menu follows the tile: most items need a live view, OSD needs ONVIF, and the record,
    ''' sound, talk and full-screen items show their state.
    ''' </summary>
    Private Sub CmsMonitor_Opening(sender As Object, e As EventArgs) Handles CmsMonitor.Opening, CmsMonitor.Opened
        Dim playing As Boolean = (m_PlayHandle >= 0)
        TsmiClose.Enabled = playing
        TsmiSound.Enabled = playing
        TsmiRecord.Enabled = playing
        TsmiRecordSaveAs.Enabled = playing AndAlso Not m_IsRecordSaveAs
        TsmiPicture.Enabled = playing
        TsmiTalk.Enabled = playing
        TsmiRotate.Enabled = playing
        TsmiOSDInfo.Enabled = playing AndAlso m_DevInfo IsNot Nothing AndAlso m_DevInfo.ONVIF IsNot Nothing
        SetRecordMenuText()
        TsmiSound.Checked = playing AndAlso m_bSound
        TsmiTalk.Checked = playing AndAlso m_iTalkhandle >= 0
        TsmiFullScreen.Checked = m_IsFullScreen
    End Sub

    Private Sub TsmiClose_Click(sender As Object, e As EventArgs) Handles TsmiClose.Click
        StopRealPlay()
    End Sub

    Private Sub TsmiCloseAll_Click(sender As Object, e As EventArgs) Handles TsmiCloseAll.Click
        RaiseEvent AllMonitorsClose()
    End Sub

    Private Sub TsmiFullScreen_Click(sender As Object, e As EventArgs) Handles TsmiFullScreen.Click
        SetFullScreen(Not m_IsFullScreen)
    End Sub

    Private Sub TsmiPicture_Click(sender As Object, e As EventArgs) Handles TsmiPicture.Click, LblPicture.Click
        CapturePicture()
    End Sub

    Private Sub TsmiRecord_Click(sender As Object, e As EventArgs) Handles TsmiRecord.Click, LblRecord.Click
        If m_IsRecording Then
            StopRecord()
        Else
            SaveRecord()
        End If
    End Sub

    Private Sub TsmiRecordSaveAs_Click(sender As Object, e As EventArgs) Handles TsmiRecordSaveAs.Click, LblRecordSaveAs.Click
        If m_PlayHandle < 0 Then Return
        CTxtRecSaveAs.Text = m_DevInfo.DeviceName & "_" & Format(Now, "yyyyMMddHHmmss")
        PlRecSaveAsUI.SetBounds(3, Me.Height - PlRecSaveAsUI.Height, Me.Width - 6, PlRecSaveAsUI.Height)
        PlRecSaveAsUI.Visible = True
        PlRecSaveAsUI.BringToFront()
        CTxtRecSaveAs.Focus()
        RaiseEvent MonitorRecSaveAsSettingUp(MonitorIndex, m_DevInfo)
    End Sub

    ''' <summary>
    ''' Starts a recording that is also copied to G_Config.RecordSaveAs under the typed name; a
    ''' recording in progress ends first.
    ''' </summary>
    Private Sub BtnRecSaveAsOK_Click(sender As Object, e As EventArgs) Handles BtnRecSaveAsOK.Click
        Dim name As String = Trim(CTxtRecSaveAs.Text)
        If name = "" Then
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("007").GetText())
            Return
        End If
        If m_IsRecording Then StopRecord()
        m_IsRecordSaveAs = True
        m_RecordSaveAsPath = G_Config.RecordSaveAs & "\" & name & ".mp4"
        SaveRecord()
        PlRecSaveAsUI.Visible = False
        RaiseEvent MonitorRecSaveAsSettingUpCompleted(MonitorIndex, m_DevInfo)
    End Sub

    Private Sub BtnRecSaveAsCancel_Click(sender As Object, e As EventArgs) Handles BtnRecSaveAsCancel.Click
        PlRecSaveAsUI.Visible = False
        RaiseEvent MonitorRecSaveAsSettingUpCompleted(MonitorIndex, m_DevInfo)
    End Sub

    ''' <summary>
    ''' Sound of this live view on or off (the SDK plays one live view's sound at a time).
    ''' </summary>
    Private Sub TsmiSound_Click(sender As Object, e As EventArgs) Handles TsmiSound.Click
        If m_PlayHandle < 0 Then Return
        Dim ok As Boolean
        If m_bSound Then
            ok = If(m_IsDelayPreviewing, ClsPlayCtrl.PlayM4_StopSound(), ClsHCNetSDK.NET_DVR_CloseSound())
            If ok Then
                m_bSound = False
                m_SoundMonitor = Nothing
            End If
        Else
            ' The tile that has the sound turns it off first, so its check follows.
            If m_SoundMonitor IsNot Nothing AndAlso m_SoundMonitor.m_bSound Then m_SoundMonitor.TsmiSound_Click(sender, e)
            ok = If(m_IsDelayPreviewing, m_PlayerPort >= 0 AndAlso ClsPlayCtrl.PlayM4_PlaySound(m_PlayerPort), ClsHCNetSDK.NET_DVR_OpenSound(m_PlayHandle))
            If ok Then
                m_bSound = True
                m_SoundMonitor = Me
            End If
        End If
        If Not ok Then RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("009").GetText() & ClsHCNetSDK.NET_DVR_GetLastErrorMsg())
        TsmiSound.Checked = m_bSound
    End Sub

    ''' <summary>
    ''' Voice talk with the device on or off.
    ''' </summary>
    Private Sub TsmiTalk_Click(sender As Object, e As EventArgs) Handles TsmiTalk.Click
        If m_PlayHandle < 0 Then Return
        If m_iTalkhandle >= 0 Then
            ClsHCNetSDK.NET_DVR_StopVoiceCom(m_iTalkhandle)
            m_iTalkhandle = -1
        Else
            m_iTalkhandle = ClsHCNetSDK.NET_DVR_StartVoiceCom_V30(m_HCUserID, 1, False, Nothing, IntPtr.Zero)
            If m_iTalkhandle < 0 Then
                RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("008").GetText() & ClsHCNetSDK.NET_DVR_GetLastErrorMsg())
            End If
        End If
        TsmiTalk.Checked = (m_iTalkhandle >= 0)
    End Sub

    ''' <summary>
    ''' Turns the picture 90 degrees further; a turned picture is shown in PicMonitor1 over the live
    ''' one, back at 360.
    ''' </summary>
    Private Sub TsmiRotate_Click(sender As Object, e As EventArgs) Handles TsmiRotate.Click
        If m_PlayHandle < 0 Then Return
        m_RotateAngle = (m_RotateAngle + 90) Mod 360
        If m_RotateAngle = 0 Then
            PicMonitor1.Visible = False
            If PicMonitor1.Image IsNot Nothing Then
                PicMonitor1.Image.Dispose()
                PicMonitor1.Image = Nothing
            End If
        Else
            PicMonitor1.SizeMode = PictureBoxSizeMode.Zoom
            PicMonitor1.Bounds = PicMonitor.Bounds
            PicMonitor1.Visible = True
            PicMonitor1.BringToFront()
            PlRecFlag.BringToFront()
            TmrRealPlay.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The picture and the countdown cover the tile, so their clicks are the tile's (CtlMonitors
    ''' selects on Click and enlarges on DoubleClick).
    ''' </summary>
    Private Sub PicMonitor_Click(sender As Object, e As EventArgs) Handles PicMonitor.Click, PicMonitor1.Click, LblCountBackwards.Click
        Me.OnClick(e)
    End Sub

    Private Sub PicMonitor_DoubleClick(sender As Object, e As EventArgs) Handles PicMonitor.DoubleClick, PicMonitor1.DoubleClick, LblCountBackwards.DoubleClick
        Me.OnDoubleClick(e)
    End Sub

    Private Sub Monitor_MouseEnter(sender As Object, e As EventArgs) Handles _
        LblDelayText.MouseEnter, LblOSDInfo.MouseEnter, LblPicture.MouseEnter, LblRecText.MouseEnter, LblRecord.MouseEnter,
        LblRecordSaveAs.MouseEnter, PicMonitor.MouseEnter, PicMonitor1.MouseEnter, PicRecFlag.MouseEnter, PlButton.MouseEnter, PlOSDInfo.MouseEnter,
        PlOSDInfoButton.MouseEnter, PlPicture.MouseEnter, PlRecord.MouseEnter, PlRecordSaveAs.MouseEnter
        m_IsShowButton = True
        TmrIsShowButton.Enabled = True
    End Sub

    Private Sub Monitor_MouseLeave(sender As Object, e As EventArgs) Handles _
        LblDelayText.MouseLeave, LblOSDInfo.MouseLeave, LblPicture.MouseLeave, LblRecText.MouseLeave, LblRecord.MouseLeave,
        LblRecordSaveAs.MouseLeave, PicMonitor.MouseLeave, PicMonitor1.MouseLeave, PicRecFlag.MouseLeave, PlButton.MouseLeave, PlOSDInfo.MouseLeave,
        PlOSDInfoButton.MouseLeave, PlPicture.MouseLeave, PlRecord.MouseLeave, PlRecordSaveAs.MouseLeave
        m_IsShowButton = False
        TmrIsShowButton.Enabled = True
    End Sub

    ''' <summary>
    ''' Shows the button panel a moment after the mouse came over the tile and hides it after it
    ''' left, so passing from the picture onto a button does not flicker. Not while nothing plays
    ''' or the overlays are edited.
    ''' </summary>
    Private Sub TmrIsShowButton_Tick(sender As Object, e As EventArgs) Handles TmrIsShowButton.Tick
        TmrIsShowButton.Enabled = False
        Dim show As Boolean = m_IsShowButton AndAlso m_PlayHandle >= 0 AndAlso Not PlOSDInfoButton.Visible AndAlso Not PlRecSaveAsUI.Visible
        If PlButton.Visible <> show Then
            If show Then PlButton.SetBounds(3, Me.Height - PlButton.Height, Me.Width - 6, PlButton.Height)
            PlButton.Visible = show
            If show Then PlButton.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Once a second while a live view runs: the live or delay text, with the seconds of picture
    ''' held back while delayed.
    ''' </summary>
    Private Sub TmrMonitor_Tick(sender As Object, e As EventArgs) Handles TmrMonitor.Tick
        If m_PlayHandle < 0 Then
            TmrMonitor.Enabled = False
            Return
        End If
        If m_IsDelayPreviewing Then
            Dim queue As ConcurrentQueue(Of RealDataCallBackStructure) = m_DelayPreviewQueue
            Dim first As RealDataCallBackStructure = Nothing
            Dim buffered As Integer = 0
            If queue IsNot Nothing AndAlso queue.TryPeek(first) Then buffered = CInt(Math.Floor((Now - first.dt).TotalSeconds))
            LblDelayText.Text = Replace(m_DelayText, "#x#", CStr(m_DelayTime)) & "  " & Replace(m_BufferText, "#x#", CStr(buffered))
        Else
            LblDelayText.Text = m_RealTimeText
        End If
    End Sub
#End Region

End Class
