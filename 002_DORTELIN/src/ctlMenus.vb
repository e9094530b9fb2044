' Hosts a stack of menu buttons and, for each selected menu, brings the matching child panel to
' the front, re-raising the children's events as its own so a parent form listens in one place.
' Init must run first: it numbers the buttons by their Tag, builds the Tag-to-button map and
' selects the monitor-points menu. SetMenuTitle then splits the buttons around the selected one:
' that button and those above it go in PlMenuTitle, the rest in PlMenus. The selected-device and
' play-handle properties store their values in CtlMonitorPoints1 and pass the login, channel and
' handle to the PTZ and image-colour panels.
Imports GK3000SDK
Imports DORTELIN.CtlMonitorPoints


Public Class ctlMenus

    ''' <summary>
    ''' Covers the buttons of this control and the sub-menu items of the system and user panels, so
    ''' ButtonClickedEvent carries both through one value. StoragePlan, for example, comes only from
    ''' the system panel.
    ''' </summary>
    Public Enum ButtonClickEnum
        MonitorPoints
        SystemMenus_MonitorPoints
        SystemMenus_ClientConfig
        PTZ
        ImageColor
        ImageTool
        System
        PlayBack
        Advanced
        DeviceConfig
        DeviceSearch
        UserManager
        UserMenus_UserList
        UserMenus_UserAdd
        UserMenus_UserUpdate
        UserMenus_UserDelete
        LogOff
        About
        SignOut
        StoragePlan
    End Enum

    ''' <summary>
    ''' These events are raised only by re-raising a child control's event or by a button click.
    ''' DeviceSelectedEvent, for example, is forwarded unchanged from CtlMonitorPoints1.
    ''' </summary>
    Public Event SavePointsDevicesEvent()
    Public Event ButtonClickedEvent(ByVal button As ButtonClickEnum)
    Public Event DeviceSelectedEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal streamType As Integer)
    Public Event DeviceDisconnectedEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal playHandle As Integer)
    Public Event DeviceInfoClickEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event DelayPreviewEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal streamType As Integer, ByVal delayTime As Integer)
    Public Event PTZPresetEvent(ByVal presetIndex As Integer, ByVal presetAction As CtlPTZ.PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)
    Public Event PTZCustomPresetEvent(ByVal presetIndex As Integer, ByVal presetAction As CtlPTZ.PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)
    Public Event FreeDiskSizeAlertEvent(ByVal size As Long) '硬盘剩余空间小于设定值时报警
    ''' <summary>
    ''' Maps each button's Tag index (0 to 11, set in Init) to the button. SetMenuTitle uses it to
    ''' move buttons between the two panels in index order.
    ''' </summary>
    Private m_Buttons As Dictionary(Of Integer, Button)
    ''' <summary>
    ''' Holds the button whose menu is shown now. Clicking the same button again, compared by Name,
    ''' does nothing and raises no event.
    ''' </summary>
    Private m_LastClickedButton As Button

    ''' <summary>
    ''' Stored only in CtlMonitorPoints1. Unlike SelectedMonitorDevice, setting it does not touch
    ''' the PTZ or image-colour panels.
    ''' </summary>
    Public Property SelectedDevice() As ClsDBDevices.DBDeviceInfo
        Get
            SelectedDevice = CtlMonitorPoints1.SelectedDevice
        End Get
        Set(value As ClsDBDevices.DBDeviceInfo)
            CtlMonitorPoints1.SelectedDevice = value
        End Set
    End Property
    ''' <summary>
    ''' Besides storing the device in CtlMonitorPoints1, this setter points the PTZ panel at the
    ''' device's login and channel, or resets it when the device is Nothing.
    ''' </summary>
    Public Property SelectedMonitorDevice() As ClsDBDevices.DBDeviceInfo
        Get
            SelectedMonitorDevice = CtlMonitorPoints1.SelectedMonitorDevice
        End Get
        Set(value As ClsDBDevices.DBDeviceInfo)
            CtlMonitorPoints1.SelectedMonitorDevice = value

            ' A device with a negative LoginID is stored but leaves the PTZ and image-colour
            ' panels as they were. This branch never sets CtlImageColor1.PlayHandle;
            ' SelectedMonitorPlayHandle does that.
            If IsNothing(value) = False Then
                If value.LoginID >= 0 Then
                    CtlPTZ1.LoginID = value.LoginID
                    CtlPTZ1.Channel = value.Channel
                    CtlPTZ1.Init()
                    CtlImageColor1.GetVideoEffect()
                Else

                End If
            Else
                ' Nothing clears the selection: PTZ login and channel and the image play handle
                ' are all set to -1 before the panels re-initialise.
                CtlPTZ1.LoginID = -1
                CtlPTZ1.Channel = -1
                CtlPTZ1.Init()
                CtlImageColor1.PlayHandle = -1
                CtlImageColor1.GetVideoEffect()
            End If
        End Set
    End Property
    ''' <summary>
    ''' One handle is passed to the monitor-points, PTZ and image-colour panels so all three act on
    ''' the same open stream.
    ''' </summary>
    Public Property SelectedMonitorPlayHandle() As Integer
        Get
            SelectedMonitorPlayHandle = CtlMonitorPoints1.SelectedMonitorPlayHandle
        End Get
        Set(value As Integer)
            CtlMonitorPoints1.SelectedMonitorPlayHandle = value
            CtlPTZ1.PlayHandle = value
            CtlImageColor1.PlayHandle = value
        End Set
    End Property
    Public ReadOnly Property SelectedMonitorStreamType() As Integer
        Get
            SelectedMonitorStreamType = CtlMonitorPoints1.SelectedMonitorStreamType
        End Get
    End Property
    Public ReadOnly Property SelectedMonitorDelayTime() As Integer
        Get
            SelectedMonitorDelayTime = CtlMonitorPoints1.SelectedMonitorDelayTime
        End Get
    End Property
    ''' <summary>
    ''' The delay is recorded in both CtlMonitorPoints1 and the PTZ panel so they keep the same
    ''' value.
    ''' </summary>
    Public Sub SetStreamDelay(ByVal streamType As Integer, ByVal delayTime As Integer)
        CtlMonitorPoints1.SetStreamDelay(streamType, delayTime)
        CtlPTZ1.SelectedMonitorDelayTime = delayTime
    End Sub
    ''' <summary>
    ''' Tags follow the order of these calls, from BtnMonitorPoints = 0 to BtnSignOut = 11.
    ''' SetMenuTitle stacks buttons by this order, so reordering the calls reorders the menu.
    ''' </summary>
    Public Sub Init()
        Dim Index As Integer = 0
        SetButtonIndex(BtnMonitorPoints, Index)
        SetButtonIndex(BtnPTZ, Index)
        SetButtonIndex(BtnPicColor, Index)
        SetButtonIndex(BtnPlayBack, Index)
        SetButtonIndex(BtnDeviceConfig, Index)
        SetButtonIndex(BtnSystem, Index)
        SetButtonIndex(BtnUserManager, Index)
        SetButtonIndex(BtnAdvanced, Index)
        SetButtonIndex(BtnImageTool, Index)
        SetButtonIndex(BtnAbout, Index)
        SetButtonIndex(BtnLogOff, Index)
        SetButtonIndex(BtnSignOut, Index)

        ' Built only from the buttons in PlMenus at this point; keys are their Tags. A fresh
        ' dictionary is created on each call, so calling Init again does not hit duplicate keys.
        m_Buttons = New Dictionary(Of Integer, Button)
        Dim objBtn As Button
        For Each objBtn In PlMenus.Controls
            m_Buttons.Add(Int(objBtn.Tag), objBtn)
        Next
        ' Only the super user gets BtnDeviceConfig made visible here. Other users keep whatever
        ' visibility the button already had.
        If G_Users.CurrentLoginUser.Username = G_SuperUser.Username Then
            BtnDeviceConfig.Visible = True
        End If
        ' Selects the first menu at startup, which also raises ButtonClickedEvent(MonitorPoints)
        ' while Init is still running.
        SetMenuTitle(ButtonClickEnum.MonitorPoints, BtnMonitorPoints)
        CtlMonitorPoints1.Init()

        CtlPTZ1.InitCustomPresets()
    End Sub
    ''' <summary>
    ''' Both arguments are ByRef so each call stamps the current index and then advances the
    ''' caller's counter.
    ''' </summary>
    Private Sub SetButtonIndex(ByRef btn As Button, ByRef index As Integer)
        btn.Tag = index
        index += 1
    End Sub
    Public Function StartTimer() As Boolean
        Return CtlDateTimeCPU1.StartTimer
    End Function
    Public Function StopTimer() As Boolean
        Return CtlDateTimeCPU1.StopTimer()
    End Function
    Public Sub CloseMonitor(ByVal index As Integer) 'aaa20 2021.01.12
        CtlMonitorPoints1.CloseMonitor(index)
    End Sub
    Public Sub InitMonitorPoints()
        CtlMonitorPoints1.Init()
    End Sub
    'aaa18 2020.12.22
    Public Sub InitCustomPresets()
        CtlPTZ1.InitCustomPresets()
    End Sub
    Private Sub BtnPTZ_Click(sender As Object, e As EventArgs) Handles BtnPTZ.Click
        SetMenuTitle(ButtonClickEnum.PTZ, sender)
    End Sub
    ''' <summary>
    ''' Shows a menu in accordion style. The chosen button and every button with a lower Tag sit in
    ''' the title panel; higher Tags stay in PlMenus. The content panel for the menu is brought to
    ''' the front, and ButtonClickedEvent is raised.
    ''' </summary>
    Private Sub SetMenuTitle(ByVal button As ButtonClickEnum, ByVal Btn As Button)
        Dim title As String = Btn.Text

        If m_LastClickedButton Is Nothing OrElse Btn.Name <> m_LastClickedButton.Name Then
            m_LastClickedButton = Btn

            lblMenuTitle.Text = title

            Dim Index, I As Integer

            ' Example: clicking BtnPTZ (Tag 1) puts buttons 0 and 1 in PlMenuTitle and buttons 2
            ' to 11 in PlMenus.
            Index = CInt(Int(Btn.Tag))
            ' Each button is removed from the other panel before being added. SendToBack is called
            ' in ascending Tag order so the z-order, which WinForms uses to lay out docked
            ' controls, follows the Tag order.
            For I = 0 To Index
                If PlMenuTitle.Controls.Contains(m_Buttons(I)) = False Then
                    If PlMenus.Controls.Contains(m_Buttons(I)) Then
                        PlMenus.Controls.Remove(m_Buttons(I))
                    End If
                    PlMenuTitle.Controls.Add(m_Buttons(I))
                End If
                m_Buttons(I).SendToBack()
            Next

            ' The loop runs to m_Buttons.Count - 1, so it covers only buttons collected in Init.
            For I = CInt(Int(Btn.Tag) + 1) To m_Buttons.Count - 1
                If PlMenus.Controls.Contains(m_Buttons(I)) = False Then
                    If PlMenuTitle.Controls.Contains(m_Buttons(I)) Then
                        PlMenuTitle.Controls.Remove(m_Buttons(I))
                    End If
                    PlMenus.Controls.Add(m_Buttons(I))
                End If
                m_Buttons(I).SendToBack()
            Next

            ' MonitorPoints, PlayBack and DeviceConfig share CtlMonitorPoints1. The click handlers
            ' tell them apart by setting ShowMenu and ShowVideoStream before calling here.
            Select Case button
                Case ButtonClickEnum.MonitorPoints, ButtonClickEnum.PlayBack, ButtonClickEnum.DeviceConfig
                    CtlMonitorPoints1.BringToFront()
                Case ButtonClickEnum.System
                    CtlSystemMenus1.BringToFront()
                Case ButtonClickEnum.PTZ
                    CtlPTZ1.BringToFront()
                Case ButtonClickEnum.ImageColor
                    CtlImageColor1.BringToFront()
                Case ButtonClickEnum.UserManager
                    CtlUserMenus1.BringToFront()
                Case ButtonClickEnum.About
                    LblAbout.BringToFront()
                ' These cases leave the current panel in front, but the title and button layout
                ' still change and the event below is still raised.
                Case ButtonClickEnum.SystemMenus_MonitorPoints
                Case ButtonClickEnum.SystemMenus_ClientConfig
                Case ButtonClickEnum.ImageTool
                Case ButtonClickEnum.Advanced
                Case ButtonClickEnum.DeviceSearch
            End Select
            ' Raised only when the selected button changed, after the layout has been updated.
            RaiseEvent ButtonClickedEvent(button)
        End If
    End Sub
    Private Sub BtnPicColor_Click(sender As Object, e As EventArgs) Handles BtnPicColor.Click
        SetMenuTitle(ButtonClickEnum.ImageColor, sender)
    End Sub
    Private Sub BtnSystem_Click(sender As Object, e As EventArgs) Handles BtnSystem.Click
        SetMenuTitle(ButtonClickEnum.System, sender)
    End Sub
    Private Sub BtnAdvanced_Click(sender As Object, e As EventArgs) Handles BtnAdvanced.Click
        SetMenuTitle(ButtonClickEnum.Advanced, sender)

    End Sub
    Private Sub BtnImageTool_Click(sender As Object, e As EventArgs) Handles BtnImageTool.Click
        SetMenuTitle(ButtonClickEnum.ImageTool, sender)
    End Sub
    ''' <summary>
    ''' Turns system sub-menu items into this control's ButtonClickEnum values.
    ''' </summary>
    Private Sub CtlSystemMenus1_SystemMenuClickedEvent(menu As CtlSystemMenus.SystemMenusClickEnum) Handles CtlSystemMenus1.SystemMenuClickedEvent
        Select Case menu
            Case CtlSystemMenus.SystemMenusClickEnum.MonitorPoints
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.SystemMenus_MonitorPoints)
            Case CtlSystemMenus.SystemMenusClickEnum.ClientConfig
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.SystemMenus_ClientConfig)
            Case CtlSystemMenus.SystemMenusClickEnum.DeviceSearch
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.DeviceSearch)
            Case CtlSystemMenus.SystemMenusClickEnum.StoragePlan
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.StoragePlan)
            ' DeviceConfig from the system panel matches but raises nothing.
            Case CtlSystemMenus.SystemMenusClickEnum.DeviceConfig
        End Select
    End Sub
    ''' <summary>
    ''' Playback reuses the monitor-points panel with its menu and video-stream display turned off.
    ''' </summary>
    Private Sub BtnPlayBack_Click(sender As Object, e As EventArgs) Handles BtnPlayBack.Click
        CtlMonitorPoints1.ShowMenu = False
        CtlMonitorPoints1.ShowVideoStream = False
        SetMenuTitle(ButtonClickEnum.PlayBack, sender)
    End Sub

    ''' <summary>
    ''' Turns back on what BtnPlayBack_Click turned off, since both menus share one panel.
    ''' </summary>
    Private Sub BtnMonitorPoints_Click(sender As Object, e As EventArgs) Handles BtnMonitorPoints.Click
        CtlMonitorPoints1.ShowMenu = True
        CtlMonitorPoints1.ShowVideoStream = True
        SetMenuTitle(ButtonClickEnum.MonitorPoints, sender)
    End Sub
    Private Sub CtlMonitorPoints1_DeviceSelectedEvent(devInfo As ClsDBDevices.DBDeviceInfo, streamType As Integer) Handles CtlMonitorPoints1.DeviceSelectedEvent
        RaiseEvent DeviceSelectedEvent(devInfo, streamType)
    End Sub

    Private Sub BtnDeviceConfig_Click(sender As Object, e As EventArgs) Handles BtnDeviceConfig.Click
        SetMenuTitle(ButtonClickEnum.DeviceConfig, sender)
    End Sub

    Private Sub CtlPTZ1_PTZPresetEvent(presetIndex As Integer, presetAction As CtlPTZ.PresetActionEnum, success As Boolean, errorMsg As String) Handles CtlPTZ1.PTZPresetEvent
        RaiseEvent PTZPresetEvent(presetIndex, presetAction, success, errorMsg)
    End Sub

    Private Sub CtlPTZ1_PTZCustomPresetEvent(presetIndex As Integer, presetAction As CtlPTZ.PresetActionEnum, success As Boolean, errorMsg As String) Handles CtlPTZ1.PTZCustomPresetEvent
        RaiseEvent PTZCustomPresetEvent(presetIndex, presetAction, success, errorMsg)
    End Sub

    Private Sub BtnUserManager_Click(sender As Object, e As EventArgs) Handles BtnUserManager.Click
        SetMenuTitle(ButtonClickEnum.UserManager, sender)
    End Sub

    Private Sub CtlUserMenus1_UserMenuClickedEvent(menu As CtlUserMenus.UserMenusClickEnum) Handles CtlUserMenus1.UserMenuClickedEvent
        Select Case menu
            Case CtlUserMenus.UserMenusClickEnum.UserList
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.UserMenus_UserList)
            Case CtlUserMenus.UserMenusClickEnum.UserAdd
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.UserMenus_UserAdd)
            Case CtlUserMenus.UserMenusClickEnum.UserUpdate
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.UserMenus_UserUpdate)
            Case CtlUserMenus.UserMenusClickEnum.UserDelete
                RaiseEvent ButtonClickedEvent(ButtonClickEnum.UserMenus_UserDelete)
        End Select
    End Sub

    ''' <summary>
    ''' Log-off bypasses SetMenuTitle, so the selected menu, layout and title stay as they are.
    ''' </summary>
    Private Sub BtnLogOff_Click(sender As Object, e As EventArgs) Handles BtnLogOff.Click
        RaiseEvent ButtonClickedEvent(ButtonClickEnum.LogOff)
    End Sub

    Private Sub BtnAbout_Click(sender As Object, e As EventArgs) Handles BtnAbout.Click
        SetMenuTitle(ButtonClickEnum.About, sender)
    End Sub

    Private Sub CtlDateTimeCPU1_FreeDiskSizeAlertEvent(size As Long) Handles CtlDateTimeCPU1.FreeDiskSizeAlertEvent
        RaiseEvent FreeDiskSizeAlertEvent(size)
    End Sub

    ''' <summary>
    ''' Like log-off, sign-out only raises the event and leaves the menu layout untouched.
    ''' </summary>
    Private Sub BtnSignOut_Click(sender As Object, e As EventArgs) Handles BtnSignOut.Click
        RaiseEvent ButtonClickedEvent(ButtonClickEnum.SignOut)
    End Sub

    Private Sub CtlMonitorPoints1_DeviceDisconnectedEvent(devInfo As ClsDBDevices.DBDeviceInfo, playHandle As Integer) Handles CtlMonitorPoints1.DeviceDisconnectedEvent
        RaiseEvent DeviceDisconnectedEvent(devInfo, playHandle)
    End Sub
    ''' <summary>
    ''' Each button's text is read from the language tree under controls, ctlmenus and the button's
    ''' own name, so renaming a button requires a matching language entry.
    ''' </summary>
    Public Sub SetLang()
        BtnMonitorPoints.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnMonitorPoints").GetText
        BtnPTZ.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnPTZ").GetText
        BtnPlayBack.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnPlayBack").GetText
        BtnImageTool.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnImageTool").GetText
        BtnPicColor.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnPicColor").GetText
        BtnDeviceConfig.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnDeviceConfig").GetText
        BtnSystem.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnSystem").GetText
        BtnUserManager.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnUserManager").GetText
        BtnAdvanced.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnAdvanced").GetText
        BtnAbout.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnAbout").GetText
        BtnLogOff.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnLogOff").GetText
        BtnSignOut.Text = G_LangWK.GetUnit("controls").GetUnit("ctlmenus").GetUnit("BtnSignOut").GetText
        ' The child controls then load their own texts from the same language source.
        CtlDateTimeCPU1.SetLang()
        CtlMonitorPoints1.SetLang()
        CtlPTZ1.SetLang()
        CtlImageColor1.SetLang()
        CtlSystemMenus1.SetLang()
        CtlUserMenus1.SetLang()
    End Sub

    Private Sub CtlMonitorPoints1_DelayPreviewEvent(devInfo As ClsDBDevices.DBDeviceInfo, streamType As Integer, delayTime As Integer) Handles CtlMonitorPoints1.DelayPreviewEvent
        RaiseEvent DelayPreviewEvent(devInfo, streamType, delayTime)
    End Sub

    Private Sub CtlMonitorPoints1_DeviceInfoClickEvent(devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlMonitorPoints1.DeviceInfoClickEvent
        RaiseEvent DeviceInfoClickEvent(devInfo)
    End Sub

End Class
