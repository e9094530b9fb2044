' Stand-in for the vendor's player SDK (PlayCtrl.dll and its .NET wrapper class ClsPlayCtrl): plays
' the stand-in's recording files (written by NET_DVR_SaveRealData) and live stream data (from
' REALDATACALLBACK) into a window, with the file position, speed, stepping, reverse play, sound flags
' and the file-index and file-end callbacks.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading

Partial Public Class ClsPlayCtrl

    Public Const PLAYM4_MAX_SUPPORTS As Integer = 500
    Public Const STREAME_REALTIME As UInteger = 0
    Public Const STREAME_FILE As UInteger = 1

    ' Error codes (PlayM4_GetLastError)
    Public Const PLAYM4_NOERROR As UInteger = 0
    Public Const PLAYM4_PARA_OVER As UInteger = 1
    Public Const PLAYM4_ORDER_ERROR As UInteger = 2
    Public Const PLAYM4_OPEN_FILE_ERROR As UInteger = 7
    Public Const PLAYM4_BUF_OVER As UInteger = 11
    Public Const PLAYM4_FILEHEADER_UNKNOWN As UInteger = 26

    Public Delegate Sub FileRefDoneCB(nPort As UInteger, nUser As UInteger)
    Public Delegate Sub FILEENDCALLBACK(nPort As Integer, pUser As IntPtr)

    ''' <summary>
    ''' One player port. Fields are used under SimState.SyncRoot.
    ''' </summary>
    Friend Class SimPlayer
        Public Port As Integer
        Public LastError As UInteger
        Public StreamOpenMode As UInteger = STREAME_REALTIME
        Public DecCBStream As UInteger
        Public FileRefCB As FileRefDoneCB
        Public FileRefUser As UInteger
        Public FileEndCB As FILEENDCALLBACK
        Public FileEndUser As IntPtr
        Public IsFile As Boolean
        Public IsStream As Boolean
        Public FileName As String
        Public Header As SimStreamHeader
        Public Frames As New List(Of SimFrame)
        Public Index As Integer
        Public PosMs As Double
        Public Playing As Boolean
        Public Paused As Boolean
        Public Reverse As Boolean
        Public Speed As Double = 1
        Public EndSignalled As Boolean
        Public Sound As Boolean
        Public Painter As SimPicture.WindowPainter
        Public Timer As Threading.Timer
        Public LastTick As DateTime
        Public InTick As Integer
        Public PaintedIndex As Integer = -1

        Public ReadOnly Property TotalMs As Double
            Get
                If Frames.Count = 0 Then Return 0
                Return Frames(Frames.Count - 1).TimeMs + 1000.0 / Header.Fps
            End Get
        End Property

        Public Function Current() As SimFrame
            If Frames.Count = 0 Then Return Nothing
            Return Frames(Math.Max(0, Math.Min(Frames.Count - 1, Index)))
        End Function

        ''' <summary>
        ''' Moves to a frame by number and puts the play position at its time.
        ''' </summary>
        Public Sub SeekFrame(n As Integer)
            If Frames.Count = 0 Then Return
            Index = Math.Max(0, Math.Min(Frames.Count - 1, n))
            PosMs = Frames(Index).TimeMs
            EndSignalled = False
        End Sub

        ''' <summary>
        ''' The frame at a play position (the last one whose time is not after it).
        ''' </summary>
        Public Sub SeekTime(ms As Double)
            PosMs = Math.Max(0, ms)
            Dim i As Integer = Frames.FindLastIndex(Function(f) f.TimeMs <= PosMs)
            Index = Math.Max(0, i)
        End Sub
    End Class

    Private Shared ReadOnly m_Players As New Dictionary(Of Integer, SimPlayer)
    Private Shared m_LastError As UInteger
    Private Shared m_SoundPort As Integer = -1

    ''' <summary>
    ''' The player of a port, or Nothing (the error then is PLAYM4_PARA_OVER).
    ''' </summary>
    Friend Shared Function Player(nPort As Integer) As SimPlayer
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Nothing
            If m_Players.TryGetValue(nPort, p) Then Return p
            m_LastError = PLAYM4_PARA_OVER
            Return Nothing
        End SyncLock
    End Function

    Private Shared Function Fail(p As SimPlayer, code As UInteger) As Boolean
        p.LastError = code
        Return False
    End Function

    Private Shared Function Ok(p As SimPlayer) As Boolean
        p.LastError = PLAYM4_NOERROR
        Return True
    End Function

#Region "Ports"
    Public Shared Function PlayM4_GetPort(ByRef nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            For i As Integer = 0 To PLAYM4_MAX_SUPPORTS - 1
                If Not m_Players.ContainsKey(i) Then
                    m_Players.Add(i, New SimPlayer With {.Port = i})
                    nPort = i
                    Return True
                End If
            Next
            m_LastError = PLAYM4_BUF_OVER
            nPort = -1
            Return False
        End SyncLock
    End Function

    Public Shared Function PlayM4_FreePort(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            StopPlayer(p)
            If m_SoundPort = nPort Then m_SoundPort = -1
            m_Players.Remove(nPort)
            Return True
        End SyncLock
    End Function

    Public Shared Function PlayM4_GetLastError(nPort As Integer) As UInteger
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Nothing
            If m_Players.TryGetValue(nPort, p) Then Return p.LastError
            Return m_LastError
        End SyncLock
    End Function

    ''' <summary>
    ''' Length of the header at the start of a recording file.
    ''' </summary>
    Public Shared Function PlayM4_GetFileHeadLength() As Integer
        Return SimStreamHeader.Length
    End Function

    ''' <summary>
    ''' Ignores bFlag and sLogPath and writes no log; the real player library turns its log output
    ''' on or off and writes it under the given path.
    ''' </summary>
    Public Shared Function PlayM4_SetHLogFlag(nPort As Integer, bFlag As Boolean, sLogPath As String) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' The mode is only stored, and nothing in this stub reads StreamOpenMode afterwards. In the
    ''' real library, real-time mode and file-stream mode change how fed stream data is buffered and
    ''' paced.
    ''' </summary>
    Public Shared Function PlayM4_SetStreamOpenMode(nPort As Integer, nMode As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If nMode > STREAME_FILE Then Return Fail(p, PLAYM4_PARA_OVER)
            p.StreamOpenMode = nMode
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' The value is only stored, because this stub has no decode callback. In the real library it
    ''' chooses which decoded streams (video, audio or both) reach the decode callback.
    ''' </summary>
    Public Shared Function PlayM4_SetDecCBStream(nPort As Integer, nStream As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If nStream < 1 OrElse nStream > 3 Then Return Fail(p, PLAYM4_PARA_OVER)
            p.DecCBStream = nStream
            Return Ok(p)
        End SyncLock
    End Function

    Public Shared Function PlayM4_SetFileRefCallBack(nPort As Integer, pFileRefDone As FileRefDoneCB, nUser As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            p.FileRefCB = pFileRefDone
            p.FileRefUser = nUser
            Return Ok(p)
        End SyncLock
    End Function

    Public Shared Function PlayM4_SetFileEndCallback(nPort As Integer, FileEndCallback As FILEENDCALLBACK, pUser As IntPtr) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            p.FileEndCB = FileEndCallback
            p.FileEndUser = pUser
            Return Ok(p)
        End SyncLock
    End Function
#End Region

#Region "File"
    ''' <summary>
    ''' Opens a recording written by NET_DVR_SaveRealData; the file-index callback follows on another
    ''' thread once the frames are indexed.
    ''' </summary>
    Public Shared Function PlayM4_OpenFile(nPort As Integer, sFileName As String) As Boolean
        Dim data As Byte()
        Try
            data = File.ReadAllBytes(SimState.LocalPath(sFileName))
        Catch ex As Exception
            data = Nothing
        End Try
        Dim cb As FileRefDoneCB
        Dim user As UInteger
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If p.IsFile OrElse p.IsStream Then Return Fail(p, PLAYM4_ORDER_ERROR)
            If data Is Nothing Then Return Fail(p, PLAYM4_OPEN_FILE_ERROR)
            Dim hd As SimStreamHeader = SimStreamHeader.Parse(data, 0)
            If hd Is Nothing Then Return Fail(p, PLAYM4_FILEHEADER_UNKNOWN)
            p.Header = hd
            p.Frames = SimFrame.ParseAll(data, SimStreamHeader.Length, data.Length - SimStreamHeader.Length)
            p.FileName = sFileName
            p.IsFile = True
            p.Index = 0
            p.PosMs = 0
            p.Speed = 1
            p.EndSignalled = False
            cb = p.FileRefCB
            user = p.FileRefUser
            Ok(p)
        End SyncLock
        If cb IsNot Nothing Then
            Dim port As Integer = nPort
            ThreadPool.QueueUserWorkItem(Sub(state)
                                             Try
                                                 cb(CUInt(port), user)
                                             Catch ex As Exception
                                             End Try
                                         End Sub)
        End If
        Return True
    End Function

    Public Shared Function PlayM4_CloseFile(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.IsFile Then Return Fail(p, PLAYM4_ORDER_ERROR)
            StopPlayer(p)
            p.IsFile = False
            p.Frames = New List(Of SimFrame)
            p.Header = Nothing
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' Length of the opened file in seconds.
    ''' </summary>
    Public Shared Function PlayM4_GetFileTime(nPort As Integer) As UInteger
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing OrElse Not p.IsFile Then Return 0
            Ok(p)
            Return CUInt(Math.Round(p.TotalMs / 1000))
        End SyncLock
    End Function

    Public Shared Function PlayM4_GetFileTotalFrames(nPort As Integer) As UInteger
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing OrElse Not p.IsFile Then Return 0
            Ok(p)
            Return CUInt(p.Frames.Count)
        End SyncLock
    End Function
#End Region

#Region "Stream"
    ''' <summary>
    ''' Opens the port for live stream data; pFileHeadBuf holds the NET_DVR_SYSHEAD block.
    ''' </summary>
    Public Shared Function PlayM4_OpenStream(nPort As Integer, pFileHeadBuf As IntPtr, nSize As UInteger, nBufPoolSize As UInteger) As Boolean
        ' nBufPoolSize is ignored and no input buffer is allocated. The real library sizes the
        ' port's stream buffer pool from this argument.
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If p.IsFile OrElse p.IsStream Then Return Fail(p, PLAYM4_ORDER_ERROR)
            If pFileHeadBuf = IntPtr.Zero OrElse nSize < SimStreamHeader.Length Then Return Fail(p, PLAYM4_PARA_OVER)
            Dim b(CInt(nSize) - 1) As Byte
            Marshal.Copy(pFileHeadBuf, b, 0, b.Length)
            Dim hd As SimStreamHeader = SimStreamHeader.Parse(b, 0)
            If hd Is Nothing Then Return Fail(p, PLAYM4_FILEHEADER_UNKNOWN)
            p.Header = hd
            p.Frames = New List(Of SimFrame)
            p.IsStream = True
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' Feeds NET_DVR_STREAMDATA blocks; a playing port shows each new frame.
    ''' </summary>
    Public Shared Function PlayM4_InputData(nPort As Integer, pBuf As IntPtr, nSize As UInteger) As Boolean
        Dim show As SimFrame = Nothing
        Dim p As SimPlayer
        SyncLock SimState.SyncRoot
            p = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.IsStream Then Return Fail(p, PLAYM4_ORDER_ERROR)
            ' Data is parsed and shown at once and is never queued, so this stub never fails with
            ' PLAYM4_BUF_OVER. The real library buffers input in its pool and returns False when
            ' that pool is full, leaving the caller to feed the block again.
            If pBuf = IntPtr.Zero OrElse nSize = 0 Then Return Fail(p, PLAYM4_PARA_OVER)
            Dim b(CInt(nSize) - 1) As Byte
            Marshal.Copy(pBuf, b, 0, b.Length)
            Dim frames As List(Of SimFrame) = SimFrame.ParseAll(b, 0, b.Length)
            If frames.Count > 0 Then
                ' Only the newest frame is kept for display.
                p.Frames.Clear()
                p.Frames.Add(frames(frames.Count - 1))
                p.Index = 0
                If p.Playing AndAlso Not p.Paused AndAlso p.Painter IsNot Nothing Then show = p.Frames(0)
            End If
            Ok(p)
        End SyncLock
        If show IsNot Nothing Then p.Painter.Paint(p.Header, show)
        Return True
    End Function

    Public Shared Function PlayM4_CloseStream(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.IsStream Then Return Fail(p, PLAYM4_ORDER_ERROR)
            StopPlayer(p)
            p.IsStream = False
            p.Frames = New List(Of SimFrame)
            p.Header = Nothing
            Return Ok(p)
        End SyncLock
    End Function
#End Region

#Region "Play control"
    ''' <summary>
    ''' Plays forward into hWnd (from a pause: from where it stopped; after the end: from the start).
    ''' </summary>
    Public Shared Function PlayM4_Play(nPort As Integer, hWnd As IntPtr) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If Not (p.IsFile OrElse p.IsStream) Then Return Fail(p, PLAYM4_ORDER_ERROR)
            If p.Painter Is Nothing OrElse Not p.Playing Then p.Painter = New SimPicture.WindowPainter(hWnd)
            If p.IsFile AndAlso p.EndSignalled Then p.SeekFrame(0)
            p.Playing = True
            p.Paused = False
            p.Reverse = False
            p.PaintedIndex = -1
            StartTimer(p)
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' nPause 1 pauses, 0 resumes.
    ''' </summary>
    Public Shared Function PlayM4_Pause(nPort As Integer, nPause As UInteger) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.Playing Then Return Fail(p, PLAYM4_ORDER_ERROR)
            p.Paused = (nPause <> 0)
            Return Ok(p)
        End SyncLock
    End Function

    Public Shared Function PlayM4_Stop(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            StopPlayer(p)
            p.SeekFrame(0)
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' Doubles the speed, up to 16 times.
    ''' </summary>
    Public Shared Function PlayM4_Fast(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.Playing Then Return Fail(p, PLAYM4_ORDER_ERROR)
            If p.Speed >= 16 Then Return Fail(p, PLAYM4_PARA_OVER)
            p.Speed *= 2
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' Halves the speed, down to 1/16.
    ''' </summary>
    Public Shared Function PlayM4_Slow(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.Playing Then Return Fail(p, PLAYM4_ORDER_ERROR)
            If p.Speed <= 1 / 16 Then Return Fail(p, PLAYM4_PARA_OVER)
            p.Speed /= 2
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' bNormal True returns to normal speed.
    ''' </summary>
    Public Shared Function PlayM4_SetPlayMode(nPort As Integer, bNormal As Boolean) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If bNormal Then p.Speed = 1
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' Plays backwards from the current position at normal speed, into the window of PlayM4_Play.
    ''' </summary>
    Public Shared Function PlayM4_ReversePlay(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.IsFile OrElse p.Painter Is Nothing Then Return Fail(p, PLAYM4_ORDER_ERROR)
            p.Playing = True
            p.Paused = False
            p.Reverse = True
            p.Speed = 1
            p.EndSignalled = False
            StartTimer(p)
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' Position as a fraction 0..1 of the file.
    ''' </summary>
    Public Shared Function PlayM4_SetPlayPos(nPort As Integer, fRelativePos As Single) As Boolean
        Dim show As SimFrame
        Dim p As SimPlayer
        SyncLock SimState.SyncRoot
            p = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.IsFile Then Return Fail(p, PLAYM4_ORDER_ERROR)
            If Single.IsNaN(fRelativePos) OrElse fRelativePos < 0 OrElse fRelativePos > 1 Then Return Fail(p, PLAYM4_PARA_OVER)
            p.SeekTime(fRelativePos * p.TotalMs)
            p.EndSignalled = False
            show = p.Current()
            p.PaintedIndex = p.Index
            Ok(p)
        End SyncLock
        If show IsNot Nothing AndAlso p.Painter IsNot Nothing Then p.Painter.Paint(p.Header, show)
        Return True
    End Function

    Public Shared Function PlayM4_GetCurrentFrameNum(nPort As Integer) As UInteger
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing OrElse p.Frames.Count = 0 Then Return 0
            Ok(p)
            Return CUInt(Math.Max(0, Math.Min(p.Frames.Count - 1, p.Index)))
        End SyncLock
    End Function

    ''' <summary>
    ''' Shows frame nFrameNum (0-based).
    ''' </summary>
    Public Shared Function PlayM4_SetCurrentFrameNum(nPort As Integer, nFrameNum As UInteger) As Boolean
        Dim show As SimFrame
        Dim p As SimPlayer
        SyncLock SimState.SyncRoot
            p = Player(nPort)
            If p Is Nothing Then Return False
            If Not p.IsFile Then Return Fail(p, PLAYM4_ORDER_ERROR)
            If nFrameNum >= CUInt(p.Frames.Count) Then Return Fail(p, PLAYM4_PARA_OVER)
            p.SeekFrame(CInt(nFrameNum))
            show = p.Current()
            p.PaintedIndex = p.Index
            Ok(p)
        End SyncLock
        If p.Painter IsNot Nothing Then p.Painter.Paint(p.Header, show)
        Return True
    End Function

    ''' <summary>
    ''' Played time of the current frame in milliseconds.
    ''' </summary>
    Public Shared Function PlayM4_GetPlayedTimeEx(nPort As Integer) As UInteger
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return 0
            Dim f As SimFrame = p.Current()
            Ok(p)
            If f Is Nothing Then Return 0
            Return CUInt(f.TimeMs)
        End SyncLock
    End Function
#End Region

#Region "Sound"
    ''' <summary>
    ''' Sound of this port only (the previous port's sound stops).
    ''' </summary>
    Public Shared Function PlayM4_PlaySound(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            For Each other As SimPlayer In m_Players.Values
                other.Sound = False
            Next
            ' Only flags are set here, and no audio is decoded or played. In the real library this
            ' starts sound output for the port, and only one port has sound at a time in this
            ' exclusive mode.
            p.Sound = True
            m_SoundPort = nPort
            Return Ok(p)
        End SyncLock
    End Function

    ''' <summary>
    ''' Stops the sound started with PlayM4_PlaySound.
    ''' </summary>
    Public Shared Function PlayM4_StopSound() As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Nothing
            If m_SoundPort >= 0 AndAlso m_Players.TryGetValue(m_SoundPort, p) Then p.Sound = False
            m_SoundPort = -1
            m_LastError = PLAYM4_NOERROR
            Return True
        End SyncLock
    End Function

    Public Shared Function PlayM4_StopSoundShare(nPort As Integer) As Boolean
        SyncLock SimState.SyncRoot
            Dim p As SimPlayer = Player(nPort)
            If p Is Nothing Then Return False
            p.Sound = False
            If m_SoundPort = nPort Then m_SoundPort = -1
            Return Ok(p)
        End SyncLock
    End Function
#End Region

#Region "Timer"
    Private Shared Sub StartTimer(p As SimPlayer)
        p.LastTick = DateTime.Now
        If p.Timer Is Nothing Then
            Dim pl As SimPlayer = p
            p.Timer = New Threading.Timer(Sub(state) Tick(pl), Nothing, 0, 40)
        End If
    End Sub

    Private Shared Sub StopPlayer(p As SimPlayer)
        If p.Timer IsNot Nothing Then
            p.Timer.Dispose()
            p.Timer = Nothing
        End If
        If p.Playing AndAlso p.Painter IsNot Nothing Then p.Painter.Clear()
        p.Playing = False
        p.Paused = False
        p.Reverse = False
    End Sub

    ''' <summary>
    ''' Advances the play position by the time passed times the speed, shows the frame there and calls
    ''' the file-end callback once at the end of the file.
    ''' </summary>
    Private Shared Sub Tick(p As SimPlayer)
        If Interlocked.Exchange(p.InTick, 1) = 1 Then Return
        Try
            Dim show As SimFrame = Nothing
            Dim ended As FILEENDCALLBACK = Nothing
            Dim painter As SimPicture.WindowPainter
            SyncLock SimState.SyncRoot
                Dim now As DateTime = DateTime.Now
                Dim dt As Double = (now - p.LastTick).TotalMilliseconds
                p.LastTick = now
                If Not p.Playing OrElse p.Timer Is Nothing Then Return
                painter = p.Painter
                If p.Paused Then Return
                If p.IsStream Then Return
                If p.Reverse Then
                    p.SeekTime(p.PosMs - dt * p.Speed)
                    If p.PosMs <= 0 Then p.Paused = True
                Else
                    p.SeekTime(p.PosMs + dt * p.Speed)
                    If p.PosMs >= p.TotalMs AndAlso Not p.EndSignalled Then
                        p.EndSignalled = True
                        p.Paused = True
                        ended = p.FileEndCB
                    End If
                End If
                If p.Index <> p.PaintedIndex Then
                    show = p.Current()
                    p.PaintedIndex = p.Index
                End If
            End SyncLock
            If show IsNot Nothing AndAlso painter IsNot Nothing Then painter.Paint(p.Header, show)
            If ended IsNot Nothing Then ended(p.Port, p.FileEndUser)
        Catch ex As Exception
        Finally
            Interlocked.Exchange(p.InTick, 0)
        End Try
    End Sub
#End Region

End Class
