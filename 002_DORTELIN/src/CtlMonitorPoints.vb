' Shows a tree of point nodes and the device nodes under them, built from G_Points and G_Devices,
' in one of two modes chosen by ShowRootNode before Init. In editing mode a top root node holds
' the tree and points and devices are added, renamed, modified and deleted, then saved. In
' monitoring mode each device node gets a stream subtree for live and delayed preview. Every node
' is named "<TreeNodeTypeEnum value>_<name>", is classified by that prefix, and carries its data
' record in Tag. A preview request first logs the device in through HCLoginDevice when its LoginID
' is negative, then hands off to the host through DeviceSelectedEvent or DelayPreviewEvent. The
' host reports back through SelectedMonitorDevice, SelectedMonitorPlayHandle and SetStreamDelay,
' and ApplyStreamDelay uses those values to check and lock the menu item for what is playing.
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports DORTELIN.ClsXMSDK
Imports SysAppCtl
Imports SysONVIF
Imports SysUtility

Public Class CtlMonitorPoints
    ''' <summary>
    ''' Raised by SavePointsDevices after both the point and device collections have been written.
    ''' </summary>
    Public Event SavePointsDevicesEvent()
    Public Event PointSelectedEvent(ByVal point As ClsDBPoints.DBPointInfo)
    ''' <summary>
    ''' Raised for live preview: from DeviceLogin with a stream type forced into 0 to 2, from
    ''' MonitorPreview with the stored stream type, and from AfterSelect with 0 when stream subtrees
    ''' are hidden.
    ''' </summary>
    Public Event DeviceSelectedEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo, streamType As Integer)
    Public Event DeviceInfoClickEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    ''' <summary>
    ''' Raised by DisconnectMonitor with the monitored device and its play handle; the host's
    ''' handler does the actual closing.
    ''' </summary>
    Public Event DeviceDisconnectedEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal playHandle As Integer)
    ''' <summary>
    ''' Raised for delayed preview from Delay, the fixed delay menu items and the stream-type items;
    ''' delayTime is 1 to 180 from the prompt, or 3, 10 or 180 from the menu.
    ''' </summary>
    Public Event DelayPreviewEvent(ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal streamType As Integer, ByVal delayTime As Integer)


    Private m_devMap As Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo)
    Private m_devReconnetMap As Dictionary(Of Integer, DEVICE_INFO)

    Private m_talkDevice As DEVICE_INFO

    Private m_lTalkHandle As IntPtr
    Private m_pTalkDecodeBuf As IntPtr

    ''' <summary>
    ''' Maps each device node's key to its stream subtree, so ShowVideoStream can detach the subtree
    ''' and reattach it later, and SetLang can relabel it.
    ''' </summary>
    Private m_VideoNodes As Dictionary(Of String, TreeNode)

    ''' <summary>
    ''' A value of -1 means nothing is playing; ApplyStreamDelay and the stream-type handler treat
    ''' any value of 0 or more as an open stream.
    ''' </summary>
    Private m_SelectedMonitorPlayHandle As Integer

    ''' <summary>
    ''' A value of -1 means no stream type has been chosen. DeviceLogin replaces anything outside 0
    ''' to 2 with 0.
    ''' </summary>
    Private m_SelectedMonitorStreamType As Integer
    ''' <summary>
    ''' Zero means real-time preview; any other value is the delay last recorded through
    ''' SetStreamDelay.
    ''' </summary>
    Private m_SelectedMonitorDelayTime As Integer

    Public ReadOnly Property SelectedMonitorStreamType As Integer
        Get
            Return m_SelectedMonitorStreamType
        End Get
    End Property

    Public ReadOnly Property SelectedMonitorDelayTime As Integer
        Get
            Return m_SelectedMonitorDelayTime
        End Get
    End Property

    ''' <summary>
    ''' Lets the host record the mode that is actually playing, then refreshes the menu checks so
    ''' the matching item is locked.
    ''' </summary>
    Public Sub SetStreamDelay(streamType As Integer, delayTime As Integer)
        m_SelectedMonitorStreamType = streamType
        m_SelectedMonitorDelayTime = delayTime
        ApplyStreamDelay(streamType, delayTime)
    End Sub

    ''' <summary>
    ''' Holds a Boolean converted to Integer, so True is stored as -1 and False as 0; Init sets -1,
    ''' which means stream subtrees are shown.
    ''' </summary>
    Private m_ShowVideoStream As Integer

    ''' <summary>
    ''' True while the pointer is over the tree or the buffer panel; TmrShowDispBuf hides the panel
    ''' only after this has gone back to False.
    ''' </summary>
    Private m_IsShowDispBuf As Boolean

    ''' <summary>
    ''' True selects editing mode, with a root node, label editing and the add, alter and delete
    ''' buttons; False selects monitoring mode. It must be set before Init, which builds the tree
    ''' according to it.
    ''' </summary>
    Public Property ShowRootNode As Boolean

    ''' <summary>
    ''' When False, CmsMonitorPoints_Opening cancels every menu, and a right click falls through to
    ''' the buffer-panel logic.
    ''' </summary>
    Public Property ShowMenu As Boolean

    Public Property ShowVideoStream As Boolean
        Get
            Return m_ShowVideoStream <> 0
        End Get
        Set(value As Boolean)
            m_ShowVideoStream = value
            ' Stream subtrees exist only in monitoring mode, and m_VideoNodes stays Nothing until
            ' InitDevices has run with G_Devices loaded.
            If Not ShowRootNode AndAlso m_VideoNodes IsNot Nothing Then
                For Each key As String In m_VideoNodes.Keys
                    Dim nodes() As TreeNode = TvMonitorPoints.Nodes.Find(key, True)
                    If nodes.Count > 0 Then
                        ' A device node's only children are its stream subtree, so clearing them
                        ' detaches it; the dictionary keeps the subtree so it can be added back.
                        nodes(0).Nodes.Clear()
                        If value Then
                            nodes(0).Nodes.Add(m_VideoNodes(key))
                        End If
                    End If
                Next
            End If
        End Set
    End Property


    ''' <summary>
    ''' The getter returns the Tag of the device node at or above the selected node, so selecting
    ''' any node inside a stream subtree still resolves to its device.
    ''' </summary>
    Public Property SelectedDevice() As ClsDBDevices.DBDeviceInfo
        Get
            If SelectedDeviceNode IsNot Nothing Then
                If SelectedDeviceNode.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                    Return SelectedDeviceNode.Tag
                End If
            End If
            Return Nothing
        End Get
        Set(value As ClsDBDevices.DBDeviceInfo)
            ' Setting Nothing clears the play handle and the stream type to -1 and leaves the tree
            ' selection unchanged.
            If IsNothing(value) Then
                m_SelectedMonitorPlayHandle = -1
                m_SelectedMonitorStreamType = -1
            Else
                ' Only DeviceID is used: selecting the matching node fires AfterSelect, and the
                ' getter then returns that node's Tag, not the value passed in.
                HighLightDevice(value.DeviceID)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Climbs from the selected node toward the top and returns the first node with the Device
    ''' prefix; a level-0 node is never returned. For example, from a real-time leaf (device,
    ''' stream, real-time group, leaf) it climbs three levels.
    ''' </summary>
    Public ReadOnly Property SelectedDeviceNode As TreeNode
        Get
            Dim node As TreeNode = TvMonitorPoints.SelectedNode
            While node IsNot Nothing AndAlso node.Level > 0
                If node IsNot Nothing Then
                    If node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                        Return node
                    End If
                End If
                node = node.Parent
            End While
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Set by the host to the device whose stream is open; ApplyStreamDelay and DisconnectMonitor
    ''' compare against it.
    ''' </summary>
    Public Property SelectedMonitorDevice As ClsDBDevices.DBDeviceInfo

    Public Property SelectedMonitorPlayHandle As Integer
        Get
            Return m_SelectedMonitorPlayHandle
        End Get
        Set(value As Integer)
            m_SelectedMonitorPlayHandle = value
        End Set
    End Property

    '************************************************************
    '功能说明: 控件初始化
    '参   数: 
    '返 回 值: 
    '************************************************************
    Public Sub Init()
        ' Resets the selection state to "nothing playing, no stream type, real-time". Buttons stay
        ' disabled until AfterSelect enables them for the selected node.
        m_SelectedMonitorPlayHandle = -1
        m_SelectedMonitorStreamType = -1
        m_SelectedMonitorDelayTime = 0
        m_ShowVideoStream = -1

        BtnAddDevice.Enabled = False
        BtnAddPoint.Enabled = False
        BtnAlter.Enabled = False
        BtnDelete.Enabled = False
        PlButton.Visible = False
        CtlDeviceLoginInfo1.Visible = False
        TvMonitorPoints.Nodes.Clear()
        TvMonitorPoints.LabelEdit = False
        TvMonitorPoints.Enabled = True
        PlDispBuf.Visible = False
        m_IsShowDispBuf = False

        TsmiDevInfo.Visible = False

        ' Only editing mode gets the root node. Its image key "golbe" is what InitPoints and
        ' InitDevices test to decide whether points hang under it or sit at the top level.
        If ShowRootNode Then
            Dim text As String = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("TvMonitorPoints").GetText()
            TvMonitorPoints.Nodes.Add("tnPoints", text, "golbe")
            TvMonitorPoints.LabelEdit = True
            TvMonitorPoints.Nodes(0).ContextMenuStrip = CmsMonitorPoints
            PlButton.Visible = True
        End If

        ' Points must be built first, because InitDevices attaches each device by finding the
        ' point node whose PointID matches.
        InitPoints(TvMonitorPoints)
        InitDevices(TvMonitorPoints)
    End Sub

    '************************************************************
    '功能说明: 初始化所有区域
    '参   数: 
    '返 回 值: 
    '************************************************************
    Private Sub InitPoints(ByRef tv As TreeView)
        ' Builds at most two levels: top-level points, plus children whose parent is a top-level
        ' point. A child is placed only if its parent appears earlier in G_Points.Points; if no
        ' match is found, no node is added for it.
        If G_Points IsNot Nothing Then
            For Each point As ClsDBPoints.DBPointInfo In G_Points.Points
                Dim newNode As TreeNode
                Dim nodes As TreeNodeCollection
                ' ParentPointID 0 marks a top-level point. For example, point ID 1 with parent 0
                ' becomes a top node, and point ID 2 with parent 1 goes under it.
                If point.ParentPointID = 0 Then
                    If tv.Nodes.Count > 0 AndAlso tv.Nodes(0).ImageKey = "golbe" Then
                        newNode = tv.Nodes(0).Nodes.Add(TreeNodeTypeEnum.Point.ToString() & "_" & point.PointName, point.PointName)
                        nodes = tv.Nodes(0).Nodes
                    Else
                        newNode = tv.Nodes.Add(TreeNodeTypeEnum.Point.ToString() & "_" & point.PointName, point.PointName)
                        nodes = tv.Nodes
                    End If
                    newNode.Tag = point
                    newNode.ImageKey = "point"
                    newNode.SelectedImageKey = newNode.ImageKey
                Else
                    If tv.Nodes.Count > 0 AndAlso tv.Nodes(0).ImageKey = "golbe" Then
                        nodes = tv.Nodes(0).Nodes
                    Else
                        nodes = tv.Nodes
                    End If
                    ' Only the first matching parent receives the child; the loop exits on the
                    ' first hit.
                    For Each treeNode As TreeNode In nodes
                        Dim pt As ClsDBPoints.DBPointInfo = treeNode.Tag
                        If point.ParentPointID = pt.PointID Then
                            newNode = treeNode.Nodes.Add(TreeNodeTypeEnum.Point.ToString() & "_" & point.PointName, point.PointName)
                            newNode.Tag = point
                            newNode.ImageKey = "point"
                            newNode.SelectedImageKey = newNode.ImageKey
                            Exit For
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    '************************************************************
    '功能说明: 初始化设备
    '参   数: 
    '返 回 值: 
    '************************************************************
    Private Sub InitDevices(ByRef tv As TreeView)
        ' Each device is placed under the first point node whose PointID matches, searching
        ' top-level points and then their child points. A device whose PointID matches no point is
        ' not shown.
        If G_Devices IsNot Nothing Then
            m_VideoNodes = New Dictionary(Of String, TreeNode)
            For Each dev As ClsDBDevices.DBDeviceInfo In G_Devices.Devices
                Dim pt As New ClsDBPoints.DBPointInfo()
                Dim newNode As TreeNode
                Dim nodes As TreeNodeCollection
                ' Picks the same container that InitPoints filled, so in both modes this loop sees
                ' only point nodes.
                If tv.Nodes.Count > 0 AndAlso tv.Nodes(0).ImageKey = "golbe" Then
                    nodes = tv.Nodes(0).Nodes
                Else
                    nodes = tv.Nodes
                End If
                For Each treeNode As TreeNode In nodes
                    pt = treeNode.Tag
                    newNode = Nothing
                    If dev.PointID = pt.PointID Then
                        newNode = treeNode.Nodes.Add(TreeNodeTypeEnum.Device.ToString() & "_" & dev.DeviceName, dev.DeviceName)
                        newNode.Tag = dev
                        newNode.ImageKey = "device"
                        newNode.SelectedImageKey = newNode.ImageKey
                        InitVideoStream(newNode)
                        Exit For
                    Else
                        ' Child lists of a point can already hold device nodes added earlier in
                        ' this loop, so only nodes with the Point prefix are compared.
                        For Each nd As TreeNode In treeNode.Nodes
                            If nd.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
                                pt = nd.Tag
                                If dev.PointID = pt.PointID Then
                                    newNode = nd.Nodes.Add(TreeNodeTypeEnum.Device.ToString() & "_" & dev.DeviceName, dev.DeviceName)
                                    newNode.Tag = dev
                                    newNode.ImageKey = "device"
                                    newNode.SelectedImageKey = newNode.ImageKey
                                    InitVideoStream(newNode)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' Stops scanning top-level points once the device has been placed, so each
                    ' device appears once.
                    If newNode IsNot Nothing Then
                        Exit For
                    End If
                Next
            Next
            ' Expanding everything and then collapsing non-point nodes leaves every point open
            ' while device and stream subtrees stay folded.
            tv.ExpandAll()
            For Each treeNode As TreeNode In tv.Nodes
                CollapseButPoint(treeNode)
            Next
        End If
    End Sub

    ''' <summary>
    ''' In monitoring mode, gives the device node a stream subtree with a real-time group and a
    ''' delay group. Their leaves are copied from the TsmiRealTime and TsmiDelay drop-down items,
    ''' and each leaf takes the item's Tag as its value.
    ''' </summary>
    Private Sub InitVideoStream(devicenode As TreeNode)
        If Not ShowRootNode Then
            Dim streamNode = devicenode.Nodes.Add(TreeNodeTypeEnum.VideoStream.ToString() & "_" & TsmiStreamType.Name, TsmiStreamType.Text)
            Dim realtimeNode = streamNode.Nodes.Add(TreeNodeTypeEnum.RealTime.ToString() & "_" & TsmiRealTime.Name, TsmiRealTime.Text)
            Dim delayNode = streamNode.Nodes.Add(TreeNodeTypeEnum.Delay.ToString() & "_" & TsmiDelay.Name, TsmiDelay.Text)
            ' Image indices 3, 4 and 5 select the stream, real-time and delay icons from the
            ' tree's image list.
            streamNode.ImageIndex = 3
            streamNode.SelectedImageIndex = 3
            realtimeNode.ImageIndex = 4
            realtimeNode.SelectedImageIndex = 4
            ' The real-time group carries the device record rather than a number, so the IsNumeric
            ' tests on double-click ignore the group and act only on its leaves.
            realtimeNode.Tag = devicenode.Tag
            delayNode.ImageIndex = 5
            delayNode.SelectedImageIndex = 5

            For Each tsmi As ToolStripMenuItem In TsmiRealTime.DropDownItems
                ' The leaves built here omit the item named like TsmiStreamType2.
                If tsmi.Name <> TsmiStreamType2.Name Then
                    Dim tn = realtimeNode.Nodes.Add(TreeNodeTypeEnum.RealTime.ToString() & "_" & tsmi.Name, tsmi.Text)
                    tn.ImageIndex = 4
                    tn.SelectedImageIndex = 4
                    tn.Tag = tsmi.Tag
                    tn.Collapse()
                End If
            Next

            For Each tsmi As ToolStripMenuItem In TsmiDelay.DropDownItems
                Dim tn = delayNode.Nodes.Add(TreeNodeTypeEnum.Delay.ToString() & "_" & tsmi.Name, tsmi.Text)
                tn.ImageIndex = 5
                tn.SelectedImageIndex = 5
                tn.Tag = tsmi.Tag
                tn.Collapse()
            Next

            realtimeNode.Collapse()
            delayNode.Collapse()
            streamNode.Collapse()
            ' The stream node's parent is the device node, so the device stays collapsed after its
            ' subtree is built.
            streamNode.Parent.Collapse()
            ' Keyed by the device node's name; if two devices share a name, only the first one's
            ' subtree is registered.
            If Not m_VideoNodes.ContainsKey(devicenode.Name) Then
                m_VideoNodes.Add(devicenode.Name, streamNode)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Depth-first: children are handled before their parent, and every node without the Point
    ''' prefix is collapsed, so points remain expanded.
    ''' </summary>
    Private Sub CollapseButPoint(ByVal parentNode As TreeNode)
        For Each node As TreeNode In parentNode.Nodes
            CollapseButPoint(node)
            If Not node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
                node.Collapse()
            End If
        Next
    End Sub

    Private Function MessCallBack(ByVal lLoginID As Integer, ByVal pBuf As String, ByVal dwBufLen As UInteger, ByVal dwUser As IntPtr) As Boolean
        Dim mainForm As FrmMain = New FrmMain()
        Marshal.PtrToStructure(dwUser, mainForm)
        Return mainForm.DealwithAlarm(lLoginID, pBuf, dwBufLen)
    End Function
    Public Function GetDeviceMap() As Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo)
        Return m_devMap
    End Function


#Region "Talk Functions"
    Private Function StartTalkPlay(ByVal nPort As Integer) As Boolean
        Return True
    End Function
    Private Function StartTalk(ByRef pDevice As DEVICE_INFO) As Boolean

        Dim pIntPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(pDevice))
        Marshal.StructureToPtr(pDevice, pIntPtr, False)
        If pIntPtr = Nothing Then
            Return False
        End If
        Marshal.DestroyStructure(pIntPtr, GetType(DEVICE_INFO))
        Marshal.FreeHGlobal(pIntPtr)
        If m_lTalkHandle <> Nothing Then
            Return False
        End If
        m_lTalkHandle = New IntPtr(H264_DVR_StartLocalVoiceCom(pDevice.LoginID))
        If m_lTalkHandle <> Nothing Then
            Return True
        End If
        m_lTalkHandle = Nothing
        Return False
    End Function
    ''' <summary>
    ''' A zero handle means no voice session is open; stopping one resets the handle, so a second
    ''' call returns False.
    ''' </summary>
    Private Function StopTalk(ByRef pDevice As DEVICE_INFO) As Boolean
        If m_lTalkHandle <> Nothing Then
            H264_DVR_StopVoiceCom(m_lTalkHandle.ToInt32())
            m_lTalkHandle = Nothing
            Return True
        End If
        Return False
    End Function
    Private Function StopTalkPlay(ByVal nPort As Integer) As Boolean
        Return True
    End Function
    Private Function SendTalkData(ByVal pDataBuffer As IntPtr, ByVal dwDataLength As UInteger) As Boolean
        Return True
    End Function
    Private Function InputTalkData(ByVal pBuf As IntPtr, ByVal nBufLen As UInteger) As Boolean
        Return True
    End Function
#End Region


    Private Sub ReConnect(ByVal lLoginID As Integer, ByVal pchDVRIP As String, ByVal nDVRPort As Integer)

    End Sub

    ''' <summary>
    ''' Dispatches on the selected node, which NodeMouseClick has already set to the clicked node: a
    ''' real-time leaf starts live preview, a delay leaf prompts for a delay with the leaf's value
    ''' as the stream type, and a channel node starts channel preview.
    ''' </summary>
    Private Sub TvMonitorPoints_NodeMouseDoubleClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TvMonitorPoints.NodeMouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The tree is disabled while the login or prompt runs, so a second double-click cannot
            ' start another one before this one returns.
            TvMonitorPoints.Enabled = False
            Dim device As TreeNode = TvMonitorPoints.SelectedNode
            If device IsNot Nothing AndAlso device.Name.StartsWith(TreeNodeTypeEnum.RealTime.ToString()) AndAlso device.Tag IsNot Nothing AndAlso IsNumeric(device.Tag) Then
                DeviceLogin()
            ElseIf device IsNot Nothing AndAlso device.Name.StartsWith(TreeNodeTypeEnum.Delay.ToString()) AndAlso device.Tag IsNot Nothing AndAlso IsNumeric(device.Tag) Then
                Delay(device.Tag)
            ElseIf device IsNot Nothing AndAlso device.Name.StartsWith(TreeNodeTypeEnum.Channel.ToString()) Then
                MonitorPreview()
            End If
            TvMonitorPoints.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Starts live preview from the buffer panel using the real-time leaf it was shown beside, with
    ''' both controls disabled while the login runs.
    ''' </summary>
    Private Sub BtnDispBuf_Click(sender As Object, e As EventArgs) Handles BtnDispBuf.Click
        TvMonitorPoints.Enabled = False
        BtnDispBuf.Enabled = False
        DeviceLogin()
        BtnDispBuf.Enabled = True
        TvMonitorPoints.Enabled = True
    End Sub

    ''' <summary>
    ''' Only acts in monitoring mode, with a device node or real-time leaf selected. It fixes the
    ''' stream type, resets the delay to real-time, logs in if needed, copies the buffer count onto
    ''' the device, and raises DeviceSelectedEvent; a failed login shows ErrMsg instead.
    ''' </summary>
    Private Sub DeviceLogin()
        If Not ShowRootNode Then
            Dim nodeSel As TreeNode = TvMonitorPoints.SelectedNode
            Dim ErrMsg As String = ""
            If nodeSel IsNot Nothing AndAlso (nodeSel.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) OrElse nodeSel.Name.StartsWith(TreeNodeTypeEnum.RealTime.ToString())) Then
                Dim device As ClsDBDevices.DBDeviceInfo = SelectedDevice
                If nodeSel.Name.StartsWith(TreeNodeTypeEnum.RealTime.ToString()) Then
                    ' A real-time leaf's Tag is its stream type. When a device node itself is
                    ' selected, the previously stored type is kept.
                    m_SelectedMonitorStreamType = nodeSel.Tag
                End If

                ' Any type outside 0 to 2, including the -1 set by Init, falls back to 0.
                Select Case m_SelectedMonitorStreamType
                    Case 0, 1, 2
                    Case Else
                        m_SelectedMonitorStreamType = 0
                End Select
                ' Live preview always means a delay of 0; ApplyStreamDelay then updates the checks
                ' for that mode.
                m_SelectedMonitorDelayTime = 0
                ApplyStreamDelay(m_SelectedMonitorStreamType, 0)

                ' A non-negative LoginID means the device is already logged in, so preview reuses
                ' that session on channel 1.
                If device.LoginID >= 0 Then
                    ClsLog.WriteLog(device.DeviceIP & " Signed in before, LoginID=" & device.LoginID)
                    device.Channel = 1
                    ' The record is written back only when the buffer count changed, for example
                    ' from 4 to 6.
                    If device.DisplayBufNum <> CSTxtDispBuf.Value Then
                        device.DisplayBufNum = CSTxtDispBuf.Value
                        ' The device node's Tag is where SelectedDevice and the other handlers
                        ' read the record, so the update is stored there.
                        SelectedDeviceNode.Tag = device
                    End If
                    RaiseEvent DeviceSelectedEvent(device, m_SelectedMonitorStreamType)
                Else
                    ' HCLoginDevice fills deviceInfo and returns the login ID, or a negative value
                    ' with ErrMsg set.
                    Dim deviceInfo As New ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
                    Dim lRet As Integer = HCLoginDevice(device, deviceInfo, ErrMsg)
                    If lRet >= 0 Then
                        ClsLog.WriteLog(device.DeviceIP & " Device login succeeded, LoginID=" & lRet)
                        device.LoginID = lRet
                        device.Channel = 1
                        device.DeviceInfoV40 = deviceInfo
                        ' An ONVIF connection failure is swallowed, so preview still proceeds
                        ' without it.
                        Try
                            device.ONVIF = New ClsONVIF(device.DeviceIP, device.UserName, device.Password)
                        Catch ex As Exception

                        End Try
                        device.DisplayBufNum = CSTxtDispBuf.Value
                        SelectedDeviceNode.Tag = device
                        RaiseEvent DeviceSelectedEvent(device, m_SelectedMonitorStreamType)
                    Else
                        MsgBox(ErrMsg, MsgBoxStyle.Exclamation, G_MSG_TITLE)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prompts for a delay, accepts only whole values from 1 to 180 (so 0 and 181 get message 002),
    ''' logs the device in if needed, and then raises DelayPreviewEvent. The event is raised even if
    ''' that login fails.
    ''' </summary>
    Public Sub Delay(streamType As Integer)
        Dim caption As String = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("msgs").GetUnit("001").GetText()
        ' The prompt is numeric-only. Input that fails IsNumeric, such as an empty result, ends
        ' the method without a message.
        Dim dtime As String = SysInputBox(caption, G_MSG_TITLE, 0, -1, -1, ModAppCtl.TextFormatEnum.Numeric)
        If IsNumeric(dtime) Then
            If CInt(dtime) < 1 OrElse CInt(dtime) > 180 Then
                SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("msgs").GetUnit("002").GetText(), FrmMsgBox.SysMsgBoxStyle.vbOKOnly, G_MSG_TITLE)
            Else
                ' SelectedDevice is read on every use, and each read resolves through the tree
                ' selection to the device node's Tag.
                If SelectedDevice.LoginID < 0 Then
                    Dim device As ClsDBDevices.DBDeviceInfo
                    Dim deviceInfo As New ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
                    Dim ErrMsg As String = String.Empty
                    Dim lRet As Integer = HCLoginDevice(SelectedDevice, deviceInfo, ErrMsg)
                    device = SelectedDevice
                    If lRet >= 0 Then
                        ClsLog.WriteLog(SelectedDevice.DeviceIP & " Device login succeeded, LoginID=" & lRet)
                        device.LoginID = lRet
                        device.Channel = 1
                        device.DeviceInfoV40 = deviceInfo
                        SelectedDevice = device
                    End If
                End If
                RaiseEvent DelayPreviewEvent(SelectedDevice, streamType, CInt(dtime))
            End If
        End If
    End Sub

    '************************************************************
    '功能说明: 添加通道
    '参   数: deviceNode - 设备节点
    '          devicename - 设备名称
    '          channelNum - 通道号
    '          channelInfo - 通道信息
    '返 回 值: 
    '************************************************************
    Private Sub AddChannel(deviceNode As TreeNode, devicename As String, channelNum As Integer, channelInfo As ClsHCNetSDK.NET_DVR_IPCHANINFO)
        ' The channel node's key combines the device name and channel number, and its text is the
        ' channel number that MonitorPreview later reads back as the channel.
        Dim node As TreeNode = deviceNode.Nodes.Add(TreeNodeTypeEnum.Channel.ToString() & "_" & devicename & "_" & channelNum, channelNum)
        node.Tag = channelInfo
        node.ContextMenuStrip = CmsMonitorPoints
        node.ImageIndex = -1
        deviceNode.ExpandAll()
    End Sub

    ''' <summary>
    ''' Expects a channel node whose parent is a device node. On an existing session it previews the
    ''' channel number taken from the node text; after a fresh login it uses channel -1. In both
    ''' cases the device record replaces the channel node's Tag.
    ''' </summary>
    Private Sub MonitorPreview()
        If Not ShowRootNode Then
            Dim deviceNode As TreeNode = TvMonitorPoints.SelectedNode.Parent
            Dim channelNode As TreeNode = TvMonitorPoints.SelectedNode
            Dim ErrMsg As String = ""
            If deviceNode IsNot Nothing AndAlso deviceNode.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                Dim device As ClsDBDevices.DBDeviceInfo = deviceNode.Tag
                If device.LoginID >= 0 Then
                    ' The node text holds the channel number, so converting it gives the channel,
                    ' for example text "3" gives channel 3.
                    device.Channel = channelNode.Text
                    RaiseEvent DeviceSelectedEvent(device, m_SelectedMonitorStreamType)
                    channelNode.Tag = device
                Else
                    Dim deviceInfo As New ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
                    Dim lRet As Integer = HCLoginDevice(device, deviceInfo, ErrMsg)
                    If lRet >= 0 Then
                        device.LoginID = lRet
                        device.Channel = -1
                        device.DeviceInfoV40 = deviceInfo
                        RaiseEvent DeviceSelectedEvent(device, m_SelectedMonitorStreamType)
                        channelNode.Tag = device
                    Else
                        MsgBox(ErrMsg, MsgBoxStyle.Exclamation, G_MSG_TITLE)
                    End If
                End If
            End If
        End If
    End Sub

    '************************************************************
    '功能说明: 关闭监视
    '参   数: 
    '返 回 值: 
    '************************************************************
    Public Sub CloseMonitor(index As Integer)

        For Each node As TreeNode In TvMonitorPoints.Nodes
            For Each nd As TreeNode In node.Nodes
                For Each n As TreeNode In nd.Nodes
                    If n.Name.StartsWith(TreeNodeTypeEnum.Channel.ToString()) Then
                        Dim cnInfo As ClsHCNetSDK.NET_DVR_IPCHANINFO_V40 = n.Tag
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Public entry point for adding a device that was found elsewhere. It opens the login form
    ''' prefilled with the point name, address, port and a default user name, and the tree stays
    ''' disabled until the form reports Add or Cancel.
    ''' </summary>
    Public Sub AddDeviceToClient(ip As String, port As Integer)
        Dim node As TreeNode = TvMonitorPoints.SelectedNode
        If node IsNot Nothing AndAlso node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
            CtlDeviceLoginInfo1.Action = CtlDeviceLoginInfo.ActionEnum.AddNew
            CtlDeviceLoginInfo1.LoadDeviceInfo(node.Text, "", ip, port, "admin", "")
            CtlDeviceLoginInfo1.Visible = True
            TvMonitorPoints.Enabled = False
        Else
            MsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("msgs").GetUnit("000").GetText(), MsgBoxStyle.Exclamation, G_MSG_TITLE)
        End If
    End Sub

    ''' <summary>
    ''' Hides every item, then shows only the items that fit the mode and the node's level and type;
    ''' nodes that fit no rule cancel the menu.
    ''' </summary>
    Private Sub CmsMonitorPoints_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles CmsMonitorPoints.Opening
        If ShowMenu Then
            Dim node As TreeNode = TvMonitorPoints.SelectedNode
            If node Is Nothing Then
                e.Cancel = True
            Else
                TsmiAddDevice.Visible = False
                TsmiAddPoint.Visible = False
                TsmiAlter.Visible = False
                TsmiDelete.Visible = False
                TsmiStreamType.Visible = False
                TsmiDelay.Visible = False
                TsmiDisconnect.Visible = False
                TsmiDevInfo.Visible = False
                TsmiStreamType2.Visible = False
                ' Disconnect starts disabled and is enabled only for a logged-in device listed in
                ' G_ConnectingDevices.
                TsmiDisconnect.Enabled = False
                ' In editing mode the root is level 0 and top points are level 1, so the first two
                ' branches handle them before the general level 1 and 2 branch.
                If ShowRootNode AndAlso node.Level = 0 Then
                    TsmiAddPoint.Visible = True
                ElseIf ShowRootNode AndAlso node.Level = 1 Then
                    TsmiAddDevice.Visible = True
                    TsmiAddPoint.Visible = True
                    TsmiAlter.Visible = True
                    TsmiDelete.Visible = True
                ElseIf node.Level = 1 OrElse node.Level = 2 Then
                    If ShowRootNode AndAlso node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
                        TsmiAddDevice.Visible = True
                        TsmiAlter.Visible = True
                        TsmiDelete.Visible = True
                    ElseIf node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                        If ShowRootNode Then
                            TsmiAlter.Visible = True
                            TsmiDelete.Visible = True
                        Else
                            Dim device As ClsDBDevices.DBDeviceInfo = node.Tag
                            TsmiStreamType.Visible = True
                            TsmiDelay.Visible = True
                            TsmiDisconnect.Visible = True
                            TsmiDevInfo.Visible = True
                            ' Refreshes the check marks from the stored state before the menu
                            ' shows, so the item for what is playing appears checked and disabled.
                            ApplyStreamDelay(m_SelectedMonitorStreamType, m_SelectedMonitorDelayTime)
                            If device.LoginID >= 0 Then
                                If G_ConnectingDevices.ContainsKey(device.DeviceID) Then
                                    TsmiDisconnect.Enabled = True
                                End If
                            End If
                        End If
                    Else
                        e.Cancel = True
                    End If
                ElseIf node.Level = 3 Then
                    If ShowRootNode Then
                        TsmiAlter.Visible = True
                        TsmiDelete.Visible = True
                    ElseIf node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                        Dim device As ClsDBDevices.DBDeviceInfo = node.Tag
                        TsmiStreamType.Visible = True
                        TsmiDelay.Visible = True
                        TsmiDisconnect.Visible = True
                        TsmiDevInfo.Visible = True
                        ApplyStreamDelay(m_SelectedMonitorStreamType, m_SelectedMonitorDelayTime)
                        If device.LoginID >= 0 Then
                            If G_ConnectingDevices.ContainsKey(device.DeviceID) Then
                                TsmiDisconnect.Enabled = True
                            End If
                        End If
                    End If
                Else
                    e.Cancel = True
                End If
            End If
        Else
            e.Cancel = True
        End If
    End Sub


    Private Sub TsmiAddPoint_Click(sender As Object, e As EventArgs) Handles BtnAddPoint.Click, TsmiAddPoint.Click
        AddPoint()
    End Sub

    '************************************************************
    '功能说明: 添加区域
    '参   数: 
    '返 回 值: 
    '************************************************************
    Private Sub AddPoint()
        ' Creates a point under the selected node, which must exist: the root gives a top-level
        ' point, any other node must be a point whose ID becomes the parent. The new point is
        ' added to G_Points and put into label editing.
        Dim currentNode As TreeNode = TvMonitorPoints.TopNode
        Dim selectedNode As TreeNode = TvMonitorPoints.SelectedNode
        Dim pointInfo As New ClsDBPoints.DBPointInfo()
        pointInfo.PointName = TreeNodeTypeEnum.Point.ToString()
        pointInfo.PointID = 1
        If selectedNode.Level = 0 Then
            pointInfo.ParentPointID = 0
        Else
            Dim pointInfoParent As ClsDBPoints.DBPointInfo = selectedNode.Tag
            pointInfo.ParentPointID = pointInfoParent.PointID
        End If

        ' Takes the lowest unused ID from 1 upward; for example, with IDs 1, 2 and 4 taken, the
        ' new point gets 3.
        While G_Points.ContainsPointID(pointInfo.PointID)
            pointInfo.PointID += 1
        End While
        Dim index As Integer = 0
        ' Takes the first unused name from "Point", "Point1", "Point2" and so on, using the enum
        ' text as the base.
        While G_Points.ContainsPointName(pointInfo.PointName)
            index += 1
            pointInfo.PointName = TreeNodeTypeEnum.Point.ToString() & index
        End While
        index = 0

        ' The node key is the generated name, which already begins with the Point prefix, so
        ' prefix checks classify it as a point even after its label is renamed.
        Dim pointNode As TreeNode = selectedNode.Nodes.Add(pointInfo.PointName, pointInfo.PointName)

        G_Points.Add(pointInfo.PointName, pointInfo)
        pointNode.Tag = pointInfo
        pointNode.ContextMenuStrip = CmsMonitorPoints
        pointNode.ImageKey = "point"
        pointNode.SelectedImageKey = pointNode.ImageKey
        TvMonitorPoints.ExpandAll()
        ' Saving happens in AfterLabelEdit once the user confirms the name.
        pointNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Only point labels are handled. A null label means the text was left unchanged and an empty
    ''' label is rejected; otherwise the name must not already exist in G_Points, and then the
    ''' record is renamed and everything is saved.
    ''' </summary>
    Private Sub TvMonitorPoints_AfterLabelEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TvMonitorPoints.AfterLabelEdit
        If e.Node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
            Dim point As ClsDBPoints.DBPointInfo = e.Node.Tag
            If e.Label IsNot Nothing AndAlso e.Label.Length = 0 Then
                e.CancelEdit = True
            ElseIf Not String.IsNullOrEmpty(e.Label) AndAlso G_Points.ContainsPointName(e.Label) Then
                MsgBox("名称已存在！", MsgBoxStyle.Information, G_MSG_TITLE)
                e.CancelEdit = True
            Else
                ' When the label is Nothing, the node's existing text is kept as the name.
                point.PointName = IIf(e.Label Is Nothing, e.Node.Text, e.Label)
                e.Node.Tag = point
                SavePointsDevices()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes points and then devices, and only then notifies the host, so its handler sees both
    ''' files updated.
    ''' </summary>
    Private Sub SavePointsDevices()
        G_Points.SavePoints()
        G_Devices.SaveDevices()
        RaiseEvent SavePointsDevicesEvent()
    End Sub

    Private Sub TsmiDelete_Click(sender As Object, e As EventArgs) Handles BtnDelete.Click, TsmiDelete.Click
        Dim node As TreeNode = TvMonitorPoints.SelectedNode
        ' Message 005 has its "#x#" marker replaced by the node's text before the Yes/No
        ' confirmation.
        If SysMsgBox(Replace(G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("msgs").GetUnit("005").GetText(), "#x#", node.Text), FrmMsgBox.SysMsgBoxStyle.vbYesNo, G_MSG_TITLE) = FrmMsgBox.SysMsgBoxResult.vbYes Then
            DeletePointOrDevice(node)
        End If
    End Sub

    ''' <summary>
    ''' Deletes a subtree bottom-up. If any device anywhere in it is in G_ConnectingDevices, the
    ''' whole deletion is refused with a list of those devices, before anything is removed.
    ''' </summary>
    Private Sub DeletePointOrDevice(node As TreeNode)
        If node IsNot Nothing Then
            Dim msg3 As String = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("msgs").GetUnit("003").GetText()

            ' Children are checked first, so a point holding a connecting device is left entirely
            ' intact.
            If node.Nodes.Count > 0 Then
                Dim count As Integer = node.Nodes.Count
                Dim connectingDevices As Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo) = New Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo)
                CheckPointContainsConnectingDevices(node, connectingDevices)
                If connectingDevices.Count > 0 Then
                    Dim msg As String = G_LangWK.GetUnit("commons").GetUnit("device").GetText()
                    For Each dev As ClsDBDevices.DBDeviceInfo In connectingDevices.Values
                        msg &= vbCrLf & dev.DeviceName & "(" & dev.DeviceIP & ")"
                    Next
                    msg &= vbCrLf & msg3
                    SysMsgBox(msg, FrmMsgBox.SysMsgBoxStyle.vbInformation, G_MSG_TITLE)
                    Exit Sub
                Else
                    ' Removing from last to first keeps the indices that are still to be visited
                    ' valid as nodes drop out of the collection.
                    For i As Integer = count - 1 To 0 Step -1
                        Dim tn As TreeNode = node.Nodes(i)
                        DeletePointOrDevice(tn)
                    Next
                End If
            End If

            ' Stream subtree nodes in monitoring mode match neither prefix, so they are only
            ' removed from the tree.
            If node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
                Dim point As ClsDBPoints.DBPointInfo = node.Tag
                G_Points.Remove(point.PointName)
            ElseIf node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                Dim device As ClsDBDevices.DBDeviceInfo = node.Tag
                ' This check covers a device deleted on its own, when no parent pass has run.
                If G_ConnectingDevices.ContainsKey(device.DeviceID) Then
                    Dim msg As String = G_LangWK.GetUnit("commons").GetUnit("device").GetText()
                    SysMsgBox(msg & " " & device.DeviceName & " (" & device.DeviceIP & ") " & msg3, FrmMsgBox.SysMsgBoxStyle.vbInformation, G_MSG_TITLE)
                    Exit Sub
                End If
                Dim errMsg As String = ""
                ' The device is logged out before its records go; the result and errMsg are not
                ' checked.
                HCLogoutDevice(device.LoginID, errMsg)

                ' Plans and OSD settings belonging to the device are removed by its DeviceID, and
                ' plans are saved at once.
                Dim deviceplans As Collection(Of ClsPlans.PlanInfo) = G_Plans.Plans(device.DeviceID)
                For Each plan As ClsPlans.PlanInfo In deviceplans
                    G_Plans.RemovePlan(plan.PlanID)
                Next
                G_Plans.SavePlans()

                Dim deviceOSDs As Collection(Of SysONVIF.MediaConf.ClsOSD.OSDStructure) = G_OSDs.OSDs(device.DeviceID)
                For Each osd As SysONVIF.MediaConf.ClsOSD.OSDStructure In deviceOSDs
                    G_OSDs.Remove(device.DeviceID, osd)
                Next

                G_Devices.Remove(device.DeviceName)
            End If
            ' Every call saves, so deleting a point with two devices saves three times, once per
            ' node.
            node.Remove()
            SavePointsDevices()
        End If
    End Sub

    ''' <summary>
    ''' Post-order walk that adds each connecting device once, keyed by DeviceID; the caller passes
    ''' an empty dictionary and reads the result.
    ''' </summary>
    Private Sub CheckPointContainsConnectingDevices(node As TreeNode, ByRef connectingDevices As Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo))
        If node IsNot Nothing Then
            If node.Nodes.Count > 0 Then
                For i As Integer = node.Nodes.Count - 1 To 0 Step -1
                    Dim tn As TreeNode = node.Nodes.Item(i)
                    CheckPointContainsConnectingDevices(tn, connectingDevices)
                Next
            End If

            If node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                Dim device As ClsDBDevices.DBDeviceInfo = node.Tag

                If G_ConnectingDevices.ContainsKey(device.DeviceID) AndAlso Not connectingDevices.ContainsKey(device.DeviceID) Then
                    connectingDevices.Add(device.DeviceID, device)
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' A right click with nothing selected selects the node under the pointer, so the context menu
    ''' logic has a node to work with.
    ''' </summary>
    Private Sub TvMonitorPoints_MouseDown(sender As Object, e As MouseEventArgs) Handles TvMonitorPoints.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Right AndAlso TvMonitorPoints.SelectedNode Is Nothing Then
            Dim node As New TreeNode()
            node = TvMonitorPoints.GetNodeAt(e.X, e.Y)
            If node IsNot Nothing Then
                TvMonitorPoints.SelectedNode = node
                TvMonitorPoints.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A point is renamed in place, which BeforeLabelEdit allows only below the top level. A device
    ''' is edited through the login form in editing mode only, and not while it is connecting
    ''' (message 004).
    ''' </summary>
    Private Sub TsmiAlter_Click(sender As Object, e As EventArgs) Handles BtnAlter.Click, TsmiAlter.Click
        Dim node As TreeNode = TvMonitorPoints.SelectedNode
        If node IsNot Nothing Then
            If node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
                node.BeginEdit()
            ElseIf node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) AndAlso ShowRootNode Then
                Dim device As ClsDBDevices.DBDeviceInfo = node.Tag
                If G_ConnectingDevices.ContainsKey(device.DeviceID) Then
                    SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("msgs").GetUnit("004").GetText(), FrmMsgBox.SysMsgBoxStyle.vbInformation, G_MSG_TITLE)
                    Exit Sub
                End If
                CtlDeviceLoginInfo1.Action = CtlDeviceLoginInfo.ActionEnum.Modify
                ' The parent node's text is the point name shown in the form.
                CtlDeviceLoginInfo1.LoadDeviceInfo(node.Parent.Text, device.DeviceName, device.DeviceIP, device.DevicePort, device.UserName, device.Password)
                CtlDeviceLoginInfo1.Visible = True
                TvMonitorPoints.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Default port 8000 and empty fields; AddDevice later attaches the result to whatever node is
    ''' still selected, which the disabled tree keeps unchanged.
    ''' </summary>
    Private Sub TsmiAddDevice_Click(sender As Object, e As EventArgs) Handles BtnAddDevice.Click, TsmiAddDevice.Click
        If ShowRootNode Then
            CtlDeviceLoginInfo1.Action = CtlDeviceLoginInfo.ActionEnum.AddNew
            CtlDeviceLoginInfo1.LoadDeviceInfo(TvMonitorPoints.SelectedNode.Text, "", "", 8000, "", "")
            CtlDeviceLoginInfo1.Visible = True
            TvMonitorPoints.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Closes the form and re-enables the tree before adding, and saves even when AddDevice adds
    ''' nothing.
    ''' </summary>
    Private Sub CtlDeviceLoginInfo1_DeviceAdded(devinfo As ClsDBDevices.DBDeviceInfo) Handles CtlDeviceLoginInfo1.DeviceAdded
        CtlDeviceLoginInfo1.Visible = False
        TvMonitorPoints.Enabled = True
        AddDevice(devinfo.DeviceName, devinfo.DeviceIP, devinfo.DevicePort, devinfo.UserName, devinfo.Password)
        SavePointsDevices()
    End Sub

    ''' <summary>
    ''' ModifyDevice already saves devices; this handler saves again through SavePointsDevices so
    ''' the host is notified.
    ''' </summary>
    Private Sub CtlDeviceLoginInfo1_DeviceModify(devInfo As ClsDBDevices.DBDeviceInfo) Handles CtlDeviceLoginInfo1.DeviceModify
        CtlDeviceLoginInfo1.Visible = False
        TvMonitorPoints.Enabled = True
        ModifyDevice(devInfo.DeviceName, devInfo.DeviceIP, devInfo.DevicePort, devInfo.UserName, devInfo.Password)
        SavePointsDevices()
    End Sub

    ''' <summary>
    ''' Adds a device under the selected point only; if another node type is selected, nothing is
    ''' added.
    ''' </summary>
    Private Sub AddDevice(ByVal devicename As String, ByVal ip As String, ByVal port As Integer, ByVal username As String, ByVal password As String)
        Dim node As TreeNode = TvMonitorPoints.SelectedNode
        Dim pointInfo As ClsDBPoints.DBPointInfo
        Dim deviceInfo As New ClsDBDevices.DBDeviceInfo()
        Dim idset As New HashSet(Of Integer)
        deviceInfo.DeviceName = devicename
        deviceInfo.DeviceID = 0
        deviceInfo.DeviceIP = ip
        deviceInfo.DevicePort = port
        deviceInfo.UserName = username
        deviceInfo.Password = password
        ' LoginID -1 marks the device as not logged in, so the first preview calls HCLoginDevice.
        deviceInfo.LoginID = -1

        If node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
            pointInfo = node.Tag
            deviceInfo.PointID = pointInfo.PointID
            ' Takes the lowest unused DeviceID from 0 upward; for example, with 0 and 1 taken, the
            ' device gets 2.
            While G_Devices.ContainsDeviceID(deviceInfo.DeviceID)
                deviceInfo.DeviceID += 1
            End While
            Dim deviceNode As TreeNode = node.Nodes.Add(TreeNodeTypeEnum.Device.ToString() & "_" & deviceInfo.DeviceName, deviceInfo.DeviceName)
            G_Devices.Add(deviceInfo)
            deviceNode.Tag = deviceInfo
            deviceNode.ContextMenuStrip = CmsMonitorPoints
            deviceNode.ImageKey = "device"
            deviceNode.SelectedImageKey = deviceNode.ImageKey
            TvMonitorPoints.ExpandAll()
        End If
    End Sub

    ''' <summary>
    ''' Updates the record only if its DeviceID still exists in G_Devices, but renames the node's
    ''' text and key either way.
    ''' </summary>
    Private Sub ModifyDevice(ByVal devicename As String, ByVal ip As String, ByVal port As Integer, ByVal username As String, ByVal password As String)
        Dim node As TreeNode = TvMonitorPoints.SelectedNode
        Dim deviceInfo As ClsDBDevices.DBDeviceInfo = node.Tag
        If G_Devices.ContainsDeviceID(deviceInfo.DeviceID) Then
            deviceInfo.DeviceName = devicename
            deviceInfo.DeviceIP = ip
            deviceInfo.DevicePort = port
            deviceInfo.UserName = username
            deviceInfo.Password = password
            ' Resetting LoginID makes the next preview log in again with the new address and
            ' credentials.
            deviceInfo.LoginID = -1
            G_Devices.SaveDevices()
        End If
        node.Text = devicename
        node.Name = TreeNodeTypeEnum.Device.ToString() & "_" & devicename
    End Sub

    Private Sub CtlDeviceLoginInfo1_CancelButtonClicked() Handles CtlDeviceLoginInfo1.CancelButtonClicked
        CtlDeviceLoginInfo1.Visible = False
        TvMonitorPoints.Enabled = True
    End Sub

    ''' <summary>
    ''' Enables the buttons to match the selected node's level, as the editing-mode context menu
    ''' does, then tells the host what was selected.
    ''' </summary>
    Private Sub TvMonitorPoints_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TvMonitorPoints.AfterSelect
        Dim node As TreeNode = TvMonitorPoints.SelectedNode
        If node IsNot Nothing Then
            BtnAddDevice.Enabled = False
            BtnAddPoint.Enabled = False
            BtnAlter.Enabled = False
            BtnDelete.Enabled = False
            If node.Level = 0 Then
                BtnAddPoint.Enabled = True
            ElseIf node.Level = 1 Then
                BtnAddDevice.Enabled = True
                BtnAddPoint.Enabled = True
                BtnAlter.Enabled = True
                BtnDelete.Enabled = True
            ElseIf node.Level = 2 Then
                If node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
                    BtnAddDevice.Enabled = True
                    BtnAlter.Enabled = True
                    BtnDelete.Enabled = True
                ElseIf node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                    BtnAlter.Enabled = True
                    BtnDelete.Enabled = True
                End If
            ElseIf node.Level = 3 Then
                BtnAlter.Enabled = True
                BtnDelete.Enabled = True
            End If

            If node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
                Dim point As ClsDBPoints.DBPointInfo = e.Node.Tag
                RaiseEvent PointSelectedEvent(point)
            ElseIf node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) AndAlso Not m_ShowVideoStream Then
                Dim device As ClsDBDevices.DBDeviceInfo = node.Tag
                RaiseEvent DeviceSelectedEvent(device, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes the clicked fixed-delay item the only checked one across both delay submenus, maps it
    ''' to a stream type and delay, logs in if needed, and raises DelayPreviewEvent. The stored
    ''' stream type and delay are not changed here.
    ''' </summary>
    Private Sub TsmiDelay3_Click(sender As Object, e As EventArgs) Handles TsmiStreamType0Delay3M.Click, TsmiStreamType0Delay10M.Click, TsmiStreamType1Delay3S.Click, TsmiStreamType1Delay10S.Click, TsmiStreamType0Delay180M.Click, TsmiStreamType1Delay180S.Click
        For Each tsmi As ToolStripMenuItem In TsmiStreamType0Delay.DropDownItems
            tsmi.Checked = tsmi Is sender
        Next
        For Each tsmi As ToolStripMenuItem In TsmiStreamType1Delay.DropDownItems
            tsmi.Checked = tsmi Is sender
        Next
        If TryCast(sender, ToolStripMenuItem).Checked Then
            Dim streamType, delayTime As Integer

            ' For example, TsmiStreamType1Delay10S gives stream type 1 with delay 10, and
            ' TsmiStreamType0Delay180M gives stream type 0 with delay 180.
            Select Case TryCast(sender, ToolStripMenuItem).Name
                Case TsmiStreamType0Delay3M.Name
                    streamType = 0
                    delayTime = 3
                Case TsmiStreamType0Delay10M.Name
                    streamType = 0
                    delayTime = 10
                Case TsmiStreamType0Delay180M.Name
                    streamType = 0
                    delayTime = 180
                Case TsmiStreamType1Delay3S.Name
                    streamType = 1
                    delayTime = 3
                Case TsmiStreamType1Delay10S.Name
                    streamType = 1
                    delayTime = 10
                Case TsmiStreamType1Delay180S.Name
                    streamType = 1
                    delayTime = 180
            End Select

            If SelectedDevice.LoginID < 0 Then
                Dim device As ClsDBDevices.DBDeviceInfo
                Dim deviceInfo As New ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
                Dim ErrMsg As String = String.Empty
                Dim lRet As Integer = HCLoginDevice(SelectedDevice, deviceInfo, ErrMsg)
                device = SelectedDevice
                If lRet >= 0 Then
                    ClsLog.WriteLog(SelectedDevice.DeviceIP & " Device login succeeded, LoginID=" & lRet)
                    device.LoginID = lRet
                    device.Channel = 1
                    device.DeviceInfoV40 = deviceInfo
                    SelectedDevice = device
                End If
            End If

            ' ApplyStreamDelay clears all checks again and re-checks an item only when the
            ' selected device is the one playing, so the item checked above can end up unchecked.
            ApplyStreamDelay(streamType, delayTime)
            RaiseEvent DelayPreviewEvent(SelectedDevice, streamType, delayTime)
        End If
    End Sub

    ''' <summary>
    ''' Switches the stream type of the selected device. Any open stream is disconnected first, then
    ''' preview restarts live or with the stored delay.
    ''' </summary>
    Private Sub TsmiStreamType0_Click(sender As Object, e As EventArgs) Handles TsmiStreamType0.Click, TsmiStreamType1.Click, TsmiStreamType2.Click
        Dim node As TreeNode = TvMonitorPoints.SelectedNode
        If node IsNot Nothing AndAlso node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
            ' Any play handle other than -1 means a stream is open; the host receives the
            ' disconnect before the new preview request.
            If m_SelectedMonitorPlayHandle <> -1 OrElse (SelectedDevice IsNot Nothing AndAlso SelectedMonitorDevice IsNot Nothing AndAlso SelectedDevice.DeviceID = SelectedMonitorDevice.DeviceID AndAlso m_SelectedMonitorPlayHandle >= 0) Then
                DisconnectMonitor()
            End If
            ' Each stream-type item's Tag holds its type number.
            m_SelectedMonitorStreamType = TryCast(sender, ToolStripMenuItem).Tag
            ' A delay of 0 means live preview through DeviceLogin; otherwise the delayed preview
            ' is requested with the new type and the old delay.
            If m_SelectedMonitorDelayTime = 0 Then
                DeviceLogin()
            Else
                RaiseEvent DelayPreviewEvent(SelectedDevice, m_SelectedMonitorStreamType, m_SelectedMonitorDelayTime)
            End If
            ' The menu refresh always uses delay 0, even after a delayed request.
            ApplyStreamDelay(m_SelectedMonitorStreamType, 0)
        End If
    End Sub

    Private Sub TsmiDevInfo_Click(sender As Object, e As EventArgs) Handles TsmiDevInfo.Click
        RaiseEvent DeviceInfoClickEvent(SelectedDevice)
    End Sub

    ''' <summary>
    ''' Clears and enables every real-time and delay item. Then, only if the selected device is the
    ''' monitored one and a play handle of 0 or more exists, it checks and disables the item for the
    ''' given mode so that it cannot be chosen again.
    ''' </summary>
    Private Sub ApplyStreamDelay(streamType As Integer, delayTime As Integer)
        For Each tsmi As ToolStripMenuItem In TsmiRealTime.DropDownItems
            tsmi.Checked = False
            tsmi.Enabled = True
        Next
        For Each tsmi As ToolStripMenuItem In TsmiStreamType0Delay.DropDownItems
            tsmi.Checked = False
            tsmi.Enabled = True
        Next
        For Each tsmi As ToolStripMenuItem In TsmiStreamType1Delay.DropDownItems
            tsmi.Checked = False
            tsmi.Enabled = True
        Next

        If SelectedDevice IsNot Nothing AndAlso SelectedMonitorDevice IsNot Nothing AndAlso SelectedDevice.DeviceID = SelectedMonitorDevice.DeviceID AndAlso m_SelectedMonitorPlayHandle >= 0 Then
            ' Only delays 0, 3, 10 and 180 have menu items; another delay, such as 45 from the
            ' prompt, leaves everything unchecked.
            Select Case delayTime
                Case 0
                    Select Case streamType
                        Case 0
                            TsmiStreamType0.Checked = True
                            TsmiStreamType0.Enabled = False
                        Case 1
                            TsmiStreamType1.Checked = True
                            TsmiStreamType1.Enabled = False
                        Case 2
                            TsmiStreamType2.Checked = True
                            TsmiStreamType2.Enabled = False
                    End Select
                Case 3
                    ' Stream type 0 uses the items named with M, and any other type uses the items
                    ' named with S; for example, (1, 3) locks TsmiStreamType1Delay3S.
                    If streamType = 0 Then
                        TsmiStreamType0Delay3M.Checked = True
                        TsmiStreamType0Delay3M.Enabled = False
                    Else
                        TsmiStreamType1Delay3S.Checked = True
                        TsmiStreamType1Delay3S.Enabled = False
                    End If
                Case 10
                    If streamType = 0 Then
                        TsmiStreamType0Delay10M.Checked = True
                        TsmiStreamType0Delay10M.Enabled = False
                    Else
                        TsmiStreamType1Delay10S.Checked = True
                        TsmiStreamType1Delay10S.Enabled = False
                    End If
                Case 180
                    If streamType = 0 Then
                        TsmiStreamType0Delay180M.Checked = True
                        TsmiStreamType0Delay180M.Enabled = False
                    Else
                        TsmiStreamType1Delay180S.Checked = True
                        TsmiStreamType1Delay180S.Enabled = False
                    End If
            End Select
        End If
    End Sub

    Private Sub TvMonitorPoints_BeforeLabelEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TvMonitorPoints.BeforeLabelEdit
        ' The top-level node cannot be renamed, and only area nodes are renamed in place.
        If e.Node.Level = 0 OrElse Not e.Node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) Then
            e.CancelEdit = True
        End If
    End Sub

    Private Sub TsmiDisconnect_Click(sender As Object, e As EventArgs) Handles TsmiDisconnect.Click
        DisconnectMonitor()
    End Sub

    ''' <summary>
    ''' Does nothing when the host has not set a monitored device; otherwise the host closes the
    ''' stream identified by the handle.
    ''' </summary>
    Private Sub DisconnectMonitor()
        If Not IsNothing(SelectedMonitorDevice) Then
            RaiseEvent DeviceDisconnectedEvent(SelectedMonitorDevice, m_SelectedMonitorPlayHandle)
        End If
    End Sub

    ''' <summary>
    ''' Needs the tree built by Init first, because m_VideoNodes is read directly. It relabels
    ''' buttons, menus and every registered stream subtree from the language units.
    ''' </summary>
    Public Sub SetLang()
        BtnAddPoint.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiAddPoint").GetText()
        BtnAddDevice.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiAddDevice").GetText()
        BtnAlter.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiAlter").GetText()
        BtnDelete.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiDelete").GetText()
        CSTxtDispBuf.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CSTxtDispBuf").GetText()

        ' Each top-level menu item's language unit is looked up by the item's Name.
        For Each tsmi As ToolStripMenuItem In CmsMonitorPoints.Items
            tsmi.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit(tsmi.Name).GetText()
        Next
        For Each key As String In m_VideoNodes.Keys
            Dim nodes() As TreeNode = TvMonitorPoints.Nodes.Find(key, True)
            ' nodes(0) is the device node and its first child is the stream node; groups and
            ' leaves below it are relabelled by the part of their key after the first underscore.
            If nodes.Count > 0 AndAlso nodes(0).Nodes.Count > 0 Then
                nodes(0).Nodes(0).Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiStreamType").GetText()

                For Each nd As TreeNode In nodes(0).Nodes(0).Nodes
                    ' For example, "Delay_TsmiDelay" splits into "Delay" and "TsmiDelay", and the
                    ' second part selects the language unit.
                    Dim temp() As String = Split(nd.Name, "_")
                    nd.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiStreamType").GetUnit(temp(1)).GetText()

                    For Each nd1 As TreeNode In nd.Nodes
                        Dim tmp() As String = Split(nd1.Name, "_")
                        ' Leaf text comes from the unit of its group (temp(1)) nested with its own
                        ' item name (tmp(1)).
                        nd1.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiStreamType").GetUnit(temp(1)).GetUnit(tmp(1)).GetText()
                    Next
                Next

            End If
        Next

        For Each tsmi As ToolStripMenuItem In TsmiStreamType.DropDownItems
            tsmi.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiStreamType").GetUnit(tsmi.Name).GetText()
        Next
        For Each tsmi As ToolStripMenuItem In TsmiRealTime.DropDownItems
            tsmi.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiStreamType").GetUnit("TsmiRealTime").GetUnit(tsmi.Name).GetText()
        Next
        For Each tsmi As ToolStripMenuItem In TsmiDelay.DropDownItems
            tsmi.Text = G_LangWK.GetUnit("controls").GetUnit("CtlMonitorPoints").GetUnit("CmsMonitorPoints").GetUnit("TsmiStreamType").GetUnit("TsmiDelay").GetUnit(tsmi.Name).GetText()
        Next

        CtlDeviceLoginInfo1.SetLang()
    End Sub

    ''' <summary>
    ''' Searches below each top-level node, so the root and top points themselves are never
    ''' compared. It selects the first device with the given ID and returns whether one was found.
    ''' </summary>
    Public Function HighLightDevice(deviceID As Integer) As Boolean
        For Each node As TreeNode In TvMonitorPoints.Nodes
            If HighLightDevice(deviceID, node) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Checks the devices directly under the node and descends only into point nodes that have
    ''' children, so stream subtrees are never searched.
    ''' </summary>
    Private Function HighLightDevice(deviceID As Integer, parentNode As TreeNode) As Boolean
        For Each node As TreeNode In parentNode.Nodes
            If node.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                If CType(node.Tag, ClsDBDevices.DBDeviceInfo).DeviceID = deviceID Then
                    TvMonitorPoints.SelectedNode = node
                    Return True
                End If
            ElseIf node.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) AndAlso node.Nodes.Count > 0 Then
                If HighLightDevice(deviceID, node) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The parent delay menus carry a stream type in their Tag; clicking one opens the custom delay
    ''' prompt for that type.
    ''' </summary>
    Private Sub TsmiStreamType0Delay_Click(sender As Object, e As EventArgs) Handles TsmiStreamType0Delay.Click, TsmiStreamType1Delay.Click
        If IsNumeric(TryCast(sender, ToolStripMenuItem).Tag) Then
            Delay(TryCast(sender, ToolStripMenuItem).Tag)
        End If
    End Sub

    ''' <summary>
    ''' Any click hides the buffer panel and selects the clicked node, because a right click does
    ''' not select a node by itself.
    ''' </summary>
    Private Sub TvMonitorPoints_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TvMonitorPoints.NodeMouseClick
        ShowHideDispBuf(False)
        TvMonitorPoints.SelectedNode = e.Node
        ' With menus enabled, a right click on a point or device shows the context menu at the
        ' click position.
        If ShowMenu AndAlso e.Button = Windows.Forms.MouseButtons.Right Then
            If TvMonitorPoints.SelectedNode.Name.StartsWith(TreeNodeTypeEnum.Point.ToString()) OrElse TvMonitorPoints.SelectedNode.Name.StartsWith(TreeNodeTypeEnum.Device.ToString()) Then
                TvMonitorPoints.SelectedNode.ContextMenuStrip = CmsMonitorPoints
                CmsMonitorPoints.Show(TvMonitorPoints, e.Location)
            End If
        Else
            ' Every other click, including a right click when ShowMenu is False, re-shows the
            ' panel if the new selection is a real-time leaf.
            ShowHideDispBuf(True)
        End If
    End Sub

    ''' <summary>
    ''' Shared by the tree and every part of the buffer panel, so moving from one to the other sets
    ''' the flag again before the timer fires and the panel stays open.
    ''' </summary>
    Private Sub TvMonitorPoints_MouseEnter(sender As Object, e As EventArgs) Handles TvMonitorPoints.MouseEnter, CSTxtDispBuf.MouseEnter, CSTxtDispBuf.CaptionLMouseEnter, BtnDispBuf.MouseEnter
        m_IsShowDispBuf = True
        If Not PlDispBuf.Visible Then
            ShowHideDispBuf(True)
        End If
    End Sub

    ''' <summary>
    ''' Hiding is deferred to the timer, so the pointer can cross the gap between the tree and the
    ''' panel.
    ''' </summary>
    Private Sub TvMonitorPoints_MouseLeave(sender As Object, e As EventArgs) Handles TvMonitorPoints.MouseLeave, CSTxtDispBuf.MouseLeave, CSTxtDispBuf.CaptionLMouseLeave, BtnDispBuf.MouseLeave
        m_IsShowDispBuf = False
        TmrShowDispBuf.Enabled = True
    End Sub

    ''' <summary>
    ''' Hides the panel and stops the timer only if no MouseEnter has set the flag again since the
    ''' last MouseLeave.
    ''' </summary>
    Private Sub TmrShowDispBuf_Tick(sender As Object, e As EventArgs) Handles TmrShowDispBuf.Tick
        If Not m_IsShowDispBuf Then
            TmrShowDispBuf.Enabled = False
            ShowHideDispBuf(False)
        End If
    End Sub

    ''' <summary>
    ''' The panel is never shown in editing mode. In monitoring mode it appears only when the
    ''' selected node is a real-time leaf, which is the only node type that has a real-time group as
    ''' its parent.
    ''' </summary>
    Private Sub ShowHideDispBuf(visible As Boolean)
        If ShowRootNode Then
            PlDispBuf.Visible = False
        Else
            If visible Then
                Dim node As TreeNode = TvMonitorPoints.SelectedNode
                If Not IsNothing(node) Then
                    If node.Name.StartsWith(TreeNodeTypeEnum.RealTime.ToString()) AndAlso node.Parent.Name.StartsWith(TreeNodeTypeEnum.RealTime.ToString()) Then
                        ' Places the panel just left of the node's label; for example, a node at
                        ' left 60 with a panel width of 150 puts the panel at -90.
                        PlDispBuf.Left = node.Bounds.Left - PlDispBuf.Width
                        PlDispBuf.Top = node.Bounds.Top
                        PlDispBuf.Visible = True
                        Return
                    End If
                End If
                PlDispBuf.Visible = False
            Else
                PlDispBuf.Visible = False
            End If
        End If
    End Sub
End Class
