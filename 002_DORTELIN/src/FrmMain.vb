' Main window of a video monitoring client. Init builds each child screen in a fixed order behind
' the shared wait form, logs how long each step takes, and then starts a storage plan worker that
' never stops. Menu and user control events pass through SetDispMode, which uses SetTabMainDisplay
' and SetTabUserManagerDisplay to leave a single page in each tab control. Monitor events keep
' shared per-device dictionaries and a log grid up to date. InitXMSDK registers a disconnect
' callback that queues devices in G_DisDeviceInfos, and ReConnect retries that queue on a 30
' second timer. Closing and sign-out both go through SignOut, which has to succeed before the
' process ends.
Imports System.ComponentModel
Imports System.Threading
Imports SysAppCtl
Imports SysAppCtl.FrmMsgBox
Imports SysUtility.clsUtility

Public Class FrmMain
    ''' <summary>
    ''' Index of the active monitor window. The value -1 means no window has been active yet, so the
    ''' first call to SetActiveWnd has no old page to un-highlight.
    ''' </summary>
    Public m_nCurIndex As Integer = -1               
    ''' <summary>
    ''' Upper bound for window indexes in Connect. An index of 4 or more makes Connect return before
    ''' doing anything more.
    ''' </summary>
    Public m_nTotalWnd As Integer = 4                
    Public m_bArray As Boolean                       
    ''' <summary>
    ''' Both delegates are held in fields so they stay reachable for as long as the native library
    ''' keeps the pointers passed to it in InitXMSDK.
    ''' </summary>
    Private disCallback As ClsXMSDK.fDisConnect
    Private msgcallback As ClsXMSDK.fMessCallBack
    ''' <summary>
    ''' Interval is 30 * 1000 = 30000 ms. DisConnectBackCallFunc starts the timer, and ReConnect
    ''' stops it once G_DisDeviceInfos is empty. The Elapsed handler is attached in InitXMSDK.
    ''' </summary>
    Private m_TmrDisconnect As New System.Timers.Timer(30 * 1000)
    Private reconnectEventHandler As System.Timers.ElapsedEventHandler

    '当前的菜单显示模式
    Private m_CurrentDispMode As ctlMenus.ButtonClickEnum
    '是否全屏显示
    Private m_IsFullScreen As Boolean
    '全屏显示的控件
    Private m_FullScreenControl As UserControl
    '状态栏信息显示时间
    Private m_ShowMsgTimes As Integer
    ''' <summary>
    ''' Border style and window state saved on entering full screen and restored when either
    ''' full-screen handler leaves it.
    ''' </summary>
    Private m_LastFormBorderStyle As FormBorderStyle
    Private m_LastFormWindowState As FormWindowState
    '存储计划线程
    Private WithEvents m_StoPlanBW As BackgroundWorker
    '存储计划动作
    Private m_StoPlanActions0 As Dictionary(Of Integer, ClsPlanActions.PlanActionInfo)
    ''' <summary>
    ''' Keyed by device ID. Actions0 holds the picture-capture action whose time window is open, and
    ''' Actions1 holds the recording action. DoWork fills them and RunWorkerCompleted acts on them.
    ''' The two never run at the same time, because the worker is restarted only at the end of the
    ''' completion handler.
    ''' </summary>
    Private m_StoPlanActions1 As Dictionary(Of Integer, ClsPlanActions.PlanActionInfo)

    ''' <summary>
    ''' Native message callback. It passes the login ID, buffer and length to DealwithAlarm and
    ''' returns that Boolean to the library.
    ''' </summary>
    Private Function MessCallBack(ByVal lLoginID As Integer, ByVal pBuf As String, ByVal dwBufLen As UInteger, ByVal dwUser As IntPtr) As Boolean
        Return DealwithAlarm(lLoginID, pBuf, dwBufLen)
    End Function

    ''' <summary>
    ''' Only builds the designer controls. Init has to be called afterwards to create the shared
    ''' dictionaries and initialise the child screens.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
    End Sub

    '初始化
    Public Sub Init()
        ' A single stopwatch is reused. Each step calls Restart, runs, calls Stop, and logs
        ' ElapsedMilliseconds. Application.DoEvents after each step lets the wait form repaint
        ' while the UI thread is busy.
        Dim sw As New Stopwatch

        m_StoPlanActions0 = New Dictionary(Of Integer, ClsPlanActions.PlanActionInfo)
        m_StoPlanActions1 = New Dictionary(Of Integer, ClsPlanActions.PlanActionInfo)
        ' Starts at -1. CtlMenus1_ButtonClickedEvent ignores a click equal to the stored mode, and
        ' SetDispMode sends any value it does not list to TpMonitors.
        m_CurrentDispMode = -1
        m_IsFullScreen = False
        m_FullScreenControl = Nothing
        m_ShowMsgTimes = 0
        TsslblMsg.Text = ""

        SetTitle()

        ' The shared device dictionaries are replaced with empty ones on every Init, before any
        ' child control is initialised or any monitor event can reach their handlers.
        G_ConnectingDevices = New Dictionary(Of Integer, Integer)
        G_RecordingDevices = New Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo)
        G_DisDeviceInfos = New Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo)
        G_OSDEditing = New Dictionary(Of Integer, Integer)
        G_RecSaveAsSettingUp = New Dictionary(Of Integer, Integer)

        '菜单初始化
        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00013").GetText())
        sw.Start()
        CtlMenus1.Init()
        sw.Stop()
        Application.DoEvents()
        SysUtility.ClsLog.WriteLog("CtlMenus1.Init take time:" & sw.ElapsedMilliseconds & "ms")
        sw.Restart()
        CtlMenus1.StartTimer()
        sw.Stop()
        SysUtility.ClsLog.WriteLog("CtlMenus1.StartTime take time:" & sw.ElapsedMilliseconds & "ms")
        Application.DoEvents()

        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00014").GetText())
        ' Wait form progress climbs through 40, 50, 60 and 90 to 100 as the steps finish. The
        ' message texts come from language units 00013 to 00022.
        G_FormWait.ProgressValue = 40

        '监控点管理画面初始化
        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00015").GetText())
        sw.Restart()
        CtlMonitorPoints1.Init()
        sw.Stop()
        SysUtility.ClsLog.WriteLog("CtlMonitorPoints1.Init take time:" & sw.ElapsedMilliseconds & "ms")
        Application.DoEvents()

        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00016").GetText())
        G_FormWait.ProgressValue = 50
        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00017").GetText())

        '客户端设置画面初始化
        sw.Restart()
        CtlConfig1.Init()
        ' CtlStoragePlan1.Init is timed together with CtlConfig1.Init, so one log entry covers
        ' both.
        CtlStoragePlan1.Init()
        sw.Stop()
        SysUtility.ClsLog.WriteLog("CtlConfig1.Init take time:" & sw.ElapsedMilliseconds & "ms")
        Application.DoEvents()

        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00018").GetText())
        G_FormWait.ProgressValue = 60
        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00019").GetText())

        '本地回放初始化
        sw.Restart()
        CtlLocalPlayBack1.Init()
        sw.Stop()
        SysUtility.ClsLog.WriteLog("CtlVLCPlayer1.Init take time:" & sw.ElapsedMilliseconds & "ms")
        Application.DoEvents()

        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00020").GetText())
        G_FormWait.ProgressValue = 90
        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00021").GetText())

        '监控器初始化
        sw.Restart()
        ' Four windows matches m_nTotalWnd, the limit Connect checks against.
        CtlMonitors1.MonitorCount = 4
        sw.Stop()
        SysUtility.ClsLog.WriteLog("CtlMonitors1.MonitorCount=4 take time:" & sw.ElapsedMilliseconds & "ms")
        Application.DoEvents()
        G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00022").GetText())
        G_FormWait.ProgressValue = 100

        ' Runs after every child control has been initialised, because it calls SetLang on each of
        ' them. It also overwrites the title that SetTitle set earlier.
        SetLang()
        Application.DoEvents()
        G_FormWait.Visible = False

        ' Highlights the first monitor window. m_nCurIndex is still -1 at this point, so no
        ' previous page is redrawn.
        SetActiveWnd(0)

        ' After these two calls, each tab control holds exactly one page: the monitors page and
        ' the user list page.
        SetTabMainDisplay(TpMonitors)
        SetTabUserManagerDisplay(TpUserList)

        '启动存储计划线程
        m_StoPlanBW = New BackgroundWorker
        ' The first run of the storage plan loop. RunWorkerCompleted calls RunWorkerAsync again at
        ' its end, so the cycle continues for the life of the form.
        m_StoPlanBW.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Title is the global title plus the logged-in user's name. A later call to SetLang replaces
    ''' Me.Text with a language-dependent name.
    ''' </summary>
    Public Sub SetTitle()
        Me.Text = G_MSG_TITLE & "-" & G_Users.CurrentLoginUser.Username
    End Sub
    ''' <summary>
    ''' Inserts tp at position 0 if it is missing, then removes every other page, so TabMain only
    ''' ever shows the page that was asked for.
    ''' </summary>
    Private Sub SetTabMainDisplay(ByVal tp As TabPage)
        If TabMain.TabPages.Contains(tp) = False Then
            TabMain.TabPages.Insert(0, tp)
        End If
        ' A copy of the list is walked, as Mono's collection skips pages removed during the walk; Mono
        ' shows the page put back only when it is selected anew.
        For Each tp1 As TabPage In TabMain.TabPages.Cast(Of TabPage).ToList()
            If tp1 IsNot tp Then
                TabMain.TabPages.Remove(tp1)
            End If
        Next
        TabMain.SelectedTab = Nothing
        TabMain.SelectedTab = tp
    End Sub
    ''' <summary>
    ''' Same single-page rule as SetTabMainDisplay, applied to the user manager's inner tab control,
    ''' which switches between the user list and the user info form.
    ''' </summary>
    Private Sub SetTabUserManagerDisplay(ByVal tp As TabPage)
        If TabUserManager.TabPages.Contains(tp) = False Then
            TabUserManager.TabPages.Insert(0, tp)
        End If
        ' A copy of the list is walked, as Mono's collection skips pages removed during the walk; Mono
        ' shows the page put back only when it is selected anew.
        For Each tp1 As TabPage In TabUserManager.TabPages.Cast(Of TabPage).ToList()
            If tp1 IsNot tp Then
                TabUserManager.TabPages.Remove(tp1)
            End If
        Next
        TabUserManager.SelectedTab = Nothing
        TabUserManager.SelectedTab = tp
    End Sub

    ''' <summary>
    ''' Attaches ReConnect to the timer before H264_DVR_Init, so a disconnect reported during
    ''' initialisation can already start the reconnect cycle. It passes 5000 and 3 to
    ''' H264_DVR_SetConnectTime. Its return value is whatever H264_DVR_Init returns. Calling this
    ''' method twice would attach ReConnect twice, making it run twice per tick.
    ''' </summary>
    Public Function InitXMSDK() As Integer
        reconnectEventHandler = New System.Timers.ElapsedEventHandler(AddressOf ReConnect)
        GC.KeepAlive(reconnectEventHandler)
        AddHandler m_TmrDisconnect.Elapsed, AddressOf ReConnect
        disCallback = AddressOf DisConnectBackCallFunc
        GC.KeepAlive(disCallback)
        Dim ret As Integer = ClsXMSDK.H264_DVR_Init(disCallback, Me.Handle)
        msgcallback = AddressOf MessCallBack
        ClsXMSDK.H264_DVR_SetDVRMessCallBack(msgcallback, Me.Handle)
        ClsXMSDK.H264_DVR_SetConnectTime(5 * 1000, 3)
        Return ret
    End Function

    ''' <summary>
    ''' Called by the native library when a session drops. It finds the device with that login ID in
    ''' G_Devices, logs it out, and queues it by DeviceID. Dictionary.Add throws if the same
    ''' DeviceID is already queued.
    ''' </summary>
    Private Sub DisConnectBackCallFunc(ByVal lLoginID As Integer, ByVal pchDVRIP As String, _
            ByVal nDVRPort As Integer, ByVal dwUser As IntPtr)
        For Each devInfo As ClsDBDevices.DBDeviceInfo In G_Devices.Devices
            If devInfo.LoginID = lLoginID Then
                ClsXMSDK.H264_DVR_Logout(lLoginID)
                SyncLock G_DisDeviceInfos
                    G_DisDeviceInfos.Add(devInfo.DeviceID, devInfo)
                End SyncLock
                Exit For
            End If
        Next
        ' The timer is started whenever the queue holds anything, even if no device matched this
        ' login ID.
        If G_DisDeviceInfos.Count > 0 Then
            m_TmrDisconnect.Enabled = True
            m_TmrDisconnect.Start()
        End If
    End Sub

    ''' <summary>
    ''' Runs on each timer tick. The queue is copied under the lock, so the disconnect callback can
    ''' add entries and this loop can remove them without breaking the enumeration.
    ''' </summary>
    Public Sub ReConnect(ByVal source As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim pending() As ClsDBDevices.DBDeviceInfo
        SyncLock G_DisDeviceInfos
            pending = G_DisDeviceInfos.Values.ToArray
        End SyncLock
        For Each devInfo As ClsDBDevices.DBDeviceInfo In pending
            Dim DeviceIP As String = devInfo.DeviceIP
            Dim DevicePort As String = devInfo.DevicePort
            Dim UserName As String = devInfo.UserName
            Dim Password As String = devInfo.Password
            Dim lLoginID As Integer
            Dim lpDeviceInfo As New ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
            Dim sErr As String = ""
            lLoginID = HCLoginDevice(DeviceIP, DevicePort, UserName, Password, lpDeviceInfo, sErr)
            ' A login ID greater than zero counts as success. The device gets its new ID, leaves
            ' the queue, and has its alarm channel set up again.
            If lLoginID > 0 Then
                devInfo.LoginID = lLoginID
                SyncLock G_DisDeviceInfos
                    G_DisDeviceInfos.Remove(devInfo.DeviceID)
                End SyncLock
                ClsXMSDK.H264_DVR_SetupAlarmChan(lLoginID)
            Else
                Dim nErr As Integer = ClsXMSDK.H264_DVR_GetLastError()
                ' The two error codes paired with the password and user messages drop the device
                ' from the queue for good, so it is not retried. A message box is shown for each.
                If nErr = -11301 Then
                    SyncLock G_DisDeviceInfos
                        G_DisDeviceInfos.Remove(devInfo.DeviceID)
                    End SyncLock
                    MessageBox.Show("Password Error")
                    Continue For
                ElseIf nErr = -11302 Then
                    SyncLock G_DisDeviceInfos
                        G_DisDeviceInfos.Remove(devInfo.DeviceID)
                    End SyncLock
                    MessageBox.Show("User Not Exist")
                    Continue For
                End If
                ' Any other failed login ends this pass and leaves later devices for the next tick.
                ' The timer keeps running.
                Exit Sub
            End If
        Next
        ' The timer stops only once the queue is empty.
        If G_DisDeviceInfos.Count = 0 Then
            m_TmrDisconnect.Enabled = False
            m_TmrDisconnect.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Returns True for every message without reading the buffer or the length.
    ''' </summary>
    Public Function DealwithAlarm(ByVal lDevcID As Integer, ByVal pBuf As String, ByVal dwLen As UInteger) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Draws the previous page as inactive only when there was one and it differs from nIndex. It
    ''' then always draws the active page, so Paint calls this method with an unchanged index just
    ''' to redraw.
    ''' </summary>
    Public Sub SetActiveWnd(ByVal nIndex As Integer)
        If (-1 <> m_nCurIndex) AndAlso (m_nCurIndex <> nIndex) Then
            CtlMonitors1.DrawActivePage(False)
        End If
        If (m_nCurIndex <> nIndex) Then
            m_nCurIndex = nIndex
        End If
        CtlMonitors1.DrawActivePage(True)
    End Sub

    ''' <summary>
    ''' Logs the device in first if it has no login ID yet (LoginID &lt;= 0). It then picks the
    ''' target window: nWndIndex when it is 0 or more, otherwise the current window. Example:
    ''' nWndIndex -1 with m_nCurIndex 2 gives window 2, which is below 4. Every path returns 0.
    ''' </summary>
    Public Function Connect(ByRef pDev As DEVICE_INFO, ByVal nChannel As Int32, ByVal nWndIndex As Int32) As Integer
        Dim iRet As Integer = 0
        Dim nWnd As Integer
        Dim lLoginID As Integer
        If pDev.LoginID <= 0 Then
            lLoginID = H264DVRLogin(pDev)
            If lLoginID <= 0 Then
                ' The password error code gets its own message. Any other login failure is
                ' reported as not found.
                If ClsXMSDK.H264_DVR_GetLastError() = -11301 Then
                    MessageBox.Show("Error.PwdErr")
                Else
                    MessageBox.Show("Error.NotFound")
                End If
                Return iRet
            End If
            ' pDev is passed ByRef, so the new login ID is written back into the caller's
            ' DEVICE_INFO.
            pDev.LoginID = lLoginID
            ClsXMSDK.H264_DVR_SetupAlarmChan(lLoginID)
        End If

        nWnd = m_nCurIndex
        If (nWndIndex >= 0) Then
            nWnd = nWndIndex
        End If

        If nWnd >= m_nTotalWnd Then
            Return iRet
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Repaints the active page highlight each time the form paints, using the unchanged current
    ''' index.
    ''' </summary>
    Private Sub FrmMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles Me.Paint
        SetActiveWnd(m_nCurIndex)
    End Sub

    ''' <summary>
    ''' Escape only acts while m_IsFullScreen is set. m_FullScreenControl decides which of the two
    ''' controls is asked to leave full screen.
    ''' </summary>
    Private Sub FrmMain_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            If m_IsFullScreen Then
                If m_FullScreenControl Is CtlLocalPlayBack1 Then
                    CtlLocalPlayBack1.SetFullScreen(False)
                ElseIf m_FullScreenControl Is CtlMonitors1 Then
                    CtlMonitors1.SetFullScreen(False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancelling when SignOut returns False keeps the window open if the user declines either
    ''' confirmation prompt.
    ''' </summary>
    Private Sub FrmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If SignOut() = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Two prompts must both be answered Yes: the sign-out question, then CheckAllMonitorsClosed.
    ''' Only then are all devices logged out, the reconnect timer stopped, the SDK disposed,
    ''' playback stopped and the database closed. Returns True only on that path.
    ''' </summary>
    Private Function SignOut() As Boolean
        If SysMsgBox(G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("000").GetText(), _
                        SysMsgBoxStyle.vbYesNo, G_MSG_TITLE) = SysMsgBoxResult.vbYes Then
            If CheckAllMonitorsClosed() = True Then   '检查是否所有监控器都关闭了
                G_FormWait.SetTitle(G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("001").GetText())
                G_FormWait.Visible = True

                G_FormWait.SetMsg(G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("002").GetText())
                For Each de As ClsDBDevices.DBDeviceInfo In G_Devices.Devices
                    ClsHCNetSDK.NET_DVR_Logout(de.LoginID)
                Next
                ' Stopping the timer here ends further reconnect attempts before DisposeHCNetSDK
                ' tears the SDK down.
                m_TmrDisconnect.Stop()
                DisposeHCNetSDK()
                CtlLocalPlayBack1.LocalStop()

                G_FormWait.SetMsg(G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("003").GetText())
                G_FormWait.Visible = False

                G_DBWorker.CloseDB()
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' If no monitor is previewing, returns True without asking. Otherwise the prompt text has
    ''' "#x#" replaced by the preview count; for example, 3 previews puts "3" in its place. Yes
    ''' closes every monitor and returns True, and No returns False.
    ''' </summary>
    Private Function CheckAllMonitorsClosed() As Boolean
        If CtlMonitors1.MonitorPreviewingCount > 0 Then
            If SysMsgBox(Replace(G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("004").GetText(), _
                            "#x#", CtlMonitors1.MonitorPreviewingCount), SysMsgBoxStyle.vbYesNo, G_MSG_TITLE) = SysMsgBoxResult.vbYes Then
                G_FormWait.SetTitle(G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("005").GetText())
                CtlMonitors1.AllMonitorsClose()
                Return True
            Else
                Return False
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Runs after a normal close. The SignOut menu path ends the process with End instead and calls
    ''' UninstallNPF itself.
    ''' </summary>
    Private Sub FrmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        UninstallNPF()
    End Sub

    ''' <summary>
    ''' Init runs before Device and LoginID are assigned, so the control is reset first and then
    ''' bound to the chosen device.
    ''' </summary>
    Private Sub LoadDeviceConfig(ByRef devInfo As ClsDBDevices.DBDeviceInfo)
        CtlDeviceConfig1.Init()
        CtlDeviceConfig1.Device = devInfo
        CtlDeviceConfig1.LoginID = devInfo.LoginID
    End Sub

    ''' <summary>
    ''' Works as a toggle on the selected monitor. If it is idle (no device, or PlayHandle -1),
    ''' preview starts. If it already shows this DeviceID, preview stops. If it shows another
    ''' device, that preview stops and this one starts. Only DeviceID is compared, not the channel.
    ''' </summary>
    Private Sub MonitorPreview(ByRef devInfo As ClsDBDevices.DBDeviceInfo, streamType As Integer)
        If IsNothing(CtlMonitors1.SelectedMonitor.Device) OrElse CtlMonitors1.SelectedMonitor.PlayHandle = -1 Then
            CtlMonitors1.ConnectRealPlay(devInfo, devInfo.Channel, streamType)
        Else
            If CtlMonitors1.SelectedMonitor.Device.DeviceID = devInfo.DeviceID Then
                CtlMonitors1.SelectedMonitor.StopRealPlay()
            Else
                CtlMonitors1.SelectedMonitor.StopRealPlay()
                CtlMonitors1.ConnectRealPlay(devInfo, devInfo.Channel, streamType)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Syncs the menu with the newly connected monitor so menu actions target it.
    ''' G_ConnectingDevices counts open previews per device: two monitors on device 7 give a count
    ''' of 2.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorConnected(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorConnected
        Dim rIndex As Integer = 0
        CtlMenus1.SelectedDevice = devInfo
        CtlMenus1.SelectedMonitorDevice = devInfo
        CtlMenus1.SelectedMonitorPlayHandle = CtlMonitors1.Monitors(index).PlayHandle
        CtlMenus1.SetStreamDelay(CtlMonitors1.Monitors(index).StreamType, CtlMonitors1.Monitors(index).DelayTime)

        '增加连接设备
        SyncLock G_ConnectingDevices
            If G_ConnectingDevices.ContainsKey(devInfo.DeviceID) Then
                G_ConnectingDevices(devInfo.DeviceID) += 1
            Else
                G_ConnectingDevices.Add(devInfo.DeviceID, 1)
            End If
        End SyncLock
        ' Each event inserts a new row at index 0 and scrolls to it, so the newest entry is always
        ' at the top of the grid.
        CDgvMain.Rows.Insert(rIndex, New Object() {""})
        Dim row As DataGridViewRow = CDgvMain.Rows(rIndex)
        row.Cells(colType.Name).Value = G_LangWK.GetUnit("commons").GetUnit("video").GetText()
        row.Cells(colDate.Name).Value = Now()
        row.Cells(colDeviceName.Name).Value = devInfo.DeviceName
        row.Cells(colChannelNo.Name).Value = devInfo.Channel
        row.Cells(colUserName.Name).Value = devInfo.UserName
        row.Cells(colRemarks.Name).Value = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("008").GetText()
        CDgvMain.FirstDisplayedScrollingRowIndex = rIndex
        CDgvMain.ClearSelection()
    End Sub

    ''' <summary>
    ''' Handles a delayed preview the same way as a new connection, including adding 1 to the
    ''' device's count. Only the remark text differs.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorDelayed(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorDelayed
        Dim rIndex As Integer = 0
        CtlMenus1.SelectedDevice = devInfo
        CtlMenus1.SelectedMonitorDevice = devInfo
        CtlMenus1.SelectedMonitorPlayHandle = CtlMonitors1.Monitors(index).PlayHandle
        CtlMenus1.SetStreamDelay(CtlMonitors1.Monitors(index).StreamType, CtlMonitors1.Monitors(index).DelayTime)

        '更新连接设备
        SyncLock G_ConnectingDevices
            If G_ConnectingDevices.ContainsKey(devInfo.DeviceID) Then
                G_ConnectingDevices(devInfo.DeviceID) += 1
            Else
                G_ConnectingDevices.Add(devInfo.DeviceID, 1)
            End If
        End SyncLock
        CDgvMain.Rows.Insert(rIndex, New Object() {""})
        Dim row As DataGridViewRow = CDgvMain.Rows(rIndex)
        row.Cells(colType.Name).Value = G_LangWK.GetUnit("commons").GetUnit("video").GetText()
        row.Cells(colDate.Name).Value = Now()
        row.Cells(colDeviceName.Name).Value = devInfo.DeviceName
        row.Cells(colChannelNo.Name).Value = devInfo.Channel
        row.Cells(colUserName.Name).Value = devInfo.UserName
        row.Cells(colRemarks.Name).Value = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("021").GetText()
        CDgvMain.FirstDisplayedScrollingRowIndex = rIndex
        CDgvMain.ClearSelection()
    End Sub

    ''' <summary>
    ''' Lowers the device's preview count and removes the entry when it reaches 0 or below. Example:
    ''' a count of 2 drops to 1, then the next close removes the key. An unknown device is ignored.
    ''' The menu loses its selected device only if that device is the one that closed.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorClosed(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorClosed
        Dim rIndex As Integer = 0

        '更新连接设备
        SyncLock G_ConnectingDevices
            If G_ConnectingDevices.ContainsKey(devInfo.DeviceID) Then
                G_ConnectingDevices(devInfo.DeviceID) -= 1
                If G_ConnectingDevices(devInfo.DeviceID) <= 0 Then
                    G_ConnectingDevices.Remove(devInfo.DeviceID)
                End If
            End If
        End SyncLock
        
        CDgvMain.Rows.Insert(rIndex, New Object() {""})
        Dim row As DataGridViewRow = CDgvMain.Rows(rIndex)
        row.Cells(colType.Name).Value = G_LangWK.GetUnit("commons").GetUnit("video").GetText()
        row.Cells(colDate.Name).Value = Now()
        row.Cells(colDeviceName.Name).Value = devInfo.DeviceName
        row.Cells(colChannelNo.Name).Value = devInfo.Channel
        row.Cells(colUserName.Name).Value = devInfo.UserName
        row.Cells(colRemarks.Name).Value = G_LangWK.GetUnit("commons").GetUnit("disconnect").GetText()
        CDgvMain.FirstDisplayedScrollingRowIndex = rIndex
        CDgvMain.ClearSelection()

        If IsNothing(CtlMenus1.SelectedDevice) = False Then
            If CtlMenus1.SelectedDevice.DeviceID = devInfo.DeviceID Then
                CtlMenus1.SelectedDevice = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click on the mode already shown is ignored. LogOff asks first, then closes all monitors
    ''' and playback before calling LogOff.
    ''' </summary>
    Private Sub CtlMenus1_ButtonClickedEvent(button As ctlMenus.ButtonClickEnum) Handles CtlMenus1.ButtonClickedEvent
        If m_CurrentDispMode = button Then
            Exit Sub
        End If
        If button = ctlMenus.ButtonClickEnum.LogOff Then
            If SysMsgBox(G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("006").GetText(), _
                            SysMsgBoxStyle.vbYesNo, G_MSG_TITLE) = SysMsgBoxResult.vbYes Then
                CtlMonitors1.AllMonitorsClose()
                CtlLocalPlayBack1.LocalStop()
                LogOff()
            Else
                Exit Sub
            End If
        ElseIf button = ctlMenus.ButtonClickEnum.SignOut Then
            ' End stops the process at once without raising FormClosing or FormClosed. The cleanup
            ' in SignOut and UninstallNPF are all that run, and the close prompt is not shown a
            ' second time.
            If SignOut() = True Then
                UninstallNPF()
                End
            Else
                Exit Sub
            End If
        Else
            ' Every mode change stores the previous mode in TpAbout.Tag. The About page's confirm
            ' button uses it to return to the screen that was shown before.
            TpAbout.Tag = m_CurrentDispMode
            m_CurrentDispMode = button
            SetDispMode(m_CurrentDispMode)
        End If
    End Sub

    ''' <summary>
    ''' Maps a menu button to the page it shows. System and SystemMenus_ClientConfig both open
    ''' client config. UserMenus_UserList changes nothing. Any value not listed, including the
    ''' initial -1, shows the monitors page.
    ''' </summary>
    Private Sub SetDispMode(ByVal button As ctlMenus.ButtonClickEnum)
        Select Case button
            Case ctlMenus.ButtonClickEnum.System
                SetTabMainDisplay(TpClientConfig)
            Case ctlMenus.ButtonClickEnum.SystemMenus_MonitorPoints
                SetTabMainDisplay(TpMonitorPoints)
            Case ctlMenus.ButtonClickEnum.SystemMenus_ClientConfig
                SetTabMainDisplay(TpClientConfig)
            Case ctlMenus.ButtonClickEnum.PlayBack
                SetTabMainDisplay(TpLocalPlayBack)
            Case ctlMenus.ButtonClickEnum.DeviceConfig
                SetTabMainDisplay(TpDeviceConfig)
            Case ctlMenus.ButtonClickEnum.DeviceSearch
                SetTabMainDisplay(TpDeviceSearch)
            Case ctlMenus.ButtonClickEnum.UserManager
                SetTabMainDisplay(TpUserManager)
                SetTabUserManagerDisplay(TpUserList)
                CtlUsers1.LoadUsers()
            Case ctlMenus.ButtonClickEnum.UserMenus_UserAdd
                ' Add mode clears the name and both password fields, so the form never starts with
                ' the previous user's values.
                TpUserInfo.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserInfo").GetUnit("adduser").GetText()
                CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Add
                CtlUserInfo1.Username = ""
                CtlUserInfo1.Password = ""
                CtlUserInfo1.Password1 = ""
                SetTabUserManagerDisplay(TpUserInfo)
            Case ctlMenus.ButtonClickEnum.UserMenus_UserUpdate
                TpUserInfo.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserInfo").GetUnit("modifyuser").GetText()
                ' With no user selected (ID < 0), the form is put in Normal mode and still shown,
                ' but no user is loaded into it.
                If CtlUsers1.CurrentSelectedUserID < 0 Then
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Normal
                Else
                    Dim userinfo As ClsDBUsers.DBUserInfo = CtlUsers1.CurrentSelectedUserInfo
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Update
                    CtlUserInfo1.UserInfo = userinfo
                End If
                SetTabUserManagerDisplay(TpUserInfo)
            Case ctlMenus.ButtonClickEnum.UserMenus_UserDelete
                TpUserInfo.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserInfo").GetUnit("deleteuser").GetText()
                If CtlUsers1.CurrentSelectedUserID < 0 Then
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Normal
                Else
                    Dim userinfo As ClsDBUsers.DBUserInfo = CtlUsers1.CurrentSelectedUserInfo
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Delete
                    CtlUserInfo1.UserInfo = userinfo
                End If
                SetTabUserManagerDisplay(TpUserInfo)
            Case ctlMenus.ButtonClickEnum.About
                SetTabMainDisplay(TpAbout)
            Case ctlMenus.ButtonClickEnum.StoragePlan
                SetTabMainDisplay(TpStoPlans)
            Case ctlMenus.ButtonClickEnum.ImageTool
                SetTabMainDisplay(TpImageTool)
            Case ctlMenus.ButtonClickEnum.UserMenus_UserList
            Case Else
                SetTabMainDisplay(TpMonitors)
        End Select
    End Sub

    Private Sub CtlMenus1_SavePointsDevicesEvent() Handles CtlMenus1.SavePointsDevicesEvent
    End Sub

    ''' <summary>
    ''' What a device click does depends on the current screen. In playback it lists recordings from
    ''' the record folder, in device config it loads that device's settings, and on every other
    ''' screen it toggles a live preview. Each branch logs the IP and login ID.
    ''' </summary>
    Private Sub CtlMenus1_DeviceSelectedEvent(devInfo As ClsDBDevices.DBDeviceInfo, streamType As Integer) Handles CtlMenus1.DeviceSelectedEvent
        Select Case m_CurrentDispMode
            Case ctlMenus.ButtonClickEnum.PlayBack
                SysUtility.ClsLog.WriteLog(devInfo.DeviceIP & " CtlLocalPlayBackList1.Init, LoginID=" & devInfo.LoginID)
                CtlLocalPlayBackList1.Init(devInfo, G_Config.RecordFolder)
            Case ctlMenus.ButtonClickEnum.DeviceConfig
                SysUtility.ClsLog.WriteLog(devInfo.DeviceIP & " LoadDeviceConfig, LoginID=" & devInfo.LoginID)
                LoadDeviceConfig(devInfo)
            Case Else
                SysUtility.ClsLog.WriteLog(devInfo.DeviceIP & " MonitorPreview, LoginID=" & devInfo.LoginID)
                MonitorPreview(devInfo, streamType)
        End Select
    End Sub

    ''' <summary>
    ''' Passes the delayed preview request straight to the selected monitor.
    ''' </summary>
    Private Sub CtlMenus1_DelayPreviewEvent(devInfo As ClsDBDevices.DBDeviceInfo, streamType As Integer, delayTime As Integer) Handles CtlMenus1.DelayPreviewEvent
        CtlMonitors1.SelectedMonitor.DelayPreview(devInfo, streamType, delayTime)
    End Sub

    ''' <summary>
    ''' After monitor points are saved, the device lists in the menu and in the storage plan screen
    ''' are rebuilt so both show the saved set.
    ''' </summary>
    Private Sub CtlMonitorPoints1_SavePointsDevicesEvent() Handles CtlMonitorPoints1.SavePointsDevicesEvent
        CtlMenus1.InitMonitorPoints()
        CtlStoragePlan1.InitMonitorPoints()
    End Sub

    ''' <summary>
    ''' Copies the selected monitor's device, play handle, stream type and delay into the menu. The
    ''' device can be Nothing for an idle monitor.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorSelected(index As Integer) Handles CtlMonitors1.MonitorSelected
        CtlMenus1.SelectedDevice = CtlMonitors1.SelectedMonitor.Device
        CtlMenus1.SelectedMonitorDevice = CtlMonitors1.SelectedMonitor.Device
        CtlMenus1.SelectedMonitorPlayHandle = CtlMonitors1.SelectedMonitor.PlayHandle
        CtlMenus1.SetStreamDelay(CtlMonitors1.SelectedMonitor.StreamType, CtlMonitors1.SelectedMonitor.DelayTime)
    End Sub

    ''' <summary>
    ''' After client settings are confirmed, the menu reloads its custom presets and texts, and the
    ''' status bar shows message 020.
    ''' </summary>
    Private Sub CtlConfig1_OKButtonClicked() Handles CtlConfig1.OKButtonClicked
        CtlMenus1.InitCustomPresets()
        CtlMenus1.SetLang()
        TsslblMsg.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("020").GetText()
    End Sub

    Private Sub CtlSADPList1_AddDeviceToClientEvent(ip As String, port As Integer) Handles CtlSADPList1.AddDeviceToClientEvent
        CtlMonitorPoints1.AddDeviceToClient(ip, port)
    End Sub

    ''' <summary>
    ''' The status message starts with the device's MAC address, followed by message 017 or 019
    ''' depending on whether the change succeeded.
    ''' </summary>
    Private Sub CtlSADPList1_DeviceModifiedEvent(macAddress As String, devNetParam As ClsSADP.SADP_DEV_NET_PARAM, modifiedSuccess As Boolean) Handles CtlSADPList1.DeviceModifiedEvent
        If modifiedSuccess Then
            TsslblMsg.Text = macAddress & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("017").GetText()
        Else
            TsslblMsg.Text = macAddress & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("019").GetText()
        End If
    End Sub

    ''' <summary>
    ''' Used to move status updates onto the UI thread when monitor events arrive from another
    ''' thread.
    ''' </summary>
    Private Delegate Sub SetTsslblMsgDelegate(text As String, tag As Object)
    ''' <summary>
    ''' Invoke blocks until the UI thread has set the text. The picture path goes into the label's
    ''' Tag, so clicking the label opens it.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorPictureCapturedEvent(picPath As String, msg As String) Handles CtlMonitors1.MonitorPictureCapturedEvent
        If Me.InvokeRequired Then
            Dim d As New SetTsslblMsgDelegate(AddressOf SetTsslblMsg)
            Me.Invoke(d, New Object() {msg, picPath})
        Else
            SetTsslblMsg(msg, picPath)
        End If
    End Sub

    Private Sub CtlMonitors1_MonitorRecordSavedEvent(recFolder As String, msg As String) Handles CtlMonitors1.MonitorRecordSavedEvent
        If Me.InvokeRequired Then
            Dim d As New SetTsslblMsgDelegate(AddressOf SetTsslblMsg)
            Me.Invoke(d, New Object() {msg, recFolder})
        Else
            SetTsslblMsg(msg, recFolder)
        End If
    End Sub

    ''' <summary>
    ''' Text longer than 100 characters is cut to the first 100 and followed by "..."; a
    ''' 130-character message shows as 103 characters. The Tag keeps the full path.
    ''' </summary>
    Private Sub SetTsslblMsg(ByVal text As String, ByVal tag As Object)
        If Len(text) > 100 Then
            TsslblMsg.Text = Mid(text, 1, 100) & "..."
        Else
            TsslblMsg.Text = text
        End If
        TsslblMsg.Tag = tag
    End Sub

    ''' <summary>
    ''' Clears the status text and its Tag once the counter passes 3, which is on the fourth tick
    ''' after the last text change. TsslblMsg_TextChanged resets the counter.
    ''' </summary>
    Private Sub TmrMain_Tick(sender As Object, e As EventArgs) Handles TmrMain.Tick
        m_ShowMsgTimes = m_ShowMsgTimes + 1
        If m_ShowMsgTimes > 3 Then
            TsslblMsg.Text = String.Empty
            TsslblMsg.Tag = Nothing
            m_ShowMsgTimes = 0
        End If
    End Sub

    Private Sub TsslblMsg_TextChanged(sender As Object, e As EventArgs) Handles TsslblMsg.TextChanged
        m_ShowMsgTimes = 0
    End Sub

    ''' <summary>
    ''' Playback starts only if OpenFile reports success.
    ''' </summary>
    Private Sub CtlLocalPlayBackList1_SelectedVideoFileEvent(videoFilePath As String) Handles CtlLocalPlayBackList1.SelectedVideoFileEvent
        If CtlLocalPlayBack1.OpenFile(videoFilePath) = True Then
            CtlLocalPlayBack1.LocalPlay()
        End If
    End Sub

    ''' <summary>
    ''' Full screen moves the playback control off its tab page and onto the form itself, then hides
    ''' the tabs, menu and status strip so it fills the window. Setting Normal before Maximized
    ''' makes the second assignment a real change even when the window was already maximised, so it
    ''' maximises again without a border.
    ''' </summary>
    Private Sub CtlLocalPlayBack1_SetFullScreenEvent(isFullScreen As Boolean) Handles CtlLocalPlayBack1.SetFullScreenEvent
        m_IsFullScreen = isFullScreen
        m_FullScreenControl = CtlLocalPlayBack1
        If isFullScreen Then
            TabMain.Visible = False
            CtlMenus1.Visible = False
            SsMain.Visible = False
            If TpLocalPlayBack.Controls.Contains(CtlLocalPlayBack1) Then
                TpLocalPlayBack.Controls.Remove(CtlLocalPlayBack1)
            End If
            If Me.Controls.Contains(CtlLocalPlayBack1) = False Then
                Me.Controls.Add(CtlLocalPlayBack1)
            End If
            m_LastFormBorderStyle = Me.FormBorderStyle
            m_LastFormWindowState = Me.WindowState
            Me.FormBorderStyle = FormBorderStyle.None
            Me.WindowState = FormWindowState.Normal
            Me.WindowState = FormWindowState.Maximized
        Else
            If Me.Controls.Contains(CtlLocalPlayBack1) Then
                Me.Controls.Remove(CtlLocalPlayBack1)
            End If
            If TpLocalPlayBack.Controls.Contains(CtlLocalPlayBack1) = False Then
                TpLocalPlayBack.Controls.Add(CtlLocalPlayBack1)
                ' The list is sent behind the player, because docked controls lay out according to
                ' z-order in WinForms.
                CtlLocalPlayBackList1.SendToBack()
            End If
            TpLocalPlayBack.BringToFront()
            Me.FormBorderStyle = m_LastFormBorderStyle
            Me.WindowState = m_LastFormWindowState
        End If
        ' Visibility is set again after both branches, so leaving full screen shows the tabs, menu
        ' and status strip again.
        TabMain.Visible = Not isFullScreen
        CtlMenus1.Visible = Not isFullScreen
        SsMain.Visible = Not isFullScreen
    End Sub

    ''' <summary>
    ''' Same move-and-hide sequence as the playback full screen handler, applied to the monitor grid
    ''' and the TpMonitors page.
    ''' </summary>
    Private Sub CtlMonitors1_SetFullScreenEvent(isFullScreen As Boolean) Handles CtlMonitors1.SetFullScreenEvent
        m_IsFullScreen = isFullScreen
        m_FullScreenControl = CtlMonitors1
        If isFullScreen Then
            TabMain.Visible = False
            CtlMenus1.Visible = False
            SsMain.Visible = False
            If TpMonitors.Controls.Contains(CtlMonitors1) Then
                TpMonitors.Controls.Remove(CtlMonitors1)
            End If
            If Me.Controls.Contains(CtlMonitors1) = False Then
                Me.Controls.Add(CtlMonitors1)
            End If
            m_LastFormBorderStyle = Me.FormBorderStyle
            m_LastFormWindowState = Me.WindowState
            Me.FormBorderStyle = FormBorderStyle.None
            Me.WindowState = FormWindowState.Normal
            Me.WindowState = FormWindowState.Maximized
        Else
            If Me.Controls.Contains(CtlMonitors1) Then
                Me.Controls.Remove(CtlMonitors1)
            End If
            If TpMonitors.Controls.Contains(CtlMonitors1) = False Then
                TpMonitors.Controls.Add(CtlMonitors1)
                CtlMonitors1.BringToFront()
            End If

            Me.FormBorderStyle = m_LastFormBorderStyle
            Me.WindowState = m_LastFormWindowState
        End If
        TabMain.Visible = Not isFullScreen
        CtlMenus1.Visible = Not isFullScreen
        SsMain.Visible = Not isFullScreen
    End Sub

    ''' <summary>
    ''' The Tag holds a picture path or recording folder set by the capture and record events.
    ''' Process.Start opens it with the shell's associated program.
    ''' </summary>
    Private Sub TsslblMsg_Click(sender As Object, e As EventArgs) Handles TsslblMsg.Click
        If TsslblMsg.Tag IsNot Nothing Then
            Process.Start(CStr(TsslblMsg.Tag))
        End If
    End Sub

    ''' <summary>
    ''' CR and LF are stripped from the SDK error text so the status bar stays on one line. The
    ''' message reads "preset N result", and failures add the error in parentheses. Actions other
    ''' than set, clear and goto leave the status unchanged.
    ''' </summary>
    Private Sub CtlMenus1_PTZPresetEvent(presetIndex As Integer, presetAction As CtlPTZ.PresetActionEnum, success As Boolean, errorMsg As String) Handles CtlMenus1.PTZPresetEvent
        Dim msg As String = G_LangWK.GetUnit("commons").GetUnit("preset").GetText()
        errorMsg = Replace(errorMsg, vbLf, "")
        errorMsg = Replace(errorMsg, vbCr, "")
        errorMsg = Replace(errorMsg, vbLf, "")
        If presetAction = CtlPTZ.PresetActionEnum.SET_PRESET Then
            If success Then
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("010").GetText()
            Else
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("011").GetText() & "(" & errorMsg & ")"
            End If
        ElseIf presetAction = CtlPTZ.PresetActionEnum.CLE_PRESET Then
            If success Then
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("012").GetText()
            Else
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("013").GetText() & "(" & errorMsg & ")"
            End If
        ElseIf presetAction = CtlPTZ.PresetActionEnum.GOTO_PRESET Then
            If success Then
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("014").GetText()
            Else
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("015").GetText() & "(" & errorMsg & ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' The preset name is looked up in the language file by its index. Success and failure always
    ''' use messages 014 and 015, whatever presetAction is.
    ''' </summary>
    Private Sub CtlMenus1_PTZCustomPresetEvent(presetIndex As Integer, presetAction As CtlPTZ.PresetActionEnum, success As Boolean, errorMsg As String) Handles CtlMenus1.PTZCustomPresetEvent
        If success Then
            TsslblMsg.Text = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(presetIndex).GetText() & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("014").GetText()
        Else
            TsslblMsg.Text = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(presetIndex).GetText() & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("015").GetText()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when errorMsg is empty. Otherwise the user info form stays open. Add and update
    ''' both go through UpdateUser, delete goes through DeleteUser, and each then returns to the
    ''' list with the mode set to UserList.
    ''' </summary>
    Private Sub CtlUserInfo1_ButtonConfirmEvent(userinfo As ClsDBUsers.DBUserInfo, errorMsg As String) Handles CtlUserInfo1.ButtonConfirmEvent
        If String.IsNullOrEmpty(errorMsg) Then
            If CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Add Then
                TsslblMsg.Text = CtlUserInfo1.Username & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("016").GetText()
                CtlUsers1.UpdateUser(userinfo)
                SetTabUserManagerDisplay(TpUserList)
                m_CurrentDispMode = ctlMenus.ButtonClickEnum.UserMenus_UserList
            ElseIf CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Update Then
                TsslblMsg.Text = CtlUserInfo1.Username & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("017").GetText()
                CtlUsers1.UpdateUser(userinfo)
                SetTabUserManagerDisplay(TpUserList)
                m_CurrentDispMode = ctlMenus.ButtonClickEnum.UserMenus_UserList
            ElseIf CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Delete Then
                TsslblMsg.Text = CtlUserInfo1.Username & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("018").GetText()
                CtlUsers1.DeleteUser(userinfo)
                SetTabUserManagerDisplay(TpUserList)
                m_CurrentDispMode = ctlMenus.ButtonClickEnum.UserMenus_UserList
            End If
        End If
    End Sub

    ''' <summary>
    ''' Going back to the list resets the mode, so menu buttons that follow are not ignored as
    ''' repeats of the user form mode.
    ''' </summary>
    Private Sub CtlUserInfo1_ButtonCancelEvent() Handles CtlUserInfo1.ButtonCancelEvent
        SetTabUserManagerDisplay(TpUserList)
        m_CurrentDispMode = ctlMenus.ButtonClickEnum.UserMenus_UserList
    End Sub

    ''' <summary>
    ''' Returns to the mode stored in TpAbout.Tag by the last mode change. If the Tag was never set,
    ''' nothing happens.
    ''' </summary>
    Private Sub CtlAbout1_ButtonConfirmEvent() Handles CtlAbout1.ButtonConfirmEvent
        If TpAbout.Tag IsNot Nothing Then
            m_CurrentDispMode = TpAbout.Tag
            SetDispMode(m_CurrentDispMode)
        End If
    End Sub

    ''' <summary>
    ''' If overwrite is set to 1, recording monitors drop their oldest record. Otherwise, while any
    ''' monitor is recording, all monitors are closed before the modal box is shown, so the closing
    ''' does not wait on the user.
    ''' </summary>
    Private Sub CtlMenus1_FreeDiskSizeAlertEvent(size As Long) Handles CtlMenus1.FreeDiskSizeAlertEvent
        If G_Config.RecordOverwrite = 1 Then
            CtlMonitors1.IsRecordingMonitorsDeleteOldestRecord()
        Else
            If CtlMonitors1.MonitorRecordingCount > 0 Then
                Dim msg As String = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("007").GetText()
                TsslblMsg.Text = msg
                CtlMonitors1.AllMonitorsClose()

                SysMsgBox(msg, SysMsgBoxStyle.vbInformation Or SysMsgBoxStyle.vbOKOnly, G_MSG_TITLE)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same page setup as the user cases in SetDispMode, but started from the user list's own
    ''' buttons, so m_CurrentDispMode is left unchanged.
    ''' </summary>
    Private Sub CtlUsers1_UserButtonClickEvent(button As CtlUsers.UserButtonClickEnum) Handles CtlUsers1.UserButtonClickEvent
        Select Case button
            Case CtlUsers.UserButtonClickEnum.UserAdd
                TpUserInfo.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserInfo").GetUnit("adduser").GetText()
                CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Add
                CtlUserInfo1.Username = ""
                CtlUserInfo1.Password = ""
                CtlUserInfo1.Password1 = ""
                SetTabUserManagerDisplay(TpUserInfo)
            Case CtlUsers.UserButtonClickEnum.UserUpdate
                TpUserInfo.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserInfo").GetUnit("modifyuser").GetText()
                If CtlUsers1.CurrentSelectedUserID < 0 Then
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Normal
                Else
                    Dim userinfo As ClsDBUsers.DBUserInfo = CtlUsers1.CurrentSelectedUserInfo
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Update
                    CtlUserInfo1.UserInfo = userinfo
                End If
                SetTabUserManagerDisplay(TpUserInfo)
            Case CtlUsers.UserButtonClickEnum.UserDelete
                TpUserInfo.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserInfo").GetUnit("deleteuser").GetText()
                If CtlUsers1.CurrentSelectedUserID < 0 Then
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Normal
                Else
                    Dim userinfo As ClsDBUsers.DBUserInfo = CtlUsers1.CurrentSelectedUserInfo
                    CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Delete
                    CtlUserInfo1.UserInfo = userinfo
                End If
                SetTabUserManagerDisplay(TpUserInfo)
        End Select
    End Sub

    Private Sub PicMonitor1_Click(sender As Object, e As EventArgs) Handles PicMonitor25.Click, PicMonitor6.Click, PicMonitor64.Click, PicMonitor36.Click, PicMonitor16.Click, PicMonitor13.Click, PicMonitor9.Click, PicMonitor8.Click, PicMonitor4.Click, PicMonitor1.Click
        ' The window count comes from the button's name: "PicMonitor16" becomes "16", which sets
        ' 16 windows. Each handled button's name must end in digits only.
        Dim r As Integer = Replace(TryCast(sender, SysAppCtl.CtlPicButton).Name, "PicMonitor", "")
        CtlMonitors1.MonitorCount = r
    End Sub

    Private Sub TpMonitors_Resize(sender As Object, e As EventArgs) Handles TpMonitors.Resize
        ' Centres the split panel. A width of 801 with a panel of 300 gives 501 / 2 = 250.5, which
        ' converts to 250 by banker's rounding.
        PlSplitMonitors.Left = (TpMonitors.Width - PlSplitMonitors.Width) / 2
    End Sub

    ''' <summary>
    ''' Stops only the monitors showing that device with that exact play handle. Other monitors on
    ''' the same device keep playing.
    ''' </summary>
    Private Sub CtlMenus1_DeviceDisconnectedEvent(devInfo As ClsDBDevices.DBDeviceInfo, playHandle As Integer) Handles CtlMenus1.DeviceDisconnectedEvent
        For Each monitor As CtlMonitor In CtlMonitors1.Monitors
            If IsNothing(monitor.Device) = False Then
                If monitor.Device.DeviceID = devInfo.DeviceID AndAlso monitor.PlayHandle = playHandle Then
                    monitor.StopRealPlay()
                    Application.DoEvents()
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' One entry per device, however many monitors record it. The stop handler removes the entry on
    ''' the first stop for that device.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorStartRecording(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorStartRecording
        If G_RecordingDevices.ContainsKey(devInfo.DeviceID) = False Then
            G_RecordingDevices.Add(devInfo.DeviceID, devInfo)
        End If
    End Sub

    Private Sub CtlMonitors1_MonitorStopRecording(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorStopRecording
        If G_RecordingDevices.ContainsKey(devInfo.DeviceID) Then
            G_RecordingDevices.Remove(devInfo.DeviceID)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the first monitor index that started OSD editing for the device. Completion removes
    ''' the entry no matter which index completes.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorOSDEditing(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorOSDEditing
        If G_OSDEditing.ContainsKey(devInfo.DeviceID) = False Then
            G_OSDEditing.Add(devInfo.DeviceID, index)
        End If
    End Sub

    Private Sub CtlMonitors1_MonitorOSDEditingCompleted(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorOSDEditingCompleted
        If G_OSDEditing.ContainsKey(devInfo.DeviceID) Then
            G_OSDEditing.Remove(devInfo.DeviceID)
        End If
    End Sub

    ''' <summary>
    ''' Same one-entry-per-device rule as the OSD dictionary, tracking devices whose save-as setup
    ''' is open.
    ''' </summary>
    Private Sub CtlMonitors1_MonitorRecSaveAsSettingUp(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorRecSaveAsSettingUp
        If G_RecSaveAsSettingUp.ContainsKey(devInfo.DeviceID) = False Then
            G_RecSaveAsSettingUp.Add(devInfo.DeviceID, index)
        End If
    End Sub

    Private Sub CtlMonitors1_MonitorRecSaveAsSettingUpCompleted(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitors1.MonitorRecSaveAsSettingUpCompleted
        If G_RecSaveAsSettingUp.ContainsKey(devInfo.DeviceID) Then
            G_RecSaveAsSettingUp.Remove(devInfo.DeviceID)
        End If
    End Sub

    Private Sub CtlMonitors1_MonitorPromptMsgEvent(msg As String) Handles CtlMonitors1.MonitorPromptMsgEvent
        TsslblMsg.Text = msg
    End Sub

    ''' <summary>
    ''' Sets the window title by language; every language except English gets the same Chinese name.
    ''' This replaces the user name title from SetTitle.
    ''' </summary>
    Public Sub SetLang()
        If G_LangWK.CurrentLangID = ModLang.LangEnum.EN Then
            Me.Text = "Sample Optics"
        ElseIf G_LangWK.CurrentLangID = ModLang.LangEnum.CN_S Then
            Me.Text = "示例光电"
        Else
            Me.Text = "示例光电"
        End If
        '一级标签
        TpMonitors.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpMonitors").GetText()
        TpDeviceSearch.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpDeviceSearch").GetText()
        TpDeviceConfig.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpDeviceConfig").GetText()
        TpMonitorPoints.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpMonitorPoints").GetText()
        TpClientConfig.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpClientConfig").GetText()
        ' The local playback page takes its caption from the language key TpVLCPlayer.
        TpLocalPlayBack.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpVLCPlayer").GetText()
        TpUserManager.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetText()
        TpStoPlans.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpStoPlans").GetText()

        '二级标签
        TpUserList.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserList").GetText()
        TpUserInfo.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpUserManager").GetUnit("TpUserInfo").GetText()
        TpAbout.Text = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("TabMain").GetUnit("TpAbout").GetText()
        ' Headers are looked up by each column's Name, so renaming a grid column needs a matching
        ' language entry.
        For Each col As DataGridViewColumn In CDgvMain.Columns
            col.HeaderText = G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("CDgvMain").GetUnit(col.Name).GetText()
        Next

        CtlMenus1.SetLang()
        CtlMonitorPoints1.SetLang()
        CtlMonitors1.SetLang()
        CtlLocalPlayBack1.SetLang()
        CtlLocalPlayBack1.SetLang()
        CtlLocalPlayBackList1.SetLang()
        CtlConfig1.SetLang()
        CtlSADPList1.SetLang()
        CtlSADPList3.SetLang()
        CtlUsers1.SetLang()
        CtlUserInfo1.SetLang()
        CtlAbout1.SetLang()
        CtlStoragePlan1.SetLang()

        G_FormWait.SetLang()

        BtnConfirm.Text = G_LangWK.GetUnit("commons").GetUnit("confirm").GetText()
        BtnCancel.Text = G_LangWK.GetUnit("commons").GetUnit("cancel").GetText()
    End Sub

    Private Sub BtnConfirm_Click(sender As Object, e As EventArgs) Handles BtnConfirm.Click
        CtlUserInfo1.ConfirmClick()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        CtlUserInfo1.CancelClick()
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. It prunes capture actions that have gone stale, then adds actions
    ''' whose day and time match now. timeNow is the time as HHmmss digits; for example, 14:05:09
    ''' becomes 140509 and is compared numerically with the HHmmss action times.
    ''' </summary>
    Private Sub m_StoPlanBW_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles m_StoPlanBW.DoWork
        Dim planInfo As ClsPlans.PlanInfo
        Dim planDates As ObjectModel.Collection(Of ClsPlanDates.PlanDateInfo)
        Dim planDateInfo As ClsPlanDates.PlanDateInfo
        Dim planActions As ObjectModel.Collection(Of ClsPlanActions.PlanActionInfo)
        Dim planActionInfo As ClsPlanActions.PlanActionInfo
        Dim timeNow As Long = Format(Now, "HHmmss")
        Dim connecting() As Integer
        ' Device IDs are copied under the lock because UI handlers change G_ConnectingDevices
        ' while this runs.
        SyncLock G_ConnectingDevices
            connecting = G_ConnectingDevices.Keys.ToArray
        End SyncLock

        '移除已完成的计划
        For Each deviceID As Integer In connecting
            If m_StoPlanActions0.ContainsKey(deviceID) Then
                planActionInfo = m_StoPlanActions0(deviceID)
                planDateInfo = G_Plans.PlanDates.GetPlanDateInfo(planActionInfo.PlanDateID)
                planInfo = G_Plans.GetPlanInfo(planDateInfo.PlanID)
                ' AndAlso binds tighter than OrElse. So the action is dropped when the plan is
                ' disabled, when the status is neither 11 nor 111, when the date does not match
                ' today, or when now is before the start or after the end. Devices not in the
                ' connecting list keep their entries.
                If planInfo.PlanEnabled <> 1 OrElse planDateInfo.PlanDateStatus <> 11 AndAlso planDateInfo.PlanDateStatus <> 111 OrElse _
                        (CLng(planDateInfo.PlanDate) <> 0 AndAlso CLng(planDateInfo.PlanDate) <> Weekday(Now, FirstDayOfWeek.Monday) AndAlso _
                        planDateInfo.PlanDate <> Date2yyyyMMdd(Now) OrElse _
                        CLng(planActionInfo.ActionStartTime) > timeNow OrElse _
                        CLng(planActionInfo.ActionEndTime) < timeNow) Then

                    m_StoPlanActions0.Remove(deviceID)
                End If
            End If
        Next

        '添加新计划
        For Each deviceID As Integer In connecting
            ' A device whose plan lookup returns Nothing is skipped.
            planInfo = G_Plans.GetPlanInfo(deviceID, True)
            If IsNothing(planInfo) = False Then
                planDates = planInfo.PlanDates(planInfo.PlanType)

                For Each planDateInfo In planDates

                    '检查在设定的日期下
                    If CLng(planDateInfo.PlanDate) = 0 OrElse CLng(planDateInfo.PlanDate) = Weekday(Now, FirstDayOfWeek.Monday) OrElse planDateInfo.PlanDate = Date2yyyyMMdd(Now) Then

                        '检查录像—周期启用
                        If planDateInfo.PlanDateStatus = 11 OrElse planDateInfo.PlanDateStatus = 111 Then
                            planActions = planDateInfo.PlanActions(0)
                            '检查在设定的时间段下
                            For Each planActionInfo In planActions
                                If CLng(planActionInfo.ActionStartTime) <= timeNow AndAlso CLng(planActionInfo.ActionEndTime) >= timeNow Then
                                    ' An existing entry is kept, so its ActionLastTime is
                                    ' preserved between passes. The first action found in its time
                                    ' window wins.
                                    If m_StoPlanActions0.ContainsKey(deviceID) = False Then
                                        m_StoPlanActions0.Add(deviceID, planActionInfo)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        '检查录像—计划启用
                        If planDateInfo.PlanDateStatus = 101 OrElse planDateInfo.PlanDateStatus = 111 Then
                            planActions = planDateInfo.PlanActions(1)
                            '检查在设定的时间段下
                            For Each planActionInfo In planActions
                                If CLng(planActionInfo.ActionStartTime) <= timeNow AndAlso CLng(planActionInfo.ActionEndTime) >= timeNow Then
                                    If m_StoPlanActions1.ContainsKey(deviceID) = False Then
                                        m_StoPlanActions1.Add(deviceID, planActionInfo)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Acts on what DoWork collected: it captures pictures and starts or stops planned recordings,
    ''' using Invoke when CtlMonitors1 needs its own thread. At the end it restarts the worker.
    ''' </summary>
    Private Sub m_StoPlanBW_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_StoPlanBW.RunWorkerCompleted
        Dim planDateInfo As ClsPlanDates.PlanDateInfo
        Dim planActionInfo As ClsPlanActions.PlanActionInfo
        Dim timeNow As Long
        
        '抓图
        For Each deviceID As Integer In m_StoPlanActions0.Keys.ToArray
            planActionInfo = m_StoPlanActions0(deviceID)
            ' A capture is due when it has never run or when at least ActionInterval seconds have
            ' passed since the last one; with an interval of 60, that is once a minute at most.
            If planActionInfo.ActionLastTime = Nothing OrElse DateDiff(DateInterval.Second, planActionInfo.ActionLastTime, Now) >= planActionInfo.ActionInterval Then
                ' ActionOrder is a comma list. Each numeric item is sent in order as a PTZ preset
                ' before the picture is taken, and other items are skipped.
                Dim actions() As String = Split(planActionInfo.ActionOrder, ",")
                For Each action As String In actions
                    If IsNumeric(action) Then
                        If CtlMonitors1.InvokeRequired Then
                            Me.Invoke(New CtlMonitors.PTZPresetDelegate(AddressOf CtlMonitors1.PTZPreset), New Object() {deviceID, CInt(action)})
                        Else
                            CtlMonitors1.PTZPreset(deviceID, action)
                        End If
                        Application.DoEvents()
                    End If
                Next

                If CtlMonitors1.InvokeRequired Then
                    Me.Invoke(New CtlMonitors.CapturePictureDelegate(AddressOf CtlMonitors1.CapturePicture), New Object() {deviceID})
                Else
                    CtlMonitors1.CapturePicture(deviceID)
                    Application.DoEvents()
                End If
                ' An interval of 0 sets the last time to today's end time, so DateDiff stays
                ' negative until the window ends. Example: end 180000 at 10:00 gives -28800
                ' seconds, so the capture runs once per window.
                If planActionInfo.ActionInterval = 0 Then
                    planActionInfo.ActionLastTime = yyyyMMddHHmmss2Date(Format(Now, "yyyyMMdd") & planActionInfo.ActionEndTime)
                Else
                    planActionInfo.ActionLastTime = Now
                End If
            End If
        Next

        '录像
        For Each deviceID As Integer In m_StoPlanActions1.Keys.ToArray
            planActionInfo = m_StoPlanActions1(deviceID)
            planDateInfo = G_Plans.PlanDates.GetPlanDateInfo(planActionInfo.PlanDateID)
            Dim planInfo As ClsPlans.PlanInfo = G_Plans.GetPlanInfo(planDateInfo.PlanID)
            timeNow = Format(Now, "HHmmss")
            If planInfo.PlanEnabled = 1 Then
                If planDateInfo.PlanDateStatus = 101 OrElse planDateInfo.PlanDateStatus = 111 Then
                    If CLng(planDateInfo.PlanDate) = 0 OrElse CLng(planDateInfo.PlanDate) = Weekday(Now, FirstDayOfWeek.Monday) OrElse planDateInfo.PlanDate = Date2yyyyMMdd(Now) Then
                        If CLng(planActionInfo.ActionStartTime) <= timeNow AndAlso CLng(planActionInfo.ActionEndTime) >= timeNow Then
                            ' A non-empty ActionLastTime means this window's recording has already
                            ' started, so it is not started a second time.
                            If planActionInfo.ActionLastTime <> Nothing Then
                                Continue For
                            End If
                            Dim actions() As String = Split(planActionInfo.ActionOrder, ",")
                            For Each action As String In actions
                                If IsNumeric(action) Then
                                    If CtlMonitors1.InvokeRequired Then
                                        Me.Invoke(New CtlMonitors.PTZPresetDelegate(AddressOf CtlMonitors1.PTZPreset), New Object() {deviceID, CInt(action)})
                                    Else
                                        CtlMonitors1.PTZPreset(deviceID, action)
                                    End If
                                    Application.DoEvents()
                                End If
                            Next
                            If CtlMonitors1.InvokeRequired Then
                                Me.Invoke(New CtlMonitors.SaveRecordDelegate(AddressOf CtlMonitors1.SaveRecord), New Object() {deviceID})
                            Else
                                CtlMonitors1.SaveRecord(deviceID)
                            End If
                            planActionInfo.ActionLastTime = yyyyMMddHHmmss2Date(Format(Now, "yyyyMMdd") & planActionInfo.ActionEndTime)
                            Continue For
                        End If
                    End If
                End If
            End If

            If CtlMonitors1.InvokeRequired Then
                Me.Invoke(New CtlMonitors.StopRecordDelegate(AddressOf CtlMonitors1.StopRecord), New Object() {deviceID})
            Else
                CtlMonitors1.StopRecord(deviceID)
            End If
            m_StoPlanActions1.Remove(deviceID)
        Next

        m_StoPlanBW.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Joins the three values with underscores; for example, (12, 1, "083000") gives "12_1_083000".
    ''' </summary>
    Private Function GetActionName(plan_date_id As Integer, act_type As Integer, act_start_time As String) As String
        Return plan_date_id & "_" & act_type & "_" & act_start_time
    End Function

    ''' <summary>
    ''' Same status text as the menu preset event, for presets run from a monitor. The monitor index
    ''' and device do not appear in the message.
    ''' </summary>
    Private Sub CtlMonitors1_PTZPresetEvent(index As Integer, devInfo As ClsDBDevices.DBDeviceInfo, presetIndex As Integer, presetAction As CtlPTZ.PresetActionEnum, success As Boolean, errorMsg As String) Handles CtlMonitors1.PTZPresetEvent
        Dim msg As String = G_LangWK.GetUnit("commons").GetUnit("preset").GetText()
        errorMsg = Replace(errorMsg, vbLf, "")
        errorMsg = Replace(errorMsg, vbCr, "")
        errorMsg = Replace(errorMsg, vbLf, "")
        If presetAction = CtlPTZ.PresetActionEnum.SET_PRESET Then
            If success Then
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("010").GetText()
            Else
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("011").GetText() & "(" & errorMsg & ")"
            End If
        ElseIf presetAction = CtlPTZ.PresetActionEnum.CLE_PRESET Then
            If success Then
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("012").GetText()
            Else
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("013").GetText() & "(" & errorMsg & ")"
            End If
        ElseIf presetAction = CtlPTZ.PresetActionEnum.GOTO_PRESET Then
            If success Then
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("014").GetText()
            Else
                TsslblMsg.Text = msg & " " & presetIndex & " " & G_LangWK.GetUnit("forms").GetUnit("FrmMain").GetUnit("msgs").GetUnit("015").GetText() & "(" & errorMsg & ")"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the device config page at the end if it is missing, without removing the current page,
    ''' so TabMain can hold two pages here. m_CurrentDispMode is not changed.
    ''' </summary>
    Private Sub CtlMenus1_DeviceInfoClickEvent(devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMenus1.DeviceInfoClickEvent
        If TabMain.TabPages.Contains(TpDeviceConfig) = False Then
            TabMain.TabPages.Add(TpDeviceConfig)
        End If
        LoadDeviceConfig(devInfo)
    End Sub
End Class
