' Hosts a fixed pool of 64 video monitor child controls, lays a chosen number of them out as a
' grid or split view, and re-raises their events to the owner. Init creates every child, wires its
' events and sets a default of four panes; changing MonitorCount, resizing or double-clicking a
' pane re-runs ArrayMonitors, which positions the visible panes and clamps the selection. The
' connected and closed handlers keep m_ConnectedMonitorLst, a list of pane indices. The
' device-addressed commands (capture, save, stop, PTZ preset, OSD reload) search that list for
' panes playing a given device ID. Selection-addressed commands (connect, colour, full screen) act
' on SelectedMonitor.
Imports SysTimer = System.Timers
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports System.Collections.Generic
Public Class CtlMonitors
    Public Event MonitorConnected(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorDelayed(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorClosed(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorStartRecording(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorStopRecording(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorOSDEditing(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorOSDEditingCompleted(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorRecSaveAsSettingUp(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorRecSaveAsSettingUpCompleted(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event MonitorSelected(ByVal index As Integer)
    Public Event MonitorPictureCapturedEvent(ByVal picPath As String, ByVal msg As String)
    Public Event MonitorRecordSavedEvent(ByVal recFolder As String, ByVal msg As String)
    Public Event MonitorPromptMsgEvent(ByVal msg As String)
    Public Event SetFullScreenEvent(ByVal isFullScreen As Boolean)

    ''' <summary>
    ''' Carries a child's preset result, including its success flag and error text, to subscribers
    ''' unchanged.
    ''' </summary>
    Public Event PTZPresetEvent(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal presetIndex As Integer, ByVal presetAction As DORTELIN.CtlPTZ.PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)

    '===================================
    Private m_Monitors() As DORTELIN.CtlMonitor = New DORTELIN.CtlMonitor(63) {}
    ''' <summary>
    ''' Number of panes to show; only 1, 4, 6, 8, 9, 13, 16, 25, 36 and 64 have layouts in
    ''' ArrayMonitors, so any other value leaves every pane hidden unless the control is in
    ''' maximized mode.
    ''' </summary>
    Private m_MonitorCount As Integer
    ''' <summary>
    ''' Index into m_Monitors, starting at 0; ArrayMonitors pulls it back to MonitorCount - 1 when
    ''' the grid shrinks.
    ''' </summary>
    Private m_SelectedMonitorIndex As Integer
    ''' <summary>
    ''' Holds boxed Integer pane indices, added on MonitorConnected and removed on MonitorClosed;
    ''' the Contains check keeps one entry per index, and readers iterate a ToArray copy so event
    ''' handlers can change the list mid-loop.
    ''' </summary>
    Private m_ConnectedMonitorLst As ArrayList
    ''' <summary>
    ''' Supplies the LoginID that NetAlarmMsg sends through; SetDevInfo replaces it.
    ''' </summary>
    Public m_devInfo As New DEVICE_INFO

    Private _MaxinumMonitorMode As Boolean
    ''' <summary>
    ''' When True, ArrayMonitors gives the whole control to the selected pane; the setter does not
    ''' lay out again by itself, so callers follow it with ArrayMonitors.
    ''' </summary>
    Public Property MaxinumMonitorMode() As Boolean
        Get
            Return _MaxinumMonitorMode
        End Get
        Set(ByVal value As Boolean)
            _MaxinumMonitorMode = value
        End Set
    End Property
    ''' <summary>
    ''' The setter lays the panes out again at once, so a new count takes effect without a separate
    ''' ArrayMonitors call.
    ''' </summary>
    Public Property MonitorCount() As Integer
        Get
            Return m_MonitorCount
        End Get
        Set(ByVal value As Integer)
            m_MonitorCount = value
            Call ArrayMonitors()
        End Set
    End Property
    Public ReadOnly Property Monitors() As DORTELIN.CtlMonitor()
        Get
            Return m_Monitors
        End Get
    End Property
    ''' <summary>
    ''' Clears the highlight on the old pane before switching and sets it on the new one, so only
    ''' one pane is flagged; there is no range check, and a value outside 0 to 63 throws from
    ''' SelectedMonitor after the old flag is already cleared.
    ''' </summary>
    Public Property SelectedMonitorIndex() As Integer
        Get
            Return m_SelectedMonitorIndex
        End Get
        Set(ByVal value As Integer)
            Me.SelectedMonitor.SetSelectedFlag(False)
            m_SelectedMonitorIndex = value
            Me.SelectedMonitor.SetSelectedFlag(True)
        End Set
    End Property
    Public ReadOnly Property SelectedMonitor() As DORTELIN.CtlMonitor
        Get
            Return m_Monitors(m_SelectedMonitorIndex)
        End Get
    End Property
    ''' <summary>
    ''' A PlayHandle of 0 or more marks a pane with a live stream, the same test the other methods
    ''' use; all 64 panes are counted, hidden ones included.
    ''' </summary>
    Public ReadOnly Property MonitorPreviewingCount() As Integer
        Get
            Dim Previewing As Integer = 0
            For Each mon In Me.Monitors
                If mon.PlayHandle >= 0 Then
                    Previewing += 1
                End If
            Next
            Return Previewing
        End Get
    End Property
    ''' <summary>
    ''' Counts recording panes across all 64, visible or not.
    ''' </summary>
    Public ReadOnly Property MonitorRecordingCount() As Integer
        Get
            Dim recordingCount As Integer = 0
            For Each mon In Me.Monitors
                If mon.IsRecording Then
                    recordingCount += 1
                End If
            Next
            Return recordingCount
        End Get
    End Property

    Public Sub New()

        ' 设计器支持此调用。
        Me.InitializeComponent()
        ' Must come after InitializeComponent so the children are added to a fully built control.
        Me.Init()
    End Sub
    ' 在 InitializeComponent() 调用之后添加任何初始化。
    Private Sub Init()
        m_ConnectedMonitorLst = New ArrayList()
        ' Each child is told its own array index so the index it reports in its events can be used
        ' directly into m_Monitors.
        For imonitor As Integer = 0 To 63
            m_Monitors(imonitor) = New CtlMonitor()
            m_Monitors(imonitor).Init()
            m_Monitors(imonitor).SetMonitorIndex(imonitor)
            ' Adding the child to Controls makes the later SetBounds calls position it inside this
            ' control.
            Me.Controls.Add(m_Monitors(imonitor))

            ' Every pane shares the same handlers; the sender or the reported index tells them
            ' apart.
            AddHandler m_Monitors(imonitor).Click, AddressOf Me.ctlMonitor_Click
            AddHandler m_Monitors(imonitor).DoubleClick, AddressOf Me.ctlMonitor_DoubleClick
            AddHandler m_Monitors(imonitor).MonitorConnected, AddressOf Me.ctlMonitor_MonitorConnected
            AddHandler m_Monitors(imonitor).MonitorDelayed, AddressOf Me.ctlMonitor_MonitorDelayed
            AddHandler m_Monitors(imonitor).MonitorClosed, AddressOf Me.ctlMonitor_MonitorClosed
            AddHandler m_Monitors(imonitor).MonitorStartRecording, AddressOf Me.ctlMonitor_MonitorStartRecording
            AddHandler m_Monitors(imonitor).MonitorStopRecording, AddressOf Me.ctlMonitor_MonitorStopRecording

            AddHandler m_Monitors(imonitor).MonitorOSDEditing, AddressOf Me.ctlMonitor_MonitorOSDEditing
            AddHandler m_Monitors(imonitor).MonitorOSDEditingCompleted, AddressOf Me.ctlMonitor_MonitorOSDEditingCompleted
            AddHandler m_Monitors(imonitor).MonitorOSDReLoaded, AddressOf Me.ctlMonitor_MonitorOSDReLoaded

            AddHandler m_Monitors(imonitor).MonitorRecSaveAsSettingUp, AddressOf Me.ctlMonitor_MonitorRecSaveAsSettingUp
            AddHandler m_Monitors(imonitor).MonitorRecSaveAsSettingUpCompleted, AddressOf Me.ctlMonitor_MonitorRecSaveAsSettingUpCompleted
            AddHandler m_Monitors(imonitor).AllMonitorsClose, AddressOf Me.ctlMonitor_AllMonitorsClose
            AddHandler m_Monitors(imonitor).MonitorPictureCapturedEvent, AddressOf Me.ctlMonitor_MonitorPictureCapturedEvent
            AddHandler m_Monitors(imonitor).MonitorRecordSavedEvent, AddressOf Me.ctlMonitor_MonitorRecordSavedEvent
            AddHandler m_Monitors(imonitor).MonitorPromptMsgEvent, AddressOf Me.ctlMonitor_MonitorPromptMsgEvent

            AddHandler m_Monitors(imonitor).SetFullScreenEvent, AddressOf Me.ctlMonitor_SetFullScreenEvent

            'ptz
            AddHandler m_Monitors(imonitor).PTZPresetEvent, AddressOf Me.ctlMonitor_PTZPresetEvent
        Next imonitor
        ' The MonitorCount setter already lays out once; the mode is set afterwards, so
        ' ArrayMonitors runs again to reflect both values.
        Me.MonitorCount = 4
        Me.MaxinumMonitorMode = False
        Me.ArrayMonitors()

    End Sub
#Region "Capture Picture"
    ''' <summary>
    ''' Matches CapturePicture so callers on another thread can marshal it through Invoke.
    ''' </summary>
    Public Delegate Sub CapturePictureDelegate(ByVal deviceid As Integer)
    Public Sub CapturePicture(ByVal deviceid As Integer)
        ' Works on a copy of the connected list so closes raised during the loop cannot break the
        ' enumeration.
        Dim lstarray As Object() = m_ConnectedMonitorLst.ToArray()
        For Each o As Object In lstarray

            Dim i As Integer = CType(o, Integer)

            Dim mon As CtlMonitor = m_Monitors(i)
            ' Panes without a live stream are skipped; the first live pane in connection order
            ' showing this device ID gets the capture, and any other pane on the same device is
            ' left alone.
            If mon.PlayHandle >= 0 Then
                If mon.Device.DeviceID = deviceid Then
                    mon.CapturePicture()
                    Return
                End If
            End If
        Next
    End Sub

    Public Delegate Sub SaveRecordDelegate(ByVal deviceid As Integer)
    ''' <summary>
    ''' Same search as CapturePicture, sending SaveRecord to the first live pane on the device.
    ''' </summary>
    Public Sub SaveRecord(ByVal deviceid As Integer)
        Dim lstarray As Object() = m_ConnectedMonitorLst.ToArray()
        For Each o As Object In lstarray

            Dim i As Integer = CType(o, Integer)

            Dim mon As CtlMonitor = m_Monitors(i)
            If mon.PlayHandle >= 0 Then
                If mon.Device.DeviceID = deviceid Then
                    mon.SaveRecord()
                    Return
                End If
            End If
        Next
    End Sub

    Public Delegate Sub StopRecordDelegate(ByVal deviceid As Integer)
    ''' <summary>
    ''' Same search as CapturePicture, sending StopRecord to the first live pane on the device.
    ''' </summary>
    Public Sub StopRecord(ByVal deviceid As Integer)
        Dim lstarray As Object() = m_ConnectedMonitorLst.ToArray()

        For Each o As Object In lstarray
            Dim i As Integer = CType(o, Integer)
            Dim mon As CtlMonitor = m_Monitors(i)
            If mon.PlayHandle >= 0 Then
                If mon.Device.DeviceID = deviceid Then
                    mon.StopRecord()
                    Return
                End If
            End If
        Next
    End Sub

#End Region
#Region "PTZ Preset"
    Public Delegate Sub PTZPresetDelegate(ByVal deviceid As Integer, ByVal presetvalue As Integer)
    ''' <summary>
    ''' Same search as CapturePicture; the preset value is passed through unchanged to the first
    ''' live pane on the device.
    ''' </summary>
    Public Sub PTZPreset(ByVal deviceid As Integer, ByVal presetvalue As Integer)
        Dim lstarray As Object() = m_ConnectedMonitorLst.ToArray()

        For Each o As Object In lstarray
            Dim i As Integer = CType(o, Integer)
            Dim mon As CtlMonitor = m_Monitors(i)
            If mon.PlayHandle >= 0 Then
                If mon.Device.DeviceID = deviceid Then
                    mon.PTZPreset(presetvalue)
                    Return
                End If
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Unlike the commands above, this does not stop at the first match: it reloads OSD on every
    ''' live pane showing the same device except the pane at index, which raised the reload.
    ''' </summary>
    Public Sub LoadOSDInfo(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        Dim lstarray As Object() = m_ConnectedMonitorLst.ToArray()

        For Each o As Object In lstarray
            Dim i As Integer = CType(o, Integer)
            Dim mon As CtlMonitor = m_Monitors(i)
            If mon.PlayHandle >= 0 Then
                If mon.Device.DeviceID = devInfo.DeviceID AndAlso index <> mon.MonitorIndex Then
                    mon.LoadOSDInfo()
                End If
            End If
        Next
    End Sub

#Region "Monitor events"

    Private Sub ctlMonitor_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Going through the property moves the highlight flag before subscribers learn the new
        ' index.
        Me.SelectedMonitorIndex = DirectCast(sender, DORTELIN.CtlMonitor).MonitorIndex
        RaiseEvent MonitorSelected(Me.SelectedMonitorIndex)
    End Sub
    Private Sub ctlMonitor_MonitorConnected(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        ' ArrayList.Contains and Remove compare boxed Integers by value, so the index itself is
        ' matched, not a list position.
        If Not m_ConnectedMonitorLst.Contains(index) Then
            m_ConnectedMonitorLst.Add(index)
        End If
        RaiseEvent MonitorConnected(index, devInfo)
    End Sub
    Private Sub ctlMonitor_MonitorDelayed(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        RaiseEvent MonitorDelayed(index, devInfo)
    End Sub
    Private Sub ctlMonitor_MonitorClosed(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        ' Remove(Object) deletes the entry equal to index, not the item at position index.
        If m_ConnectedMonitorLst.Contains(index) Then
            m_ConnectedMonitorLst.Remove(index)
        End If
        ' The pane is hidden while subscribers handle MonitorClosed and shown again afterwards.
        m_Monitors(index).Visible = False
        RaiseEvent MonitorClosed(index, devInfo)
        m_Monitors(index).Visible = True
    End Sub

    Private Sub ctlMonitor_MonitorStartRecording(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        RaiseEvent MonitorStartRecording(index, devInfo)
    End Sub
    Private Sub ctlMonitor_MonitorStopRecording(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        RaiseEvent MonitorStopRecording(index, devInfo)
    End Sub
    Private Sub ctlMonitor_MonitorOSDEditing(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        RaiseEvent MonitorOSDEditing(index, devInfo)
    End Sub
    Private Sub ctlMonitor_MonitorOSDEditingCompleted(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        RaiseEvent MonitorOSDEditingCompleted(index, devInfo)
    End Sub
    Public Delegate Sub LoadOSDInfoDelegate(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    ''' <summary>
    ''' A child can raise this off the UI thread; Invoke runs LoadOSDInfo synchronously on the
    ''' control's thread before touching other panes.
    ''' </summary>
    Private Sub ctlMonitor_MonitorOSDReLoaded(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        If Me.InvokeRequired Then
            Me.Invoke(New LoadOSDInfoDelegate(AddressOf Me.LoadOSDInfo), New Object() {index, devInfo})
        Else
            Me.LoadOSDInfo(index, devInfo)
        End If
    End Sub
    Private Sub ctlMonitor_MonitorRecSaveAsSettingUp(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        RaiseEvent MonitorRecSaveAsSettingUp(index, devInfo)
    End Sub
    Private Sub ctlMonitor_MonitorRecSaveAsSettingUpCompleted(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
        RaiseEvent MonitorRecSaveAsSettingUpCompleted(index, devInfo)
    End Sub
    ''' <summary>
    ''' A single pane's close-all request is routed to the public method so it acts on every pane.
    ''' </summary>
    Private Sub ctlMonitor_AllMonitorsClose()
        Me.AllMonitorsClose()
    End Sub
    ''' <summary>
    ''' Stops every live pane among all 64; DoEvents between stops pumps pending window messages, so
    ''' events from each stop are handled and user input can run during the loop.
    ''' </summary>
    Public Sub AllMonitorsClose()
        For Each mon As DORTELIN.CtlMonitor In m_Monitors
            If mon.PlayHandle >= 0 Then
                mon.StopRealPlay()
                Application.DoEvents()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Acts on every pane with a live stream, recording or not.
    ''' </summary>
    Public Sub AllMonitorsDeleteOldestRecord()
        For Each mon As DORTELIN.CtlMonitor In m_Monitors
            If mon.PlayHandle >= 0 Then
                mon.DeleteOldestRecord()
                Application.DoEvents()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Acts only on panes that are recording, whether or not they are visible.
    ''' </summary>
    Public Sub IsRecordingMonitorsDeleteOldestRecord()
        For Each mon As DORTELIN.CtlMonitor In m_Monitors
            If mon.IsRecording Then
                mon.DeleteOldestRecord()
                Application.DoEvents()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Double-click toggles between the grid and the clicked pane filling the control. Example:
    ''' with four panes, double-clicking pane 2 shows only pane 2 at full size, and a second
    ''' double-click restores the 2x2 grid with pane 2 still selected.
    ''' </summary>
    Private Sub ctlMonitor_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        Me.SelectedMonitor.SetSelectedFlag(False)

        Me.SelectedMonitorIndex = DirectCast(sender, DORTELIN.CtlMonitor).MonitorIndex

        Me.MaxinumMonitorMode = Not Me.MaxinumMonitorMode

        Me.ArrayMonitors()

        ' The highlight is set again after layout because ArrayMonitors may have moved the
        ' selection.
        Me.SelectedMonitor.SetSelectedFlag(True)
    End Sub

    Private Sub ctlMonitor_MonitorPictureCapturedEvent(ByVal picPath As String, ByVal msg As String)
        RaiseEvent MonitorPictureCapturedEvent(picPath, msg)
    End Sub
    Private Sub ctlMonitor_MonitorRecordSavedEvent(ByVal recFolder As String, ByVal msg As String)
        RaiseEvent MonitorRecordSavedEvent(recFolder, msg)
    End Sub
    Private Sub ctlMonitor_MonitorPromptMsgEvent(ByVal msg As String)
        RaiseEvent MonitorPromptMsgEvent(msg)
    End Sub


    ''' <summary>
    ''' Only the selected pane is switched; the others learn the state through SetFullScreenEvent.
    ''' </summary>
    Public Sub SetFullScreen(ByVal isFullScreen As Boolean)
        Me.SelectedMonitor.SetFullScreen(isFullScreen)
    End Sub
    ''' <summary>
    ''' Keeps the full-screen menu state the same on all 64 panes, then reports it without the pane
    ''' index.
    ''' </summary>
    Private Sub ctlMonitor_SetFullScreenEvent(ByVal index As Integer, ByVal isFullScreen As Boolean)
        Dim mon As CtlMonitor
        For Each mon In m_Monitors
            mon.SetMenuFullScreenStatus(isFullScreen)
        Next
        RaiseEvent SetFullScreenEvent(isFullScreen)
    End Sub

    Private Sub ctlMonitor_PTZPresetEvent(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal presetIndex As Integer, ByVal presetAction As DORTELIN.CtlPTZ.PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)
        RaiseEvent PTZPresetEvent(index, devInfo, presetIndex, presetAction, success, errorMsg)
    End Sub
#End Region

#Region "Connect"
    ''' <summary>
    ''' Connects on the selected pane and returns that pane's result unchanged.
    ''' </summary>
    Public Function ConnectRealPlay(ByRef dev As ClsDBDevices.DBDeviceInfo, ByVal channel As Integer, ByVal streamType As Integer) As Integer
        Return m_Monitors(SelectedMonitorIndex).ConnectRealPlay(dev, channel, streamType)
    End Function
    ''' <summary>
    ''' nWndIndex indexes m_Monitors directly, without checking the connected list.
    ''' </summary>
    Public Function StopRealPlay(ByVal nWndIndex As Integer) As Boolean
        Return Me.m_Monitors(nWndIndex).StopRealPlay()
    End Function

#End Region

    ''' <summary>
    ''' Lays the panes out inside the control, less a 3-pixel margin on width and height, with a
    ''' 1-pixel gap between cells. The first loop hides every pane, or in maximized mode shows only
    ''' the selected one at full size. Outside maximized mode, the Select Case then places and shows
    ''' the first MonitorCount panes.
    ''' </summary>
    Public Sub ArrayMonitors()
        Dim monitorwidth As Integer, monitorheight As Integer, monitorcol As Integer
        Dim row As Integer, col As Integer
        Dim mywidth As Integer = Me.Width - 3
        Dim myheight As Integer = Me.Height - 3

        For Each mon As DORTELIN.CtlMonitor In m_Monitors
            If Me.MaxinumMonitorMode AndAlso mon.MonitorIndex = SelectedMonitorIndex Then
                monitorwidth = mywidth
                monitorheight = myheight
                mon.SetBounds(0, 0, monitorwidth, monitorheight)
                mon.Visible = True
            Else
                mon.Visible = False
            End If
        Next

        If Not Me.MaxinumMonitorMode Then
            Select Case MonitorCount
                Case 1
                    monitorwidth = mywidth
                    monitorheight = myheight
                    m_Monitors(0).SetBounds(0, 0, monitorwidth, monitorheight)
                    m_Monitors(0).Visible = True
                Case 4, 9, 16, 25, 36, 64
                    ' The square root is exact for these counts and is converted to Integer on
                    ' assignment. Example: an inner width of 800 with 4 panes gives 2 columns of
                    ' (800 - 2) \ 2 = 399 pixels, at x = 0 and x = 399 + 1 = 400.
                    monitorcol = Math.Sqrt(MonitorCount)
                    monitorwidth = (mywidth - monitorcol) \ monitorcol
                    monitorheight = (myheight - monitorcol) \ monitorcol
                    For row = 0 To monitorcol - 1
                        For col = 0 To monitorcol - 1
                            m_Monitors(monitorcol * row + col).SetBounds(monitorwidth * col + col, monitorheight * row + row, monitorwidth, monitorheight)
                            m_Monitors(monitorcol * row + col).Visible = True
                        Next
                    Next

                ' Uses a 3x3 cell grid: pane 0 spans the top-left 2x2 block, panes 1 and 2 fill
                ' the right column of the first two rows, and panes 3 to 5 fill the bottom row.
                ' Example: width 900 gives 300-pixel cells, pane 0 is 601 wide and panes 1 and 2
                ' start at x = 602.
                Case 6
                    monitorwidth = mywidth \ 3
                    monitorheight = myheight \ 3
                    m_Monitors(0).SetBounds(0, 0, monitorwidth * 2 + 1, monitorheight * 2 + 1)
                    m_Monitors(0).Visible = True
                    For row = 1 To 2
                        m_Monitors(row).SetBounds(monitorwidth * 2 + 2, monitorheight * (row - 1) + row - 1, monitorwidth, monitorheight)
                        m_Monitors(row).Visible = True
                    Next
                    For row = 3 To 5
                        m_Monitors(row).SetBounds(monitorwidth * (row - 3) + row - 3, monitorheight * 2 + 2, monitorwidth, monitorheight)
                        m_Monitors(row).Visible = True
                    Next

                ' Uses a 4x4 cell grid: pane 0 spans 3x3, panes 1 to 3 fill the right column of
                ' the first three rows, and the loop over 12 to 15 puts panes 4 to 7 in the bottom
                ' row, with column row - 12.
                Case 8
                    monitorwidth = mywidth \ 4
                    monitorheight = myheight \ 4
                    m_Monitors(0).SetBounds(0, 0, monitorwidth * 3 + 2, monitorheight * 3 + 2)
                    m_Monitors(0).Visible = True
                    For row = 1 To 3
                        m_Monitors(row).SetBounds(monitorwidth * 3 + 3, monitorheight * (row - 1) + row - 1, monitorwidth, monitorheight)
                        m_Monitors(row).Visible = True
                    Next
                    For row = 12 To 15
                        m_Monitors(row - 8).SetBounds(monitorwidth * (row - 12) + row - 12, monitorheight * 3 + 3, monitorwidth, monitorheight)
                        m_Monitors(row - 8).Visible = True
                    Next

                ' Uses a 4x4 cell grid: panes 0 to 3 form the top row, pane 5 spans the central
                ' 2x2 block, panes 4 and 7 sit left of it, panes 6 and 8 sit right of it, and
                ' panes 9 to 12 form the bottom row.
                Case 13
                    monitorwidth = mywidth \ 4
                    monitorheight = myheight \ 4
                    For row = 0 To 3
                        m_Monitors(row).SetBounds(monitorwidth * row + row, 0, monitorwidth, monitorheight)
                        m_Monitors(row).Visible = True
                    Next
                    m_Monitors(4).SetBounds(0, monitorheight + 1, monitorwidth, monitorheight)
                    m_Monitors(4).Visible = True
                    m_Monitors(5).SetBounds(monitorwidth + 1, monitorheight + 1, monitorwidth * 2 + 1, monitorheight * 2 + 1)
                    m_Monitors(5).Visible = True
                    m_Monitors(6).SetBounds(monitorwidth * 3 + 3, monitorheight + 1, monitorwidth, monitorheight)
                    m_Monitors(6).Visible = True
                    m_Monitors(7).SetBounds(0, monitorheight * 2 + 2, monitorwidth, monitorheight)
                    m_Monitors(7).Visible = True
                    m_Monitors(8).SetBounds(monitorwidth * 3 + 3, monitorheight * 2 + 2, monitorwidth, monitorheight)
                    m_Monitors(8).Visible = True
                    For row = 12 To 15
                        m_Monitors(row - 3).SetBounds(monitorwidth * (row - 12) + row - 12, monitorheight * 3 + 3, monitorwidth, monitorheight)
                        m_Monitors(row - 3).Visible = True
                    Next

            End Select

            ' Runs only outside maximized mode and assigns through the property so the highlight
            ' moves too. Example: pane 5 selected and the count set to 4 makes pane 3 the
            ' selection.
            If SelectedMonitorIndex > Me.MonitorCount - 1 Then
                SelectedMonitorIndex = MonitorCount - 1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Shows or clears the highlight on the selected pane only.
    ''' </summary>
    Public Sub DrawActivePage(ByVal isActive As Boolean)
        Me.SelectedMonitor.SetSelectedFlag(isActive)
    End Sub
    ''' <summary>
    ''' Applies the colour to the selected pane's picture first, then writes it to the device
    ''' configuration through SetDevChnColor.
    ''' </summary>
    Public Sub SetColor(ByVal nBright As UInteger, ByVal nContrast As UInteger, ByVal nSaturation As UInteger, ByVal nHue As UInteger)
        If m_Monitors(SelectedMonitorIndex).Handle = IntPtr.Zero Then
            Return
        End If

        m_Monitors(SelectedMonitorIndex).SetColor(CInt(nBright), CInt(nContrast), CInt(nSaturation), CInt(nHue))
        SetDevChnColor(nBright, nContrast, nSaturation, nHue)
    End Sub

    Public Sub KeyBoardMsg(ByVal dwValue As UInteger, ByVal dwState As UInteger)
        If m_Monitors(SelectedMonitorIndex).Handle = IntPtr.Zero Then
            Return
        End If

        Dim kbData As New SDK_NetKeyBoardData
        kbData.Value = CInt(dwValue)
        kbData.State = CInt(dwState)

        SelectedMonitorIndex = If(SelectedMonitorIndex < 0, 0, SelectedMonitorIndex)
    End Sub

    ''' <summary>
    ''' Fills two colour entries, each enabled for a time section from 00:00:00 to hour &amp;H18,
    ''' that is the whole day, with gain and white balance set to 0. Each value is scaled by 100/128
    ''' with floating division and then rounded by CInt. Example: 64 becomes 50, and 100 becomes 78
    ''' from 78.125. The function always returns True.
    ''' </summary>
    Public Function SetDevChnColor(ByVal nBright As UInteger, ByVal nContrast As UInteger, _
    ByVal nSaturation As UInteger, ByVal nHue As UInteger) As Boolean
        Dim dst As New SDK_CONFIG_MonitorCOLOR
        For i As Integer = 0 To 1
            dst.dstMonitorColor(i).tsTimeSection.enable = 1
            dst.dstMonitorColor(i).tsTimeSection.startHour = 0
            dst.dstMonitorColor(i).tsTimeSection.startMinute = 0
            dst.dstMonitorColor(i).tsTimeSection.startSecond = 0
            dst.dstMonitorColor(i).tsTimeSection.endHour = &H18
            dst.dstMonitorColor(i).tsTimeSection.endMinute = 0
            dst.dstMonitorColor(i).tsTimeSection.endSecond = 0
            dst.dstMonitorColor(i).iEnable = 1

            dst.dstMonitorColor(i).dstColor.nBrightness = CInt(CInt(nBright) * 100 / 128)
            dst.dstMonitorColor(i).dstColor.nHue = CInt(CInt(nHue) * 100 / 128)
            dst.dstMonitorColor(i).dstColor.nSaturation = CInt(CInt(nSaturation) * 100 / 128)
            dst.dstMonitorColor(i).dstColor.nContrast = CInt(CInt(nContrast) * 100 / 128)
            dst.dstMonitorColor(i).dstColor.mGain = 0
            dst.dstMonitorColor(i).dstColor.mWhitebalance = 0
        Next

        m_Monitors(SelectedMonitorIndex).SetDevChnColor(dst)
        Return True
    End Function

    ''' <summary>
    ''' Does nothing until SetDevInfo has supplied a LoginID above 0.
    ''' </summary>
    Public Sub NetAlarmMsg(ByVal dwValue As UInteger, ByVal dwState As UInteger)
        If m_devInfo.LoginID <= 0 Then
            Return
        End If

        Dim alarminfo As New SDK_NetAlarmInfo
        alarminfo.iEvent = 0
        ' dwState is shifted left by dwValue bits. Example: state 1 and value 3 give 8. A result
        ' above Int32.MaxValue makes CInt throw OverflowException.
        alarminfo.iState = CInt(dwState << CType(dwValue, Integer))
        SelectedMonitorIndex = If(SelectedMonitorIndex < 0, 0, SelectedMonitorIndex)
        ' A failed send shows a message box with fixed text.
        If Not ClsXMSDK.H264_DVR_SendNetAlarmMsg(Me.m_devInfo.LoginID, alarminfo) Then
            MessageBox.Show("AccountMSG.Failed")
        End If
    End Sub

    ''' <summary>
    ''' Replaces the device whose login NetAlarmMsg uses.
    ''' </summary>
    Public Sub SetDevInfo(ByRef pDev As DEVICE_INFO)
        m_devInfo = pDev
    End Sub
    Private Sub ctlMonitors_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        ' The count guard skips layout while no panes are configured.
        If MonitorCount > 0 Then
            Me.ArrayMonitors()
        End If
    End Sub
    ''' <summary>
    ''' Pushes the language to all 64 panes, hidden ones included.
    ''' </summary>
    Public Sub SetLang()
        For Each mon As DORTELIN.CtlMonitor In m_Monitors
            mon.SetLang()
        Next

    End Sub
End Class
