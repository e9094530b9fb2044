Imports System.IO
Imports DORTELIN
Imports SysAppCtl
Imports Xunit

''' <summary>
''' The device tree jobs from Sub Main: the points editor (FrmMain.CtlMonitorPoints1) and the menu's
''' tree (CtlMenus1.CtlMonitorPoints1) with the live view they start, and the device search above the
''' editor (CtlSADPList1), against the simulated device of stubs/DeviceSDK/devices.config.
''' </summary>
<Collection("DeviceSDK")>
Public Class DeviceTreeTests
    Private Const SUPER_PASSWORD As String = "<SUPERUSER_PASSWORD>"
    Private ReadOnly m_Cfg As XElement = XDocument.Load(Path.Combine(AppContext.BaseDirectory, "devices.config")).Root.Element("Device")

    ''' <summary>
    ''' Runs the action once the window's loop runs again, so that a modal window it opens does not
    ''' block the steps.
    ''' </summary>
    Private Shared Function Later(ctl As Control, action As Action) As Boolean
        ctl.BeginInvoke(action)
        Return True
    End Function

    ''' <summary>
    ''' Opens the points page (the editor with the search above it) from the System menu.
    ''' </summary>
    Private Shared Sub ShowPointsPage(m As FrmMain)
        m.CtlMenus1.BtnSystem.PerformClick()
        Raise(m.CtlMenus1.CtlSystemMenus1.CtlPicButton1, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Assert.Same(m.TpMonitorPoints, m.TabMain.SelectedTab)
    End Sub

    Private Shared Function Node(tv As TreeView, key As String) As TreeNode
        Return tv.Nodes.Find(key, True).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Renames a node in place as a user types over its label.
    ''' </summary>
    Private Shared Sub TypeLabel(nd As TreeNode, text As String)
        If Not nd.IsEditing Then nd.BeginEdit()
        nd.TreeView.Controls.OfType(Of TextBox)().First().Text = text
        nd.EndEdit(False)
    End Sub

    ''' <summary>
    ''' Fills the device login of the points editor (an address found by the search stays) and confirms it.
    ''' </summary>
    Private Function FillLogin(name As String) As Func(Of Boolean)
        Return Function()
                   Dim login = Top(Of FrmMain)().CtlMonitorPoints1.CtlDeviceLoginInfo1
                   If Not login.Visible Then Return False
                   Find(Of CtlTextBox)(login, "CTxtDevName").Text = name
                   If CStr(Find(Of CtlTextBox)(login, "CTxtIP").Text) = "" Then Find(Of CtlTextBox)(login, "CTxtIP").Text = m_Cfg.Element("Address").Value
                   Find(Of CtlTextBox)(login, "CTxtPort").Text = m_Cfg.Element("SdkPort").Value
                   Find(Of CtlTextBox)(login, "CTxtUsername").Text = m_Cfg.Element("User").Value
                   Find(Of CtlTextBox)(login, "CTxtPassword").Text = m_Cfg.Element("Password").Value
                   Return Later(login, Sub() login.btnOK.PerformClick())
               End Function
    End Function

    Private Shared Function Saved(table As String, column As String) As String()
        Return G_DBWorker.GetDataSet("select " & column & " from " & table & " order by 1").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub PointsAndDevicesAreEditedSavedAndShownLive()
        NewDataDir()
        Dim m As FrmMain = Nothing
        Dim editor As CtlMonitorPoints = Nothing
        Dim menuTree As CtlMonitorPoints = Nothing
        Dim dev As ClsDBDevices.DBDeviceInfo = Nothing
        RunMain(60, Steps({
            LogInAs("dortelin", SUPER_PASSWORD),
            OnMain(Sub(main)
                       m = main
                       editor = m.CtlMonitorPoints1
                       menuTree = m.CtlMenus1.CtlMonitorPoints1
                       ShowPointsPage(m)
                       editor.TvMonitorPoints.SelectedNode = editor.TvMonitorPoints.Nodes(0)
                       editor.BtnAddPoint.PerformClick()
                       TypeLabel(editor.TvMonitorPoints.SelectedNode.Nodes(0), "Gate")
                       Assert.Equal({"Gate"}, Saved("dt_points", "point_name"))
                       editor.TvMonitorPoints.SelectedNode = editor.TvMonitorPoints.Nodes(0).Nodes(0)
                       editor.BtnAddDevice.PerformClick()
                   End Sub),
            FillLogin("Gate cam"),
            Function() G_Devices.ContainsDeviceName("Gate cam"),
            Function()
                Assert.Equal({"Gate cam"}, Saved("dt_devices", "device_name"))
                ' The menu's tree gets the new device with its stream nodes; double-clicking the main
                ' stream logs it in and shows it live in the selected tile.
                Dim leaf = Node(menuTree.TvMonitorPoints, "RealTime_TsmiStreamType0")
                menuTree.TvMonitorPoints.SelectedNode = leaf
                Raise(menuTree.TvMonitorPoints, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(leaf, MouseButtons.Left, 2, 0, 0))
                Return True
            End Function,
            Function() m.CtlMonitors1.SelectedMonitor.PlayHandle >= 0,
            Function()
                dev = m.CtlMonitors1.SelectedMonitor.Device
                Assert.True(G_ConnectingDevices.ContainsKey(dev.DeviceID))
                Assert.NotNull(dev.ONVIF)
                ' The stream type menu restarts the view on the sub stream.
                menuTree.TvMonitorPoints.SelectedNode = Node(menuTree.TvMonitorPoints, "Device_Gate cam")
                menuTree.TsmiStreamType1.PerformClick()
                Return True
            End Function,
            Function() m.CtlMonitors1.SelectedMonitor.PlayHandle >= 0 AndAlso m.CtlMonitors1.SelectedMonitor.StreamType = 1,
            Function()
                ' A delay from the tree asks for its seconds.
                Dim leaf = Node(menuTree.TvMonitorPoints, "Delay_TsmiStreamType0Delay")
                menuTree.TvMonitorPoints.SelectedNode = leaf
                Return Later(m, Sub() Raise(menuTree.TvMonitorPoints, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(leaf, MouseButtons.Left, 2, 0, 0)))
            End Function,
            Function()
                Dim box = Top(Of FrmInputBox)()
                If box Is Nothing Then Return False
                Find(Of CtlTextBox)(box, "CTxtInput").Text = "3"
                Return Click(box, "BtnOK")
            End Function,
            Function() m.CtlMonitors1.SelectedMonitor.DelayTime = 3 AndAlso m.CtlMonitors1.SelectedMonitor.PlayHandle >= 0,
            Function()
                ' Right-click on the device: its menu offers disconnect and device info.
                Dim devNode = Node(menuTree.TvMonitorPoints, "Device_Gate cam")
                Raise(menuTree.TvMonitorPoints, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(devNode, MouseButtons.Right, 1, 0, 0))
                Return menuTree.CmsMonitorPoints.Visible
            End Function,
            Function()
                Assert.True(menuTree.TsmiDisconnect.Available AndAlso menuTree.TsmiDisconnect.Enabled)
                Assert.True(menuTree.TsmiDevInfo.Available)
                menuTree.CmsMonitorPoints.Close()
                menuTree.TsmiDevInfo.PerformClick()
                Assert.True(m.TabMain.TabPages.Contains(m.TpDeviceConfig))
                menuTree.TsmiDisconnect.PerformClick()
                Return True
            End Function,
            Function() m.CtlMonitors1.SelectedMonitor.PlayHandle = -1 AndAlso Not G_ConnectingDevices.ContainsKey(dev.DeviceID),
            Function()
                ' Renamed and deleted in the editor.
                editor.TvMonitorPoints.SelectedNode = Node(editor.TvMonitorPoints, "Device_Gate cam")
                editor.BtnAlter.PerformClick()
                Return True
            End Function,
            FillLogin("Door cam"),
            Function() Saved("dt_devices", "device_name").SequenceEqual({"Door cam"}),
            Function()
                ' The device's storage plan goes with it.
                G_Plans.AddPlan(dev.DeviceID + 5, New ClsPlans.PlanInfo With {.PlanID = dev.DeviceID + 5, .PlanName = "Nightly", .DeviceID = dev.DeviceID})
                G_Plans.SavePlans()
                Return Later(m, Sub() editor.BtnDelete.PerformClick())
            End Function,
            Answer(True),
            Function() Saved("dt_devices", "device_name").Length = 0 AndAlso G_Plans.Plans(dev.DeviceID).Count = 0,
            Function()
                Dim pt = Node(editor.TvMonitorPoints, "Point")
                editor.TvMonitorPoints.SelectedNode = pt
                TypeLabel(pt, "Yard")
                Assert.Equal({"Yard"}, Saved("dt_points", "point_name"))
                ' An emptied name is not taken.
                TypeLabel(pt, "")
                Assert.Equal({"Yard"}, Saved("dt_points", "point_name"))
                Return Later(m, Sub() editor.BtnDelete.PerformClick())
            End Function,
            Answer(True),
            Function() Saved("dt_points", "point_name").Length = 0}, CloseMain()))
    End Sub

    <Fact>
    Public Sub DeviceSearchListsTheDeviceAddsItAndSeesItsNewAddress()
        NewDataDir()
        Dim m As FrmMain = Nothing
        Dim sadp As CtlSADPList = Nothing
        Dim grid As CtlDataGridViewEx = Nothing
        Dim ipOf = Function() Replace(CStr(grid.Rows(0).Cells("ip").Value), vbNullChar, "")
        Try
            RunMain(60, Steps({
                LogInAs("dortelin", SUPER_PASSWORD),
                OnMain(Sub(main)
                           m = main
                           sadp = m.CtlSADPList1
                           grid = sadp.CDgvSADPList
                           ShowPointsPage(m)
                           m.CtlMonitorPoints1.TvMonitorPoints.SelectedNode = m.CtlMonitorPoints1.TvMonitorPoints.Nodes(0)
                           m.CtlMonitorPoints1.BtnAddPoint.PerformClick()
                           sadp.BtnRefresh.PerformClick()
                       End Sub),
                Function() grid.Rows.Count > 0,
                Function()
                    Assert.Equal(1, grid.Rows.Count)
                    Assert.Equal(m_Cfg.Element("Address").Value, ipOf())
                    Assert.Equal(m_Cfg.Element("MAC").Value, Replace(CStr(grid.Rows(0).Cells("mac").Value), vbNullChar, ""))
                    ' Its support flags: IPv6 is supported, and DHCP is off (devices.config).
                    Dim status = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("status")
                    Assert.Equal(status.GetUnit("supported").GetText, grid.Rows(0).Cells("is_support_ipv6").Value)
                    Assert.Equal(status.GetUnit("Disabled").GetText, grid.Rows(0).Cells("ipv4_dhcp_status").Value)
                    ' Added to the client under the selected point through the device login.
                    grid.Rows(0).Selected = True
                    m.CtlMonitorPoints1.TvMonitorPoints.SelectedNode = m.CtlMonitorPoints1.TvMonitorPoints.Nodes(0).Nodes(0)
                    sadp.TsmiAddDeviceToClient.PerformClick()
                    Return True
                End Function,
                FillLogin("Found cam"),
                Function() G_Devices.ContainsDeviceName("Found cam"),
                Function()
                    Assert.Equal(m_Cfg.Element("Address").Value, G_Devices.Devices("Found cam").DeviceIP)
                    Assert.NotNull(Node(m.CtlMenus1.CtlMonitorPoints1.TvMonitorPoints, "Device_Found cam"))
                    ' A new address set with the admin password shows at the next search.
                    grid.Rows(0).Selected = True
                    Return Later(m, Sub() sadp.TsmiModifyDeviceNetworkParameters.PerformClick())
                End Function,
                Function()
                    Dim frm = Top(Of FrmSADPDeviceInfo)()
                    If frm Is Nothing Then Return False
                    Find(Of CtlTextBox)(frm, "CTxtIP").Text = "127.0.0.2"
                    Dim pwd = Find(Of CtlTextBox)(frm, "CTxtAdminPWD")
                    Assert.True(pwd.Bottom <= pwd.Parent.ClientSize.Height, "the admin password box is cut off")
                    pwd.Text = m_Cfg.Element("Password").Value
                    Return Click(frm, "btnModify")
                End Function,
                Function() Top(Of FrmSADPDeviceInfo)() Is Nothing AndAlso grid.Rows.Count = 1 AndAlso ipOf() = "127.0.0.2"}, CloseMain()))
        Finally
            ' The stand-in keeps its settings for the whole run: the address goes back for the other tests.
            Dim b = Function(name As String, size As Integer) Text.Encoding.ASCII.GetBytes(m_Cfg.Element(name).Value.PadRight(size, vbNullChar))
            Dim p As New ClsSADP.SADP_DEV_NET_PARAM With {.szIPv4Address = b("Address", 16), .szIPv4SubNetMask = b("SubnetMask", 16), .szIPv4Gateway = b("Gateway", 16),
                .szIPv6Address = b("IPv6Address", 128), .szIPv6Gateway = b("IPv6Gateway", 128), .byIPv6MaskLen = CByte(m_Cfg.Element("IPv6PrefixLength").Value),
                .wPort = CUShort(m_Cfg.Element("SdkPort").Value), .wHttpPort = CUShort(m_Cfg.Element("HttpPort").Value)}
            ClsSADP.SADP_ModifyDeviceNetParam(m_Cfg.Element("MAC").Value, m_Cfg.Element("Password").Value, p)
        End Try
    End Sub
End Class
