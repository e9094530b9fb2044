' Discovers devices on the local network through the ClsSADP wrappers and lists them in a grid,
' one row per MAC address. SADPStart registers DeviceFindCallBack, which only queues each reply
' under a lock. Each timer tick drains that queue into the grid through AddDeviceInfoToSADPList,
' and every 60th tick restarts discovery from an empty grid instead. Grid cells are addressed by
' column names taken from SADPInfoColumnEnum, so that enum, InitSADPGrid and the language keys
' read in SetLang must stay in step. Double-click or the context menu opens a modal
' FrmSADPDeviceInfo for a row; its change event updates the grid, restarts discovery and is raised
' again to the owner.
Imports System.Runtime.InteropServices
Imports NetFwTypeLib
Imports SysAppCtl
Imports System.Threading
Imports SysUtility

Public Class CtlSADPList

    Private Delegate Sub AddDeviceInfoToSADPListDelegate()

    ''' <summary>
    ''' Filled by DeviceFindCallBack and emptied by AddDeviceInfoToSADPList; both take the lock on
    ''' this queue object around Enqueue and Dequeue.
    ''' </summary>
    Private m_DeviceInfoQueue As Queue(Of ClsSADP.SADP_DEVICE_INFO_V40)
    ''' <summary>
    ''' Kept in a field so the callback delegate stays reachable, and is not collected, for as long
    ''' as discovery may invoke it; SADPStart replaces it on every restart.
    ''' </summary>
    Private m_CallBackDelegate As ClsSADP.PDEVICE_FIND_CALLBACK_V40
    ''' <summary>
    ''' Counts timer ticks since the last restart; reaching 60 triggers a fresh SADPStart, and both
    ''' the Refresh button and a modify result reset it to 0.
    ''' </summary>
    Private m_AutoRefreshInterval As Integer
    ''' <summary>
    ''' Declared WithEvents so that reassigning it in LoadDeviceInfoToSADPDeviceInfoForm moves the
    ''' DeviceModifiedEvent handler to the new form instance.
    ''' </summary>
    Private WithEvents m_FrmSADPDeviceInfo As New FrmSADPDeviceInfo
    ''' <summary>
    ''' Raised after every modify attempt reported by the device info form, whether it succeeded or
    ''' not, once the grid has been updated and discovery restarted.
    ''' </summary>
    Public Event DeviceModifiedEvent(ByVal macAddress As String, ByVal devNetParam As ClsSADP.SADP_DEV_NET_PARAM, modifiedSuccess As Boolean)

    ''' <summary>
    ''' Each member name becomes a column Name, the key used to read and write cells, and the
    ''' language key used by SetLang; the member order sets the column order in InitSADPGrid.
    ''' </summary>
    Private Enum SADPInfoColumnEnum
        id
        type
        status
        ip
        port
        service_port
        software_version
        ipv4_gateway
        http_port
        serial_number
        subnet_mask
        mac
        channels
        dsp_version
        start_time
        ipv6_address
        ipv6_gateway
        ipv6_subnet_prefix_length
        is_support_ipv6
        is_support_ipv6_modification
        is_support_dhcp
        ipv4_dhcp_status
        is_support_ezviz
        ezviz_status
    End Enum


    ''' <summary>
    ''' Resets the control to an idle, empty state: the timer stays off until SADPStart and no
    ''' callback is registered.
    ''' </summary>
    Public Sub Init()
        TmrSADPList.Enabled = False
        m_DeviceInfoQueue = New Queue(Of ClsSADP.SADP_DEVICE_INFO_V40)
        m_CallBackDelegate = Nothing
        InitSADPGrid()
    End Sub

    ''' <summary>
    ''' Clears and rebuilds every column; the header texts given here are defaults that SetLang
    ''' replaces by looking up each column's Name.
    ''' </summary>
    Private Sub InitSADPGrid()
        Me.CDgvSADPList.Columns.Clear()
        AddColumnForSADPList(SADPInfoColumnEnum.id.ToString, "编号")
        AddColumnForSADPList(SADPInfoColumnEnum.type.ToString, "设备类型")
        AddColumnForSADPList(SADPInfoColumnEnum.status.ToString, "激活状态")
        AddColumnForSADPList(SADPInfoColumnEnum.ip.ToString, "IP地址")
        AddColumnForSADPList(SADPInfoColumnEnum.port.ToString, "端口")
        AddColumnForSADPList(SADPInfoColumnEnum.service_port.ToString, "服务增强型端口")
        AddColumnForSADPList(SADPInfoColumnEnum.software_version.ToString, "软件版本")
        AddColumnForSADPList(SADPInfoColumnEnum.ipv4_gateway.ToString, "IPv4网关")
        AddColumnForSADPList(SADPInfoColumnEnum.http_port.ToString, "HTTP端口")
        AddColumnForSADPList(SADPInfoColumnEnum.serial_number.ToString, "设备序列号")
        AddColumnForSADPList(SADPInfoColumnEnum.subnet_mask.ToString, "子网掩码")
        AddColumnForSADPList(SADPInfoColumnEnum.mac.ToString, "物理地址")
        AddColumnForSADPList(SADPInfoColumnEnum.channels.ToString, "编码通道数")
        AddColumnForSADPList(SADPInfoColumnEnum.dsp_version.ToString, "DSP版本")
        AddColumnForSADPList(SADPInfoColumnEnum.start_time.ToString, "启动时间")
        AddColumnForSADPList(SADPInfoColumnEnum.ipv6_address.ToString, "IPv6地址")
        AddColumnForSADPList(SADPInfoColumnEnum.ipv6_gateway.ToString, "IPv6网关")
        AddColumnForSADPList(SADPInfoColumnEnum.ipv6_subnet_prefix_length.ToString, "IPv6子网前缀长度")
        AddColumnForSADPList(SADPInfoColumnEnum.is_support_ipv6.ToString, "是否支持IPv6")
        AddColumnForSADPList(SADPInfoColumnEnum.is_support_ipv6_modification.ToString, "是否支持修改IPv6")
        AddColumnForSADPList(SADPInfoColumnEnum.is_support_dhcp.ToString, "是否支持DHCP")
        AddColumnForSADPList(SADPInfoColumnEnum.ipv4_dhcp_status.ToString, "IPv4 DHCP状态")
        AddColumnForSADPList(SADPInfoColumnEnum.is_support_ezviz.ToString, "支持萤石云")
        AddColumnForSADPList(SADPInfoColumnEnum.ezviz_status.ToString, "萤石云状态")
    End Sub

    Private Sub AddColumnForSADPList(ByVal columnName As String, ByVal headerText As String)
        Me.CDgvSADPList.Columns.Add(New DataGridViewTextBoxColumnEx With {.Name = columnName, .HeaderText = headerText})
    End Sub

    ''' <summary>
    ''' Runs on each timer tick and loops until the queue is empty, turning each queued reply into
    ''' one grid row unless its MAC is already listed.
    ''' </summary>
    Private Sub AddDeviceInfoToSADPList()
        While (m_DeviceInfoQueue.Count > 0)
            Dim tmpDeviceInfo As ClsSADP.SADP_DEVICE_INFO_V40
            SyncLock m_DeviceInfoQueue
                tmpDeviceInfo = m_DeviceInfoQueue.Dequeue
            End SyncLock
            'Check Mac
            For Each row As DataGridViewRow In CDgvSADPList.Rows
                Try
                    ' Both sides are ASCII decodings of the same fixed MAC buffer, NUL padding
                    ' included, so a repeated reply from a device already listed matches and is
                    ' dropped; a comparison that throws also drops the reply.
                    If row.Cells(SADPInfoColumnEnum.mac.ToString).Value = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szMAC) Then Continue While
                Catch ex As Exception
                    Continue While
                End Try
            Next
            Try
                Dim activated As String = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("status").GetUnit("Activated").GetText
                Dim notactive As String = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("status").GetUnit("not active").GetText
                Dim supported As String = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("status").GetUnit("supported").GetText
                Dim notSupported As String = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("status").GetUnit("not supported").GetText
                Dim enabled As String = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("status").GetUnit("Enabled").GetText
                Dim disabled As String = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("status").GetUnit("Disabled").GetText

                ' The number is one more than the current row count, padded to three digits: with
                ' 4 rows the next id is "005", while 1000 rows give "1001" because PadLeft never
                ' truncates.
                Dim id As String = CStr(CDgvSADPList.Rows.Count + 1).PadLeft(3, "0")
                Dim type As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szSeries)
                ' This compares the byte value 1, not the character '1' (byte 49). That byte value
                ' is shown as not active and anything else as activated.
                Dim status As String = IIf(tmpDeviceInfo.struSadpDeviceInfo.byActivated = 1, notactive, activated)
                Dim ip As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szIPv4Address)
                Dim ipv4_gateway As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szIPv4Gateway)
                Dim port As String = tmpDeviceInfo.struSadpDeviceInfo.dwPort
                Dim software_version As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szDeviceSoftwareVersion)
                Dim http_port As String = CType(tmpDeviceInfo.struSadpDeviceInfo.wHttpPort, UInteger)
                Dim serial_number As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szSerialNO)
                Dim subnet_mask As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szIPv4SubnetMask)
                Dim mac As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szMAC)
                Dim channels As String = CType(tmpDeviceInfo.struSadpDeviceInfo.wDigitalChannelNum, UInteger)
                Dim dsp_version As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szDSPVersion)
                Dim start_time As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szBootTime)
                Dim ipv6_address As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szIPv6Address)
                Dim ipv6_gateway As String = System.Text.Encoding.ASCII.GetString(tmpDeviceInfo.struSadpDeviceInfo.szIPv6Gateway)
                Dim ipv6_subnet_prefix_length As String = tmpDeviceInfo.struSadpDeviceInfo.byIPv6MaskLen
                ' bySupport is a bit set: &H1 means IPv6, &H2 IPv6 modification, &H4 DHCP. For
                ' example, bySupport = 5 gives IPv6 supported, IPv6 modification not supported and
                ' DHCP supported.
                Dim is_support_ipv6 As String = IIf((tmpDeviceInfo.struSadpDeviceInfo.bySupport And &H1) <> 0, supported, notSupported)
                Dim is_support_ipv6_modification As String = IIf((tmpDeviceInfo.struSadpDeviceInfo.bySupport And &H2) <> 0, supported, notSupported)
                Dim is_support_dhcp As String = IIf((tmpDeviceInfo.struSadpDeviceInfo.bySupport And &H4) <> 0, supported, notSupported)
                Dim ipv4_dhcp_status As String = IIf(tmpDeviceInfo.struSadpDeviceInfo.byDhcpEnabled = 1, supported, notSupported)
                Dim is_support_ezviz As String = IIf(tmpDeviceInfo.struSadpDeviceInfo.byEZVIZCode = 1, supported, notSupported)
                Dim ezviz_status As String = IIf(tmpDeviceInfo.struSadpDeviceInfo.byEZVIZCode = 1, supported, notSupported)

                ' Cells are filled by column name after the row is added; any exception in this
                ' block is logged, and the loop still updates the count and moves on to the next
                ' queued reply.
                Dim row As DataGridViewRow = Me.CDgvSADPList.AddNewRow
                row.Cells(SADPInfoColumnEnum.id.ToString).Value = id   '编号
                row.Cells(SADPInfoColumnEnum.type.ToString).Value = type   '设备类型
                row.Cells(SADPInfoColumnEnum.status.ToString).Value = status   '激活状态
                row.Cells(SADPInfoColumnEnum.ip.ToString).Value = ip   'IP地址
                row.Cells(SADPInfoColumnEnum.port.ToString).Value = port   '端口
                ' The service port column is always filled with the fixed text "N/A"; no field of
                ' the reply is read for it.
                row.Cells(SADPInfoColumnEnum.service_port.ToString).Value = "N/A"   '服务增强型端口
                row.Cells(SADPInfoColumnEnum.software_version.ToString).Value = software_version   '软件版本
                row.Cells(SADPInfoColumnEnum.ipv4_gateway.ToString).Value = ipv4_gateway   'IPv4 网关
                row.Cells(SADPInfoColumnEnum.http_port.ToString).Value = http_port   'HTTP 端口
                row.Cells(SADPInfoColumnEnum.serial_number.ToString).Value = serial_number   '设备序列号
                row.Cells(SADPInfoColumnEnum.subnet_mask.ToString).Value = subnet_mask   '子网掩码
                row.Cells(SADPInfoColumnEnum.mac.ToString).Value = mac   '物理地址
                row.Cells(SADPInfoColumnEnum.channels.ToString).Value = channels   '编码通道数
                row.Cells(SADPInfoColumnEnum.dsp_version.ToString).Value = dsp_version   'DSP 版本
                row.Cells(SADPInfoColumnEnum.start_time.ToString).Value = start_time   '开启时间

                row.Cells(SADPInfoColumnEnum.ipv6_address.ToString).Value = ipv6_address   'IPv6 地址
                row.Cells(SADPInfoColumnEnum.ipv6_gateway.ToString).Value = ipv6_gateway   'IPv6 网关
                row.Cells(SADPInfoColumnEnum.ipv6_subnet_prefix_length.ToString).Value = ipv6_subnet_prefix_length   'IPv6子网前缀长度
                row.Cells(SADPInfoColumnEnum.is_support_ipv6.ToString).Value = is_support_ipv6   ' 是否支持 IPv6
                row.Cells(SADPInfoColumnEnum.is_support_ipv6_modification.ToString).Value = is_support_ipv6_modification   '是否支持修改 IPv6
                ' These two DHCP cells show the Enabled and Disabled texts computed from the same
                ' bits, not the supported texts held in is_support_dhcp and ipv4_dhcp_status.
                row.Cells(SADPInfoColumnEnum.is_support_dhcp.ToString).Value = IIf((tmpDeviceInfo.struSadpDeviceInfo.bySupport And &H4) <> 0, enabled, disabled)    '是否支持 DHCP
                row.Cells(SADPInfoColumnEnum.ipv4_dhcp_status.ToString).Value = IIf(tmpDeviceInfo.struSadpDeviceInfo.byDhcpEnabled = 1, enabled, disabled)   'IPv4 DHCP 状态
                row.Cells(SADPInfoColumnEnum.is_support_ezviz.ToString).Value = is_support_ezviz   ' 支持萤石云
                row.Cells(SADPInfoColumnEnum.ezviz_status.ToString).Value = ezviz_status   '萤石云状态
            Catch ex As Exception
                ClsLog.WriteLog(ex.Message)
            End Try
            ' Updated after every reply not skipped as a duplicate, so the label follows the row
            ' count while the queue drains.
            Me.LblDeviceCount.Text = Me.CDgvSADPList.Rows.Count
        End While
    End Sub

    ''' <summary>
    ''' Only enqueues the reply under the lock; all grid work waits for the next timer tick.
    ''' </summary>
    Private Sub DeviceFindCallBack(ByVal lpDeviceInfoV40 As ClsSADP.SADP_DEVICE_INFO_V40, ByVal pUserData As IntPtr)
        SyncLock m_DeviceInfoQueue
            m_DeviceInfoQueue.Enqueue(lpDeviceInfoV40)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Clears the grid and label, registers a new callback and restarts the search; the timer is
    ''' enabled last so draining begins only once the new search is running.
    ''' </summary>
    Public Sub SADPStart()
        Me.CDgvSADPList.Rows.Clear()
        Me.LblDeviceCount.Text = Me.CDgvSADPList.Rows.Count
        m_CallBackDelegate = New ClsSADP.PDEVICE_FIND_CALLBACK_V40(AddressOf DeviceFindCallBack)
        ' Stopping first ends any search still running before the new one registers its callback.
        ClsSADP.SADP_Stop()
        ClsSADP.SADP_Start_V40(m_CallBackDelegate, 0, Nothing)
        ClsSADP.SADP_SetAutoRequestInterval(3)
        ' Blocks the calling thread for one second before the timer starts draining replies.
        System.Threading.Thread.Sleep(1000)
        Me.TmrSADPList.Enabled = True
    End Sub

    Private Sub BtnRefresh_Click(sender As Object, e As EventArgs) Handles BtnRefresh.Click
        ' Resetting the tick counter puts the next automatic restart a full 60 ticks away.
        m_AutoRefreshInterval = 0
        Try
            ' Any firewall error is logged and discovery still restarts.
            AllowToPassFW()
        Catch ex As Exception
            ClsLog.WriteLog(ex.Message)
        End Try
        SADPStart()
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Init must follow InitializeComponent because it uses the designer's grid and timer.
        Init()
    End Sub

    Private Sub CDgvSADPList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvSADPList.CellDoubleClick
        ' A negative index means the header was double-clicked, which opens nothing.
        If e.RowIndex >= 0 Then
            Dim selectedRow = Me.CDgvSADPList.Rows.Item(e.RowIndex)
            Me.LoadDeviceInfoToSADPDeviceInfoForm(selectedRow)
        End If
    End Sub

    ''' <summary>
    ''' Disposes the previous form and builds a new one for each call, so every dialog starts from
    ''' fresh state and only the current instance's events reach this control.
    ''' </summary>
    Public Sub LoadDeviceInfoToSADPDeviceInfoForm(gridrow As DataGridViewRow)
        If m_FrmSADPDeviceInfo IsNot Nothing Then m_FrmSADPDeviceInfo.Dispose()
        m_FrmSADPDeviceInfo = New FrmSADPDeviceInfo
        m_FrmSADPDeviceInfo.SetLang()
        ' Cell values are passed as they are stored, so decoded strings still carry their NUL
        ' padding.
        m_FrmSADPDeviceInfo.LoadDeviceInfo(gridrow.Cells(SADPInfoColumnEnum.mac.ToString).Value, gridrow.Cells(SADPInfoColumnEnum.software_version.ToString).Value _
                                        , gridrow.Cells(SADPInfoColumnEnum.serial_number.ToString).Value, gridrow.Cells(SADPInfoColumnEnum.ip.ToString).Value, gridrow.Cells(SADPInfoColumnEnum.port.ToString).Value, gridrow.Cells(SADPInfoColumnEnum.subnet_mask.ToString).Value _
                                        , gridrow.Cells(SADPInfoColumnEnum.ipv4_gateway.ToString).Value, gridrow.Cells(SADPInfoColumnEnum.ipv6_address.ToString).Value, gridrow.Cells(SADPInfoColumnEnum.ipv6_gateway.ToString).Value, gridrow.Cells(SADPInfoColumnEnum.ipv6_subnet_prefix_length.ToString).Value _
                                         , gridrow.Cells(SADPInfoColumnEnum.http_port.ToString).Value)

        m_FrmSADPDeviceInfo.ShowInTaskbar = False
        m_FrmSADPDeviceInfo.StartPosition = FormStartPosition.CenterParent
        ' Modal with G_FormMain as owner, so the call returns only after the dialog closes.
        m_FrmSADPDeviceInfo.ShowDialog(G_FormMain)
    End Sub

    ''' <summary>
    ''' Drains queued replies on most ticks; on the 60th tick it restarts discovery instead of
    ''' draining.
    ''' </summary>
    Private Sub TmrSADPList_Tick(sender As Object, e As EventArgs) Handles TmrSADPList.Tick
        m_AutoRefreshInterval += 1
        If m_AutoRefreshInterval = 60 Then
            ' The timer is stopped before SADPStart so no tick drains while the grid is cleared;
            ' SADPStart enables it again at its end.
            TmrSADPList.Enabled = False
            m_AutoRefreshInterval = 0
            Me.SADPStart()
        Else
            AddDeviceInfoToSADPList()
        End If
    End Sub

    Private Sub TsmiModifyDeviceNetworkParameters_Click(sender As Object, e As EventArgs) Handles TsmiModifyDeviceNetworkParameters.Click
        ' Acts only on the first selected row; with no selection nothing opens.
        If Me.CDgvSADPList.SelectedRows.Count > 0 Then
            Dim selectedRow = Me.CDgvSADPList.SelectedRows.Item(0)
            LoadDeviceInfoToSADPDeviceInfoForm(selectedRow)
        End If
    End Sub

    Private Sub TsmiAddDeviceToClient_Click(sender As Object, e As EventArgs) Handles TsmiAddDeviceToClient.Click
        If Me.CDgvSADPList.SelectedRows.Count > 0 Then
            Dim selectedRow = Me.CDgvSADPList.SelectedRows.Item(0)
            ' The cell keeps the NUL padding of the SADP buffer, which is no part of the address.
            Dim ip As String = Replace(selectedRow.Cells(SADPInfoColumnEnum.ip.ToString).Value, vbNullChar, "")
            ' The port cell holds the decimal text of dwPort, converted implicitly back to Integer
            ' here.
            Dim port As Integer = selectedRow.Cells(SADPInfoColumnEnum.port.ToString).Value
            RaiseEvent AddDeviceToClientEvent(ip, port)
        End If
    End Sub

    ''' <summary>
    ''' On success, copies the new network parameters into the row whose MAC matches, then resets
    ''' the tick counter, restarts discovery and forwards the event.
    ''' </summary>
    Private Sub m_FrmSADPDeviceInfo_DeviceModifiedEvent(macAddress As String, devNetParam As ClsSADP.SADP_DEV_NET_PARAM, modifiedSuccess As Boolean) Handles m_FrmSADPDeviceInfo.DeviceModifiedEvent
        If modifiedSuccess Then
            For Each row As DataGridViewRow In CDgvSADPList.Rows
                ' The stored MAC still has its NUL padding, so it is stripped before comparing
                ' with macAddress.
                If Replace(row.Cells(SADPInfoColumnEnum.mac.ToString).Value, vbNullChar, "") = macAddress Then
                    row.Cells(SADPInfoColumnEnum.ip.ToString).Value = System.Text.Encoding.ASCII.GetString(devNetParam.szIPv4Address)
                    row.Cells(SADPInfoColumnEnum.subnet_mask.ToString).Value = System.Text.Encoding.ASCII.GetString(devNetParam.szIPv4SubNetMask)
                    row.Cells(SADPInfoColumnEnum.ipv4_gateway.ToString).Value = System.Text.Encoding.ASCII.GetString(devNetParam.szIPv4Gateway)
                    row.Cells(SADPInfoColumnEnum.ipv6_address.ToString).Value = System.Text.Encoding.ASCII.GetString(devNetParam.szIPv6Address)
                    row.Cells(SADPInfoColumnEnum.ipv6_gateway.ToString).Value = System.Text.Encoding.ASCII.GetString(devNetParam.szIPv6Gateway)
                    ' Ports and the prefix length are written as decimal text, the same form used
                    ' when rows are first filled.
                    row.Cells(SADPInfoColumnEnum.ipv6_subnet_prefix_length.ToString).Value = CStr(devNetParam.byIPv6MaskLen)
                    row.Cells(SADPInfoColumnEnum.port.ToString).Value = CStr(CType(devNetParam.wPort, UInteger))
                    row.Cells(SADPInfoColumnEnum.http_port.ToString).Value = CStr(CType(devNetParam.wHttpPort, UInteger))
                End If
            Next
        End If
        m_AutoRefreshInterval = 0
        ' Restarting clears every row and rebuilds the list from fresh replies.
        Me.SADPStart()
        RaiseEvent DeviceModifiedEvent(macAddress, devNetParam, modifiedSuccess)
    End Sub

    Public Sub SetLang()
        Me.BtnRefresh.Text = G_LangWK.GetUnit("commons").GetUnit("refresh").GetText
        Me.LblDeviceCountText.Text = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("LblDeviceCountText").GetText
        Me.LblToolTip.Text = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("LblToolTip").GetText
        Me.TsmiModifyDeviceNetworkParameters.Text = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("TsmiModifyDeviceNetworkParameters").GetText
        Me.TsmiAddDeviceToClient.Text = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("TsmiAddDeviceToClient").GetText

        For Each column As DataGridViewColumn In Me.CDgvSADPList.Columns
            ' Each header is looked up under the column's Name, so a language file needs one entry
            ' per SADPInfoColumnEnum member.
            column.HeaderText = G_LangWK.GetUnit("controls").GetUnit("CtlSADPList").GetUnit("CDgvSADPList").GetUnit(column.Name).GetText
        Next

    End Sub

    ''' <summary>
    ''' Uses the Windows Firewall COM objects to add this executable to the current profile's
    ''' authorized applications, unless an entry for its path already exists.
    ''' </summary>
    Private Sub AllowToPassFW()
        Dim fwMgr As INetFwMgr = CType(CreateObject("HNetCfg.FwMgr"), INetFwMgr)
        Dim authApp As INetFwAuthorizedApplication
        For Each app As INetFwAuthorizedApplication In fwMgr.LocalPolicy.CurrentProfile.AuthorizedApplications
            ' Paths are compared after UCase, so entries differing only in letter case count as
            ' already present.
            If UCase(app.ProcessImageFileName) = UCase(Application.ExecutablePath) Then
                Return
            End If
        Next
        authApp = CType(CreateObject("HNetCfg.FwAuthorizedApplication"), INetFwAuthorizedApplication)
        authApp.Name = "DORTELIN"
        authApp.ProcessImageFileName = Application.ExecutablePath
        authApp.Enabled = True
        ' The new entry is enabled and named "DORTELIN", pointing at the running executable's
        ' path.
        fwMgr.LocalPolicy.CurrentProfile.AuthorizedApplications.Add(authApp)
    End Sub

    Public Event AddDeviceToClientEvent(ip As String, port As Integer)
    ''' <summary>
    ''' SendMessageTimeout from user32, used by ChangeReg for a broadcast with a time limit.
    ''' </summary>
    Public Declare Auto Function SendMessageTimeout Lib "user32.dll" (windowHandle As IntPtr, Msg As UInt32, wParam As IntPtr, lParam As IntPtr, flags As SendMessageTimeoutFlags, timeout As UInt32, ByRef result As IntPtr) As IntPtr
    <Flags()> _
    Enum SendMessageTimeoutFlags As UInt32
        SMTO_NORMAL = &H0
        SMTO_BLOCK = &H1
        SMTO_ABORTIFHUNG = &H2
        SMTO_NOTIMEOUTIFNOTHUNG = &H8
    End Enum

    Private Const WM_SETTINGCHANGE As Integer = 26 '//26=&H1A
    Private Const HWND_BROADCAST As Integer = &HFFFF
    Private result1 As IntPtr

    ''' <summary>
    ''' Broadcasts WM_SETTINGCHANGE to all top-level windows and waits up to 1000 ms per window; the
    ''' result is stored in result1 and not read here.
    ''' </summary>
    Public Sub ChangeReg()
        SendMessageTimeout(New IntPtr(HWND_BROADCAST), WM_SETTINGCHANGE, IntPtr.Zero, IntPtr.Zero, SendMessageTimeoutFlags.SMTO_NORMAL, 1000, result1)
    End Sub

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function SystemParametersInfo(ByVal uiAction As UInt32, ByVal uiParam As UInt32, ByVal pvParam As String, ByVal fWinIni As UInt32) As Integer
    End Function
    Private Shared SPI_SETDESKWALLPAPER As UInteger = &H14
    Private Shared SPIF_UPDATEINIFILE As UInteger = &H1
    Private imageFileName As String = "c:\sample.bmp"
    ''' <summary>
    ''' Sets the desktop wallpaper to the given file via SystemParametersInfo; SPIF_UPDATEINIFILE
    ''' writes the change to the user profile so it persists.
    ''' </summary>
    Public Sub SetImage(ByVal filename As String)
        SystemParametersInfo(SPI_SETDESKWALLPAPER, 0, filename, SPIF_UPDATEINIFILE)
    End Sub

End Class
