<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSADPDeviceInfo
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意:  以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.plDeviceInfo = New System.Windows.Forms.Panel()
        Me.grpNetworkInfo = New System.Windows.Forms.GroupBox()
        Me.CTxtAdminPWD = New SysAppCtl.CtlTextBox()
        Me.grpIPv4 = New System.Windows.Forms.GroupBox()
        Me.CTxtIP = New SysAppCtl.CtlTextBox()
        Me.CTxtSubnetMask = New SysAppCtl.CtlTextBox()
        Me.CTxtGateway = New SysAppCtl.CtlTextBox()
        Me.grpIPv6 = New System.Windows.Forms.GroupBox()
        Me.CTxtIPv6 = New SysAppCtl.CtlTextBox()
        Me.CTxtIPv6SubnetPrefixLength = New SysAppCtl.CtlTextBox()
        Me.CTxtGatewayIPv6 = New SysAppCtl.CtlTextBox()
        Me.CTxtAdmin = New SysAppCtl.CtlTextBox()
        Me.grpDeviceInfo = New System.Windows.Forms.GroupBox()
        Me.btnSerialNumberCopy = New System.Windows.Forms.Button()
        Me.btnSoftwareVersionCopy = New System.Windows.Forms.Button()
        Me.chkEnableDHCP = New System.Windows.Forms.CheckBox()
        Me.CTxtHttpPort = New SysAppCtl.CtlTextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CTxtPort = New SysAppCtl.CtlTextBox()
        Me.btnMACAddressCopy = New System.Windows.Forms.Button()
        Me.CTxtSoftwareVersion = New SysAppCtl.CtlTextBox()
        Me.CTxtMACAddress = New SysAppCtl.CtlTextBox()
        Me.CTxtSerialNumber = New SysAppCtl.CtlTextBox()
        Me.lblUpdateDeviceParamCaption = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnModify = New System.Windows.Forms.Button()
        Me.plDeviceInfo.SuspendLayout()
        Me.grpNetworkInfo.SuspendLayout()
        Me.grpIPv4.SuspendLayout()
        Me.grpIPv6.SuspendLayout()
        Me.grpDeviceInfo.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'plDeviceInfo
        '
        Me.plDeviceInfo.Controls.Add(Me.grpNetworkInfo)
        Me.plDeviceInfo.Controls.Add(Me.grpDeviceInfo)
        Me.plDeviceInfo.Controls.Add(Me.lblUpdateDeviceParamCaption)
        Me.plDeviceInfo.Controls.Add(Me.Panel5)
        Me.plDeviceInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.plDeviceInfo.Location = New System.Drawing.Point(0, 0)
        Me.plDeviceInfo.Name = "plDeviceInfo"
        Me.plDeviceInfo.Size = New System.Drawing.Size(630, 350)
        Me.plDeviceInfo.TabIndex = 3
        '
        'grpNetworkInfo
        '
        Me.grpNetworkInfo.Controls.Add(Me.CTxtAdminPWD)
        Me.grpNetworkInfo.Controls.Add(Me.grpIPv4)
        Me.grpNetworkInfo.Controls.Add(Me.grpIPv6)
        Me.grpNetworkInfo.Controls.Add(Me.CTxtAdmin)
        Me.grpNetworkInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpNetworkInfo.Location = New System.Drawing.Point(0, 124)
        Me.grpNetworkInfo.Name = "grpNetworkInfo"
        Me.grpNetworkInfo.Size = New System.Drawing.Size(630, 187)
        Me.grpNetworkInfo.TabIndex = 9
        Me.grpNetworkInfo.TabStop = False
        Me.grpNetworkInfo.Text = "网络信息"
        '
        'CTxtAdminPWD
        '
        Me.CTxtAdminPWD.AcceptsReturn = False
        Me.CTxtAdminPWD.AcceptsTab = False
        Me.CTxtAdminPWD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtAdminPWD.CaptionL = "管理员密码"
        Me.CTxtAdminPWD.CaptionR = "Label2"
        Me.CTxtAdminPWD.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtAdminPWD.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtAdminPWD.CaptionRWidth = 0
        Me.CTxtAdminPWD.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtAdminPWD.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtAdminPWD.CaptionLWidth = 80
        Me.CTxtAdminPWD.Decimals = 2
        Me.CTxtAdminPWD.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtAdminPWD.HighlightFocused = False
        Me.CTxtAdminPWD.IsReadOnly = False
        Me.CTxtAdminPWD.Location = New System.Drawing.Point(8, 152)
        Me.CTxtAdminPWD.MaxLength = 32767
        Me.CTxtAdminPWD.Multiline = False
        Me.CTxtAdminPWD.Name = "ctxtAdminPWD"
        Me.CTxtAdminPWD.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.CTxtAdminPWD.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtAdminPWD.SelectionLength = 0
        Me.CTxtAdminPWD.SelectionStart = 0
        Me.CTxtAdminPWD.Size = New System.Drawing.Size(300, 21)
        Me.CTxtAdminPWD.TabIndex = 0
        Me.CTxtAdminPWD.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtAdminPWD.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtAdminPWD.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtAdminPWD.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtAdminPWD.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtAdminPWD.Tooltip = ""
        Me.CTxtAdminPWD.UseSystemPasswordChar = False
        '
        'grpIPv4
        '
        Me.grpIPv4.Controls.Add(Me.CTxtIP)
        Me.grpIPv4.Controls.Add(Me.CTxtSubnetMask)
        Me.grpIPv4.Controls.Add(Me.CTxtGateway)
        Me.grpIPv4.Location = New System.Drawing.Point(3, 20)
        Me.grpIPv4.Name = "grpIPv4"
        Me.grpIPv4.Size = New System.Drawing.Size(315, 99)
        Me.grpIPv4.TabIndex = 6
        Me.grpIPv4.TabStop = False
        Me.grpIPv4.Text = "IPv4设置"
        '
        'CTxtIP
        '
        Me.CTxtIP.AcceptsReturn = False
        Me.CTxtIP.AcceptsTab = False
        Me.CTxtIP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtIP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtIP.CaptionL = "IP地址"
        Me.CTxtIP.CaptionR = "Label2"
        Me.CTxtIP.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIP.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIP.CaptionRWidth = 0
        Me.CTxtIP.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIP.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIP.CaptionLWidth = 80
        Me.CTxtIP.Decimals = 2
        Me.CTxtIP.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIP.HighlightFocused = False
        Me.CTxtIP.IsReadOnly = False
        Me.CTxtIP.Location = New System.Drawing.Point(5, 20)
        Me.CTxtIP.MaxLength = 32767
        Me.CTxtIP.Multiline = False
        Me.CTxtIP.Name = "ctxtIP"
        Me.CTxtIP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtIP.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtIP.SelectionLength = 0
        Me.CTxtIP.SelectionStart = 0
        Me.CTxtIP.Size = New System.Drawing.Size(300, 21)
        Me.CTxtIP.TabIndex = 0
        Me.CTxtIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtIP.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtIP.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIP.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtIP.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtIP.Tooltip = ""
        Me.CTxtIP.UseSystemPasswordChar = False
        '
        'CTxtSubnetMask
        '
        Me.CTxtSubnetMask.AcceptsReturn = False
        Me.CTxtSubnetMask.AcceptsTab = False
        Me.CTxtSubnetMask.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtSubnetMask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtSubnetMask.CaptionL = "子网掩码"
        Me.CTxtSubnetMask.CaptionR = "Label2"
        Me.CTxtSubnetMask.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSubnetMask.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSubnetMask.CaptionRWidth = 0
        Me.CTxtSubnetMask.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSubnetMask.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSubnetMask.CaptionLWidth = 80
        Me.CTxtSubnetMask.Decimals = 2
        Me.CTxtSubnetMask.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSubnetMask.HighlightFocused = False
        Me.CTxtSubnetMask.IsReadOnly = False
        Me.CTxtSubnetMask.Location = New System.Drawing.Point(5, 47)
        Me.CTxtSubnetMask.MaxLength = 32767
        Me.CTxtSubnetMask.Multiline = False
        Me.CTxtSubnetMask.Name = "ctxtSubnetMask"
        Me.CTxtSubnetMask.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtSubnetMask.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtSubnetMask.SelectionLength = 0
        Me.CTxtSubnetMask.SelectionStart = 0
        Me.CTxtSubnetMask.Size = New System.Drawing.Size(300, 21)
        Me.CTxtSubnetMask.TabIndex = 0
        Me.CTxtSubnetMask.Text = "255.255.255.255"
        Me.CTxtSubnetMask.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtSubnetMask.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtSubnetMask.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSubnetMask.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtSubnetMask.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtSubnetMask.Tooltip = ""
        Me.CTxtSubnetMask.UseSystemPasswordChar = False
        '
        'CTxtGateway
        '
        Me.CTxtGateway.AcceptsReturn = False
        Me.CTxtGateway.AcceptsTab = False
        Me.CTxtGateway.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtGateway.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtGateway.CaptionL = "网关地址"
        Me.CTxtGateway.CaptionR = "Label2"
        Me.CTxtGateway.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtGateway.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtGateway.CaptionRWidth = 0
        Me.CTxtGateway.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtGateway.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtGateway.CaptionLWidth = 80
        Me.CTxtGateway.Decimals = 2
        Me.CTxtGateway.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtGateway.HighlightFocused = False
        Me.CTxtGateway.IsReadOnly = False
        Me.CTxtGateway.Location = New System.Drawing.Point(5, 74)
        Me.CTxtGateway.MaxLength = 32767
        Me.CTxtGateway.Multiline = False
        Me.CTxtGateway.Name = "ctxtGateway"
        Me.CTxtGateway.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtGateway.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtGateway.SelectionLength = 0
        Me.CTxtGateway.SelectionStart = 0
        Me.CTxtGateway.Size = New System.Drawing.Size(300, 21)
        Me.CTxtGateway.TabIndex = 0
        Me.CTxtGateway.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtGateway.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtGateway.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtGateway.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtGateway.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtGateway.Tooltip = ""
        Me.CTxtGateway.UseSystemPasswordChar = False
        '
        'grpIPv6
        '
        Me.grpIPv6.Controls.Add(Me.CTxtIPv6)
        Me.grpIPv6.Controls.Add(Me.CTxtIPv6SubnetPrefixLength)
        Me.grpIPv6.Controls.Add(Me.CTxtGatewayIPv6)
        Me.grpIPv6.Location = New System.Drawing.Point(324, 20)
        Me.grpIPv6.Name = "grpIPv6"
        Me.grpIPv6.Size = New System.Drawing.Size(300, 99)
        Me.grpIPv6.TabIndex = 7
        Me.grpIPv6.TabStop = False
        Me.grpIPv6.Text = "IPv6设置"
        '
        'CTxtIPv6
        '
        Me.CTxtIPv6.AcceptsReturn = False
        Me.CTxtIPv6.AcceptsTab = False
        Me.CTxtIPv6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtIPv6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtIPv6.CaptionL = "IP地址"
        Me.CTxtIPv6.CaptionR = "Label2"
        Me.CTxtIPv6.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIPv6.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIPv6.CaptionRWidth = 0
        Me.CTxtIPv6.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIPv6.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIPv6.CaptionLWidth = 80
        Me.CTxtIPv6.Decimals = 2
        Me.CTxtIPv6.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIPv6.HighlightFocused = False
        Me.CTxtIPv6.IsReadOnly = False
        Me.CTxtIPv6.Location = New System.Drawing.Point(5, 20)
        Me.CTxtIPv6.MaxLength = 32767
        Me.CTxtIPv6.Multiline = False
        Me.CTxtIPv6.Name = "ctxtIPv6"
        Me.CTxtIPv6.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtIPv6.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtIPv6.SelectionLength = 0
        Me.CTxtIPv6.SelectionStart = 0
        Me.CTxtIPv6.Size = New System.Drawing.Size(285, 21)
        Me.CTxtIPv6.TabIndex = 0
        Me.CTxtIPv6.Text = "fe80::ace6:28c5:9c20:557b%10"
        Me.CTxtIPv6.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtIPv6.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtIPv6.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIPv6.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtIPv6.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtIPv6.Tooltip = ""
        Me.CTxtIPv6.UseSystemPasswordChar = False
        '
        'CTxtIPv6SubnetPrefixLength
        '
        Me.CTxtIPv6SubnetPrefixLength.AcceptsReturn = False
        Me.CTxtIPv6SubnetPrefixLength.AcceptsTab = False
        Me.CTxtIPv6SubnetPrefixLength.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtIPv6SubnetPrefixLength.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtIPv6SubnetPrefixLength.CaptionL = "子网前缀长度"
        Me.CTxtIPv6SubnetPrefixLength.CaptionR = "Label2"
        Me.CTxtIPv6SubnetPrefixLength.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIPv6SubnetPrefixLength.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIPv6SubnetPrefixLength.CaptionRWidth = 0
        Me.CTxtIPv6SubnetPrefixLength.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIPv6SubnetPrefixLength.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIPv6SubnetPrefixLength.CaptionLWidth = 80
        Me.CTxtIPv6SubnetPrefixLength.Decimals = 2
        Me.CTxtIPv6SubnetPrefixLength.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIPv6SubnetPrefixLength.HighlightFocused = False
        Me.CTxtIPv6SubnetPrefixLength.IsReadOnly = False
        Me.CTxtIPv6SubnetPrefixLength.Location = New System.Drawing.Point(5, 47)
        Me.CTxtIPv6SubnetPrefixLength.MaxLength = 32767
        Me.CTxtIPv6SubnetPrefixLength.Multiline = False
        Me.CTxtIPv6SubnetPrefixLength.Name = "ctxtIPv6SubnetPrefixLength"
        Me.CTxtIPv6SubnetPrefixLength.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtIPv6SubnetPrefixLength.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtIPv6SubnetPrefixLength.SelectionLength = 0
        Me.CTxtIPv6SubnetPrefixLength.SelectionStart = 0
        Me.CTxtIPv6SubnetPrefixLength.Size = New System.Drawing.Size(285, 21)
        Me.CTxtIPv6SubnetPrefixLength.TabIndex = 0
        Me.CTxtIPv6SubnetPrefixLength.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtIPv6SubnetPrefixLength.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtIPv6SubnetPrefixLength.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIPv6SubnetPrefixLength.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtIPv6SubnetPrefixLength.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtIPv6SubnetPrefixLength.Tooltip = ""
        Me.CTxtIPv6SubnetPrefixLength.UseSystemPasswordChar = False
        '
        'CTxtGatewayIPv6
        '
        Me.CTxtGatewayIPv6.AcceptsReturn = False
        Me.CTxtGatewayIPv6.AcceptsTab = False
        Me.CTxtGatewayIPv6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtGatewayIPv6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtGatewayIPv6.CaptionL = "网关地址"
        Me.CTxtGatewayIPv6.CaptionR = "Label2"
        Me.CTxtGatewayIPv6.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtGatewayIPv6.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtGatewayIPv6.CaptionRWidth = 0
        Me.CTxtGatewayIPv6.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtGatewayIPv6.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtGatewayIPv6.CaptionLWidth = 80
        Me.CTxtGatewayIPv6.Decimals = 2
        Me.CTxtGatewayIPv6.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtGatewayIPv6.HighlightFocused = False
        Me.CTxtGatewayIPv6.IsReadOnly = False
        Me.CTxtGatewayIPv6.Location = New System.Drawing.Point(5, 74)
        Me.CTxtGatewayIPv6.MaxLength = 32767
        Me.CTxtGatewayIPv6.Multiline = False
        Me.CTxtGatewayIPv6.Name = "ctxtGatewayIPv6"
        Me.CTxtGatewayIPv6.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtGatewayIPv6.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtGatewayIPv6.SelectionLength = 0
        Me.CTxtGatewayIPv6.SelectionStart = 0
        Me.CTxtGatewayIPv6.Size = New System.Drawing.Size(285, 21)
        Me.CTxtGatewayIPv6.TabIndex = 0
        Me.CTxtGatewayIPv6.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtGatewayIPv6.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtGatewayIPv6.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtGatewayIPv6.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtGatewayIPv6.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtGatewayIPv6.Tooltip = ""
        Me.CTxtGatewayIPv6.UseSystemPasswordChar = False
        '
        'CTxtAdmin
        '
        Me.CTxtAdmin.AcceptsReturn = False
        Me.CTxtAdmin.AcceptsTab = False
        Me.CTxtAdmin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtAdmin.CaptionL = "用户名"
        Me.CTxtAdmin.CaptionR = "Label2"
        Me.CTxtAdmin.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtAdmin.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtAdmin.CaptionRWidth = 0
        Me.CTxtAdmin.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtAdmin.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtAdmin.CaptionLWidth = 80
        Me.CTxtAdmin.Decimals = 2
        Me.CTxtAdmin.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtAdmin.HighlightFocused = False
        Me.CTxtAdmin.IsReadOnly = True
        Me.CTxtAdmin.Location = New System.Drawing.Point(8, 125)
        Me.CTxtAdmin.MaxLength = 32767
        Me.CTxtAdmin.Multiline = False
        Me.CTxtAdmin.Name = "ctxtAdmin"
        Me.CTxtAdmin.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtAdmin.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtAdmin.SelectionLength = 0
        Me.CTxtAdmin.SelectionStart = 0
        Me.CTxtAdmin.Size = New System.Drawing.Size(300, 21)
        Me.CTxtAdmin.TabIndex = 8
        Me.CTxtAdmin.Text = "admin"
        Me.CTxtAdmin.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtAdmin.TextBackColor = System.Drawing.SystemColors.Control
        Me.CTxtAdmin.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtAdmin.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtAdmin.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtAdmin.Tooltip = ""
        Me.CTxtAdmin.UseSystemPasswordChar = False
        '
        'grpDeviceInfo
        '
        Me.grpDeviceInfo.Controls.Add(Me.btnSerialNumberCopy)
        Me.grpDeviceInfo.Controls.Add(Me.btnSoftwareVersionCopy)
        Me.grpDeviceInfo.Controls.Add(Me.chkEnableDHCP)
        Me.grpDeviceInfo.Controls.Add(Me.CTxtHttpPort)
        Me.grpDeviceInfo.Controls.Add(Me.CheckBox2)
        Me.grpDeviceInfo.Controls.Add(Me.CTxtPort)
        Me.grpDeviceInfo.Controls.Add(Me.btnMACAddressCopy)
        Me.grpDeviceInfo.Controls.Add(Me.CTxtSoftwareVersion)
        Me.grpDeviceInfo.Controls.Add(Me.CTxtMACAddress)
        Me.grpDeviceInfo.Controls.Add(Me.CTxtSerialNumber)
        Me.grpDeviceInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.grpDeviceInfo.Location = New System.Drawing.Point(0, 24)
        Me.grpDeviceInfo.Name = "grpDeviceInfo"
        Me.grpDeviceInfo.Size = New System.Drawing.Size(630, 100)
        Me.grpDeviceInfo.TabIndex = 8
        Me.grpDeviceInfo.TabStop = False
        Me.grpDeviceInfo.Text = "设备信息"
        Me.grpDeviceInfo.Visible = False
        '
        'btnSerialNumberCopy
        '
        Me.btnSerialNumberCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSerialNumberCopy.Location = New System.Drawing.Point(549, 73)
        Me.btnSerialNumberCopy.Name = "btnSerialNumberCopy"
        Me.btnSerialNumberCopy.Size = New System.Drawing.Size(75, 23)
        Me.btnSerialNumberCopy.TabIndex = 8
        Me.btnSerialNumberCopy.Text = "复制"
        Me.btnSerialNumberCopy.UseVisualStyleBackColor = True
        '
        'btnSoftwareVersionCopy
        '
        Me.btnSoftwareVersionCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSoftwareVersionCopy.Location = New System.Drawing.Point(549, 46)
        Me.btnSoftwareVersionCopy.Name = "btnSoftwareVersionCopy"
        Me.btnSoftwareVersionCopy.Size = New System.Drawing.Size(75, 23)
        Me.btnSoftwareVersionCopy.TabIndex = 8
        Me.btnSoftwareVersionCopy.Text = "复制"
        Me.btnSoftwareVersionCopy.UseVisualStyleBackColor = True
        '
        'chkEnableDHCP
        '
        Me.chkEnableDHCP.AutoSize = True
        Me.chkEnableDHCP.Location = New System.Drawing.Point(381, 74)
        Me.chkEnableDHCP.Name = "chkEnableDHCP"
        Me.chkEnableDHCP.Size = New System.Drawing.Size(72, 16)
        Me.chkEnableDHCP.TabIndex = 1
        Me.chkEnableDHCP.Text = "使用DHCP"
        Me.chkEnableDHCP.UseVisualStyleBackColor = True
        '
        'CTxtHttpPort
        '
        Me.CTxtHttpPort.AcceptsReturn = False
        Me.CTxtHttpPort.AcceptsTab = False
        Me.CTxtHttpPort.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtHttpPort.CaptionL = "HTTP端口"
        Me.CTxtHttpPort.CaptionR = "Label2"
        Me.CTxtHttpPort.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHttpPort.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHttpPort.CaptionRWidth = 0
        Me.CTxtHttpPort.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHttpPort.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHttpPort.CaptionLWidth = 80
        Me.CTxtHttpPort.Decimals = 2
        Me.CTxtHttpPort.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHttpPort.HighlightFocused = False
        Me.CTxtHttpPort.IsReadOnly = False
        Me.CTxtHttpPort.Location = New System.Drawing.Point(258, 46)
        Me.CTxtHttpPort.MaxLength = 32767
        Me.CTxtHttpPort.Multiline = False
        Me.CTxtHttpPort.Name = "ctxtHttpPort"
        Me.CTxtHttpPort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtHttpPort.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtHttpPort.SelectionLength = 0
        Me.CTxtHttpPort.SelectionStart = 0
        Me.CTxtHttpPort.Size = New System.Drawing.Size(285, 21)
        Me.CTxtHttpPort.TabIndex = 0
        Me.CTxtHttpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtHttpPort.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtHttpPort.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHttpPort.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtHttpPort.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtHttpPort.Tooltip = ""
        Me.CTxtHttpPort.UseSystemPasswordChar = False
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(459, 74)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(84, 16)
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "使用萤石云"
        Me.CheckBox2.UseVisualStyleBackColor = True
        Me.CheckBox2.Visible = False
        '
        'CTxtPort
        '
        Me.CTxtPort.AcceptsReturn = False
        Me.CTxtPort.AcceptsTab = False
        Me.CTxtPort.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtPort.CaptionL = "端口"
        Me.CTxtPort.CaptionR = "Label2"
        Me.CTxtPort.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPort.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPort.CaptionRWidth = 0
        Me.CTxtPort.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPort.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPort.CaptionLWidth = 80
        Me.CTxtPort.Decimals = 2
        Me.CTxtPort.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPort.HighlightFocused = False
        Me.CTxtPort.IsReadOnly = False
        Me.CTxtPort.Location = New System.Drawing.Point(243, 19)
        Me.CTxtPort.MaxLength = 32767
        Me.CTxtPort.Multiline = False
        Me.CTxtPort.Name = "ctxtPort"
        Me.CTxtPort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtPort.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtPort.SelectionLength = 0
        Me.CTxtPort.SelectionStart = 0
        Me.CTxtPort.Size = New System.Drawing.Size(300, 21)
        Me.CTxtPort.TabIndex = 0
        Me.CTxtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtPort.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtPort.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPort.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtPort.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtPort.Tooltip = ""
        Me.CTxtPort.UseSystemPasswordChar = False
        '
        'btnMACAddressCopy
        '
        Me.btnMACAddressCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMACAddressCopy.Location = New System.Drawing.Point(549, 19)
        Me.btnMACAddressCopy.Name = "btnMACAddressCopy"
        Me.btnMACAddressCopy.Size = New System.Drawing.Size(75, 23)
        Me.btnMACAddressCopy.TabIndex = 8
        Me.btnMACAddressCopy.Text = "复制"
        Me.btnMACAddressCopy.UseVisualStyleBackColor = True
        '
        'CTxtSoftwareVersion
        '
        Me.CTxtSoftwareVersion.AcceptsReturn = False
        Me.CTxtSoftwareVersion.AcceptsTab = False
        Me.CTxtSoftwareVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtSoftwareVersion.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtSoftwareVersion.CaptionL = "软件版本"
        Me.CTxtSoftwareVersion.CaptionR = "Label2"
        Me.CTxtSoftwareVersion.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSoftwareVersion.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSoftwareVersion.CaptionRWidth = 0
        Me.CTxtSoftwareVersion.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSoftwareVersion.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSoftwareVersion.CaptionLWidth = 80
        Me.CTxtSoftwareVersion.Decimals = 2
        Me.CTxtSoftwareVersion.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSoftwareVersion.HighlightFocused = False
        Me.CTxtSoftwareVersion.IsReadOnly = True
        Me.CTxtSoftwareVersion.Location = New System.Drawing.Point(8, 47)
        Me.CTxtSoftwareVersion.MaxLength = 32767
        Me.CTxtSoftwareVersion.Multiline = False
        Me.CTxtSoftwareVersion.Name = "ctxtSoftwareVersion"
        Me.CTxtSoftwareVersion.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtSoftwareVersion.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtSoftwareVersion.SelectionLength = 0
        Me.CTxtSoftwareVersion.SelectionStart = 0
        Me.CTxtSoftwareVersion.Size = New System.Drawing.Size(535, 21)
        Me.CTxtSoftwareVersion.TabIndex = 7
        Me.CTxtSoftwareVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtSoftwareVersion.TextBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSoftwareVersion.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSoftwareVersion.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtSoftwareVersion.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtSoftwareVersion.Tooltip = ""
        Me.CTxtSoftwareVersion.UseSystemPasswordChar = False
        '
        'CTxtMACAddress
        '
        Me.CTxtMACAddress.AcceptsReturn = False
        Me.CTxtMACAddress.AcceptsTab = False
        Me.CTxtMACAddress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtMACAddress.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtMACAddress.CaptionL = "物理地址"
        Me.CTxtMACAddress.CaptionR = "Label2"
        Me.CTxtMACAddress.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtMACAddress.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtMACAddress.CaptionRWidth = 0
        Me.CTxtMACAddress.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtMACAddress.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtMACAddress.CaptionLWidth = 80
        Me.CTxtMACAddress.Decimals = 2
        Me.CTxtMACAddress.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtMACAddress.HighlightFocused = False
        Me.CTxtMACAddress.IsReadOnly = True
        Me.CTxtMACAddress.Location = New System.Drawing.Point(8, 20)
        Me.CTxtMACAddress.MaxLength = 32767
        Me.CTxtMACAddress.Multiline = False
        Me.CTxtMACAddress.Name = "ctxtMACAddress"
        Me.CTxtMACAddress.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtMACAddress.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtMACAddress.SelectionLength = 0
        Me.CTxtMACAddress.SelectionStart = 0
        Me.CTxtMACAddress.Size = New System.Drawing.Size(535, 21)
        Me.CTxtMACAddress.TabIndex = 6
        Me.CTxtMACAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtMACAddress.TextBackColor = System.Drawing.SystemColors.Control
        Me.CTxtMACAddress.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtMACAddress.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtMACAddress.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtMACAddress.Tooltip = ""
        Me.CTxtMACAddress.UseSystemPasswordChar = False
        '
        'CTxtSerialNumber
        '
        Me.CTxtSerialNumber.AcceptsReturn = False
        Me.CTxtSerialNumber.AcceptsTab = False
        Me.CTxtSerialNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtSerialNumber.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtSerialNumber.CaptionL = "设备序列号"
        Me.CTxtSerialNumber.CaptionR = "Label2"
        Me.CTxtSerialNumber.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSerialNumber.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSerialNumber.CaptionRWidth = 0
        Me.CTxtSerialNumber.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSerialNumber.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSerialNumber.CaptionLWidth = 80
        Me.CTxtSerialNumber.Decimals = 2
        Me.CTxtSerialNumber.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSerialNumber.HighlightFocused = False
        Me.CTxtSerialNumber.IsReadOnly = True
        Me.CTxtSerialNumber.Location = New System.Drawing.Point(8, 74)
        Me.CTxtSerialNumber.MaxLength = 32767
        Me.CTxtSerialNumber.Multiline = False
        Me.CTxtSerialNumber.Name = "ctxtSerialNumber"
        Me.CTxtSerialNumber.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtSerialNumber.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtSerialNumber.SelectionLength = 0
        Me.CTxtSerialNumber.SelectionStart = 0
        Me.CTxtSerialNumber.Size = New System.Drawing.Size(535, 21)
        Me.CTxtSerialNumber.TabIndex = 0
        Me.CTxtSerialNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtSerialNumber.TextBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSerialNumber.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSerialNumber.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtSerialNumber.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.[Char]
        Me.CTxtSerialNumber.Tooltip = ""
        Me.CTxtSerialNumber.UseSystemPasswordChar = False
        '
        'lblUpdateDeviceParamCaption
        '
        Me.lblUpdateDeviceParamCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblUpdateDeviceParamCaption.Location = New System.Drawing.Point(0, 0)
        Me.lblUpdateDeviceParamCaption.Name = "lblUpdateDeviceParamCaption"
        Me.lblUpdateDeviceParamCaption.Size = New System.Drawing.Size(630, 24)
        Me.lblUpdateDeviceParamCaption.TabIndex = 0
        Me.lblUpdateDeviceParamCaption.Text = "修改网络参数"
        Me.lblUpdateDeviceParamCaption.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblUpdateDeviceParamCaption.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.btnCancel)
        Me.Panel5.Controls.Add(Me.btnModify)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(0, 311)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(630, 39)
        Me.Panel5.TabIndex = 10
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(549, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnModify
        '
        Me.btnModify.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnModify.Location = New System.Drawing.Point(468, 11)
        Me.btnModify.Name = "btnModify"
        Me.btnModify.Size = New System.Drawing.Size(75, 23)
        Me.btnModify.TabIndex = 3
        Me.btnModify.Text = "修改"
        Me.btnModify.UseVisualStyleBackColor = True
        '
        'ctlSADPDeviceInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.plDeviceInfo)
        Me.Name = "ctlSADPDeviceInfo"
        Me.Size = New System.Drawing.Size(630, 350)
        Me.plDeviceInfo.ResumeLayout(False)
        Me.grpNetworkInfo.ResumeLayout(False)
        Me.grpIPv4.ResumeLayout(False)
        Me.grpIPv6.ResumeLayout(False)
        Me.grpDeviceInfo.ResumeLayout(False)
        Me.grpDeviceInfo.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents plDeviceInfo As System.Windows.Forms.Panel
    Friend WithEvents grpNetworkInfo As System.Windows.Forms.GroupBox
    Friend WithEvents CTxtAdminPWD As SysAppCtl.CtlTextBox
    Friend WithEvents grpIPv4 As System.Windows.Forms.GroupBox
    Friend WithEvents CTxtIP As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtSubnetMask As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtGateway As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtPort As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtHttpPort As SysAppCtl.CtlTextBox
    Friend WithEvents chkEnableDHCP As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents grpIPv6 As System.Windows.Forms.GroupBox
    Friend WithEvents CTxtIPv6 As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtIPv6SubnetPrefixLength As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtGatewayIPv6 As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtAdmin As SysAppCtl.CtlTextBox
    Friend WithEvents grpDeviceInfo As System.Windows.Forms.GroupBox
    Friend WithEvents btnSerialNumberCopy As System.Windows.Forms.Button
    Friend WithEvents btnSoftwareVersionCopy As System.Windows.Forms.Button
    Friend WithEvents btnMACAddressCopy As System.Windows.Forms.Button
    Friend WithEvents CTxtSoftwareVersion As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtMACAddress As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtSerialNumber As SysAppCtl.CtlTextBox
    Friend WithEvents lblUpdateDeviceParamCaption As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnModify As System.Windows.Forms.Button

End Class
