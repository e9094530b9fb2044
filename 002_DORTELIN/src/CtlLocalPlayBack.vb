' Provides a Windows Forms user control that plays local mp4 recordings through the native PlayM4
' functions wrapped by ClsPlayCtrl. OpenFile takes a player port, registers the end-of-file
' callback, opens the file and sizes the trackbar to the file's frame count. LocalPlay and
' LocalPause toggle playback, and the frame-step and reverse buttons drive the same port. Two
' timers poll SetProgress, which refreshes the played-time label and trackbar and calls LocalStop
' once the native end callback has set the ended flag. m_PlayerPort is shared by every method,
' with -1 meaning no port is held, so Init must run before the first OpenFile.
Imports System.Threading.Thread
Public Class CtlLocalPlayBack
    Public Event SetFullScreenEvent(ByVal isFullScreen As Boolean)


    ''' <summary>
    ''' Port returned by PlayM4_GetPort and passed to every native call; set to -1 by Init and
    ''' LocalStop when nothing is open.
    ''' </summary>
    Private m_PlayerPort As Int32
    ''' <summary>
    ''' Read from PlayM4_GetFileTime and formatted as seconds for the total-time label.
    ''' </summary>
    Private m_TotalFileTime As Long
    ''' <summary>
    ''' Both delegates are kept in fields so they stay referenced while native code holds pointers
    ''' to them; a delegate that was only a local could be garbage-collected while the library still
    ''' calls it.
    ''' </summary>
    Private m_FileRefDoneCB As ClsPlayCtrl.FileRefDoneCB
    Private m_FileEndCallBack As ClsPlayCtrl.FILEENDCALLBACK
    ''' <summary>
    ''' Written by FileEndCallBack on the library's callback and read by SetProgress on a timer
    ''' tick, which then stops playback.
    ''' </summary>
    Private m_IsFileEnded As Boolean
    Private m_IsPlaying As Boolean
    Private m_IsPause As Boolean
    ''' <summary>
    ''' Set when a trackbar drag starts during playback, so that the mouse-up handler knows to
    ''' resume playback.
    ''' </summary>
    Private m_RestorePlay As Boolean
    ''' <summary>
    ''' Tracks the speed factor: 1 is normal, and each successful fast or slow call doubles or
    ''' halves it.
    ''' </summary>
    Private m_CurrentPlaySpeed As Single
    Private m_CurrentSeekTime As Double
    Private m_IsFullScreen As Boolean
    Private m_IsSound As Boolean

    ''' <summary>
    ''' Resets state and UI to the no-file condition. Setting the port to -1 matters because an
    ''' Int32 field starts at 0, which would make the first OpenFile call LocalStop on port 0.
    ''' </summary>
    Public Sub Init()
        m_PlayerPort = -1
        m_IsPlaying = False
        m_IsFileEnded = False
        TmrLocalPlayer.Enabled = False
        TmrBack.Enabled = False
        m_IsPause = False
        m_CurrentSeekTime = 0
        m_CurrentPlaySpeed = 1

        SetPlaySpeedDisplay()

        m_IsFullScreen = False

        Me.PicBack.CheckedBackColor = Color.Gray

        TbLocalPlayBack.Enabled = False
        PlLocalPlayerButton.Enabled = False

        Me.lblFileTime.Text = SysUtility.clsUtility.SecondsToDDHHMMSS(0)
        Me.lblPlayedTime.Text = SysUtility.clsUtility.SecondsToDDHHMMSS(0)

    End Sub

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    Private Sub PicOpenFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicOpenFile.Click
        Dim myFile As New OpenFileDialog

        myFile.InitialDirectory = ModMain.G_Config.RecordFolder
        myFile.Title = "选择文件"
        myFile.Filter = "mp4 files (*.mp4)|*.mp4"
        myFile.FilterIndex = 1
        myFile.RestoreDirectory = True

        If myFile.ShowDialog() = DialogResult.OK Then
            Dim FileName As String = myFile.FileName()
            OpenFile(FileName)
        End If
    End Sub

    ''' <summary>
    ''' Any open file is stopped first so its port is freed before a new one is taken. After a
    ''' successful open, the trackbar maximum is set to the total frame count, which lets
    ''' SetProgress assign the current frame number straight to the trackbar value.
    ''' </summary>
    Public Function OpenFile(ByVal fileName As String) As Boolean
        If m_PlayerPort >= 0 Then
            LocalStop()
        End If

        If ClsPlayCtrl.PlayM4_GetPort(m_PlayerPort) = True Then
            Dim byHead As Byte() = New Byte(0 To (ClsPlayCtrl.PlayM4_GetFileHeadLength() - 1)) {}
            Dim nFileHeadLen As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(byHead.Length)
            ClsPlayCtrl.PlayM4_SetHLogFlag(m_PlayerPort, True, G_Config.LogFolder)
            Dim errCode As Int32 = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)

            m_FileRefDoneCB = New ClsPlayCtrl.FileRefDoneCB(AddressOf FileRefDoneCB)
            ClsPlayCtrl.PlayM4_SetFileRefCallBack(m_PlayerPort, m_FileRefDoneCB, 0)
            errCode = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)

            ' Each of these two setup calls ends the method with False if the library rejects it.
            If ClsPlayCtrl.PlayM4_SetStreamOpenMode(m_PlayerPort, 1) = False Then
                Return False
            End If

            errCode = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)

            If ClsPlayCtrl.PlayM4_SetDecCBStream(m_PlayerPort, 1) = False Then
                Return False
            End If

            errCode = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)
            If ClsPlayCtrl.PlayM4_OpenFile(m_PlayerPort, fileName) = True Then
                errCode = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)
                m_FileEndCallBack = New ClsPlayCtrl.FILEENDCALLBACK(AddressOf FileEndCallBack)
                ClsPlayCtrl.PlayM4_SetFileEndCallback(m_PlayerPort, m_FileEndCallBack, IntPtr.Zero)
                errCode = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)

                m_TotalFileTime = ClsPlayCtrl.PlayM4_GetFileTime(m_PlayerPort)
                TbLocalPlayBack.Maximum = ClsPlayCtrl.PlayM4_GetFileTotalFrames(m_PlayerPort)
                TbLocalPlayBack.Enabled = True
                PlLocalPlayerButton.Enabled = True
                errCode = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)
                Me.lblFileTime.Text = SysUtility.clsUtility.SecondsToDDHHMMSS(m_TotalFileTime)
                errCode = ClsPlayCtrl.PlayM4_GetLastError(m_PlayerPort)
            Else
                MessageBox.Show("failed")
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Both timers are disabled first so no tick calls SetProgress on a port that is being closed.
    ''' The native calls then run in order: stop, close the file, free the port, and the port field
    ''' is cleared only after that.
    ''' </summary>
    Public Sub LocalStop()
        TmrLocalPlayer.Enabled = False
        TmrBack.Enabled = False
        m_IsPlaying = False
        m_IsFileEnded = False
        m_CurrentPlaySpeed = 1
        TbLocalPlayBack.Value = 0
        TbLocalPlayBack.Enabled = False
        PlLocalPlayerButton.Enabled = False

        lblPlayedTime.Text = SysUtility.clsUtility.SecondsToDDHHMMSS(0)
        Me.lblFileTime.Text = SysUtility.clsUtility.SecondsToDDHHMMSS(0)

        'releasing handler
        PicLocalPlayer.Image = Nothing

        ClsPlayCtrl.PlayM4_StopSound()
        ClsPlayCtrl.PlayM4_Stop(m_PlayerPort)
        ClsPlayCtrl.PlayM4_CloseFile(m_PlayerPort)
        ClsPlayCtrl.PlayM4_FreePort(m_PlayerPort)
        m_PlayerPort = -1

        Me.PicPlay.Image = My.Resources.Resources.play

        SetPlaySpeedDisplay()

    End Sub

    ''' <summary>
    ''' Runs on the library's notification and only raises a flag; the UI work is left to the next
    ''' timer tick.
    ''' </summary>
    Private Sub FileEndCallBack(ByVal nPort As Int32, ByVal pUser As IntPtr)
        Try
            m_IsFileEnded = True
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FileRefDoneCB(ByVal nPort As UInt32, ByVal nUser As UInt32)

    End Sub


    ''' <summary>
    ''' Acts as a toggle: while playing it pauses, otherwise it starts rendering into
    ''' PicLocalPlayer's window handle. m_IsPlaying takes the result of PlayM4_Play, so a failed
    ''' start leaves the progress timer off. Either way, any changed speed goes back to 1.
    ''' </summary>
    Public Sub LocalPlay()
        If m_IsPlaying = True Then
            LocalPause()
        Else

            m_IsPlaying = ClsPlayCtrl.PlayM4_Play(m_PlayerPort, Me.PicLocalPlayer.Handle)
            m_IsFileEnded = False
            Me.PicPlay.Image = My.Resources.Resources.pause

        End If

        If Me.m_CurrentPlaySpeed <> 1 Then
            ClsPlayCtrl.PlayM4_SetPlayMode(m_PlayerPort, 1)
            Me.m_CurrentPlaySpeed = 1
            SetPlaySpeedDisplay()
        End If

        TmrLocalPlayer.Enabled = m_IsPlaying

    End Sub
    ''' <summary>
    ''' Stops both polling timers, including the one for reverse play, and marks the control as not
    ''' playing when the native pause succeeds.
    ''' </summary>
    Private Sub LocalPause()
        TmrLocalPlayer.Enabled = False
        TmrBack.Enabled = False
        m_IsPause = ClsPlayCtrl.PlayM4_Pause(m_PlayerPort, 1)
        m_IsPlaying = Not (m_IsPause)
        Me.PicPlay.Image = My.Resources.Resources.play
        If Me.m_CurrentPlaySpeed <> 1 Then
            ClsPlayCtrl.PlayM4_SetPlayMode(m_PlayerPort, 1)
            Me.m_CurrentPlaySpeed = 1
            SetPlaySpeedDisplay()
        End If

    End Sub

    ''' <summary>
    ''' The speed is doubled only when the native call succeeds, so the label stays in step with the
    ''' player: from 1, two clicks give 4 and show "X 4".
    ''' </summary>
    Public Function LocalFast() As Boolean
        If ClsPlayCtrl.PlayM4_Fast(m_PlayerPort) Then
            Me.m_CurrentPlaySpeed *= 2
            SetPlaySpeedDisplay()
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Halves the speed on success: from 1, two clicks give 0.25, which SetPlaySpeedDisplay shows
    ''' as "X 1/4".
    ''' </summary>
    Public Function LocalSlow() As Boolean
        If ClsPlayCtrl.PlayM4_Slow(m_PlayerPort) Then
            Me.m_CurrentPlaySpeed /= 2
            SetPlaySpeedDisplay()
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub TmrLocalPlayer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrLocalPlayer.Tick
        SetProgress()
    End Sub
    ''' <summary>
    ''' Shared by both timers and the frame-step buttons. The played time arrives in milliseconds
    ''' and integer division turns it into whole seconds, for example 65432 becomes 65.
    ''' </summary>
    Private Sub SetProgress()
        If m_IsFileEnded Then
            LocalStop()
        Else

            Dim currentFrame As UInt64 = ClsPlayCtrl.PlayM4_GetCurrentFrameNum(m_PlayerPort)
            Dim playedSeconds As UInt32 = ClsPlayCtrl.PlayM4_GetPlayedTimeEx(m_PlayerPort) \ 1000
            lblPlayedTime.Text = SysUtility.clsUtility.SecondsToDDHHMMSS(playedSeconds)

            TbLocalPlayBack.Value = currentFrame
        End If
    End Sub

    Private Sub SetPlaySpeedDisplay()
        If Me.m_CurrentPlaySpeed > 1 Then
            LblCurrentPlaySpeed.Text = "X " & Me.m_CurrentPlaySpeed
        ElseIf Me.m_CurrentPlaySpeed < 1 Then
            ' Slow speeds are shown as a fraction by inverting the factor: 0.5 gives Int(2), shown
            ' as "X 1/2".
            LblCurrentPlaySpeed.Text = "X 1/" & Int(1 / Me.m_CurrentPlaySpeed)
        Else
            LblCurrentPlaySpeed.Text = "X 1"
        End If
    End Sub

    ''' <summary>
    ''' Seeks by fraction of the file rather than by frame. A thumb at 750 on a trackbar with a
    ''' maximum of 1500 passes 0.5.
    ''' </summary>
    Private Sub TbPlayBack_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbLocalPlayBack.Scroll
        ClsPlayCtrl.PlayM4_SetPlayPos(m_PlayerPort, TbLocalPlayBack.Value / TbLocalPlayBack.Maximum)
    End Sub

    ''' <summary>
    ''' Pausing on mouse-down stops the progress timer, so SetProgress does not move the thumb back
    ''' while the user drags it.
    ''' </summary>
    Private Sub TbLocalPlayBack_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TbLocalPlayBack.MouseDown
        If Me.m_IsPlaying Then
            m_RestorePlay = True
            LocalPause()
        End If
    End Sub

    Private Sub TbLocalPlayBack_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TbLocalPlayBack.MouseUp
        If m_RestorePlay Then
            m_RestorePlay = False
            LocalPlay()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the button panel centred, with the open-file icon 8 pixels to its left and the speed
    ''' label 6 pixels to its right.
    ''' </summary>
    Private Sub CtlLocalPlayer_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        PlLocalPlayerButton.Left = (Me.Width - PlLocalPlayerButton.Width) / 2
        PicOpenFile.Left = PlLocalPlayerButton.Left - PicOpenFile.Width - 8
        LblCurrentPlaySpeed.Left = PlLocalPlayerButton.Left + PlLocalPlayerButton.Width + 6

    End Sub

    Private Sub PicPlay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicPlay.Click
        LocalPlay()
    End Sub

    Private Sub PicStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicStop.Click
        LocalStop()
    End Sub

    Private Sub PicFast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicFast.Click
        LocalFast()
    End Sub

    Private Sub PicSlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicSlow.Click
        LocalSlow()
    End Sub

    Private Sub PicSonic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicSonic.Click
        ' Each click turns this file's sound on (another file's sound stops) or off again.
        m_IsSound = Not m_IsSound
        If m_IsSound AndAlso ClsPlayCtrl.PlayM4_StopSound() Then
            ClsPlayCtrl.PlayM4_PlaySound(m_PlayerPort)
            Me.PicSonic.Image = My.Resources.Resources.sonic
            Me.PicSonic.ToolTip = "静音 关"
        Else
            ClsPlayCtrl.PlayM4_StopSoundShare(m_PlayerPort)
            Me.PicSonic.Image = My.Resources.Resources.mute
            Me.PicSonic.ToolTip = "静音 开"
        End If
    End Sub

    ''' <summary>
    ''' A double left-click on either video surface switches between full-screen and normal mode.
    ''' </summary>
    Private Sub picPlayBack_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicLocalPlayer.MouseDown, PlVLCPlayer.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.Clicks = 2 Then
                SetFullScreen(Not Me.m_IsFullScreen)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Only stores the flag and raises the event; resizing is left to whoever handles
    ''' SetFullScreenEvent.
    ''' </summary>
    Public Sub SetFullScreen(ByVal isFullScreen As Boolean)
        Me.m_IsFullScreen = isFullScreen
        RaiseEvent SetFullScreenEvent(Me.m_IsFullScreen)
    End Sub

    ''' <summary>
    ''' Stepping works on a paused player, and SetProgress is called directly because the pause has
    ''' stopped the timer that would otherwise refresh the display.
    ''' </summary>
    Private Sub PicForward_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicForward.Click
        If Me.m_IsPlaying Then
            LocalPause()
        End If
        Dim currentFrame As Int32 = ClsPlayCtrl.PlayM4_GetCurrentFrameNum(m_PlayerPort)
        ClsPlayCtrl.PlayM4_SetCurrentFrameNum(m_PlayerPort, currentFrame + 1)
        SetProgress()
    End Sub


    Private Sub PicRewind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicRewind.Click
        If Me.m_IsPlaying Then
            LocalPause()
        End If

        Dim currentFrame As Int32 = ClsPlayCtrl.PlayM4_GetCurrentFrameNum(m_PlayerPort)
        ' The check keeps the step from asking for frame -1 at the start of the file.
        If currentFrame > 0 Then
            ClsPlayCtrl.PlayM4_SetCurrentFrameNum(m_PlayerPort, currentFrame - 1)
        End If
        SetProgress()
    End Sub

    ''' <summary>
    ''' The player is paused before reverse play starts, so m_IsPlaying is False afterwards and
    ''' TmrBack alone tracks progress. LocalPause or LocalStop turns TmrBack off again.
    ''' </summary>
    Private Sub PicBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicBack.Click
        If Me.m_IsPlaying Then
            LocalPause()
        End If

        ClsPlayCtrl.PlayM4_ReversePlay(m_PlayerPort)
        Me.TmrBack.Enabled = True
    End Sub

    Private Sub TmrBack_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrBack.Tick
        SetProgress()
    End Sub

    ''' <summary>
    ''' All tooltip texts are read from the "CtlVLCPlayer" unit of the language data, one entry per
    ''' button.
    ''' </summary>
    Public Sub SetLang()
        Me.PicPlay.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicPlay").GetText()
        Me.PicStop.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicStop").GetText()
        Me.PicFast.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicFast").GetText()
        Me.PicSlow.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicSlow").GetText()
        Me.PicForward.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicForward").GetText()
        Me.PicRewind.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicRewind").GetText()
        Me.PicBack.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicBack").GetText()
        Me.PicOpenFile.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicOpenFile").GetText()
        Me.PicSonic.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlVLCPlayer").GetUnit("PicSonic").GetText()

    End Sub

End Class
