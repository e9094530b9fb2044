<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlDeviceNetwork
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

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CTxtIPAddress = New SysAppCtl.CtlTextBox()
        Me.CTxtSubnetMask = New SysAppCtl.CtlTextBox()
        Me.CTxtGateway = New SysAppCtl.CtlTextBox()
        Me.CTxtDNS1 = New SysAppCtl.CtlTextBox()
        Me.CTxtDNS2 = New SysAppCtl.CtlTextBox()
        Me.ChkDHCP = New System.Windows.Forms.CheckBox()
        Me.CTxtHostname = New SysAppCtl.CtlTextBox()
        Me.CTxtMACAddress = New SysAppCtl.CtlTextBox()
        Me.CTxtMTU = New SysAppCtl.CtlTextBox()
        Me.CTxtDevicePort = New SysAppCtl.CtlTextBox()
        Me.CTxtHttpPort = New SysAppCtl.CtlTextBox()
        Me.SuspendLayout()
        '
        'CTxtIPAddress
        '
        Me.CTxtIPAddress.CaptionL = "IPv4地址"
        Me.CTxtIPAddress.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtIPAddress.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIPAddress.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtIPAddress.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIPAddress.CaptionLWidth = 110
        Me.CTxtIPAddress.CaptionR = ""
        Me.CTxtIPAddress.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtIPAddress.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIPAddress.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtIPAddress.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIPAddress.CaptionRWidth = 0
        Me.CTxtIPAddress.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIPAddress.HighlightFocused = False
        Me.CTxtIPAddress.IsReadOnly = False
        Me.CTxtIPAddress.Location = New System.Drawing.Point(6, 6)
        Me.CTxtIPAddress.MaxLength = 15
        Me.CTxtIPAddress.Multiline = False
        Me.CTxtIPAddress.Name = "CTxtIPAddress"
        Me.CTxtIPAddress.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtIPAddress.Size = New System.Drawing.Size(250, 21)
        Me.CTxtIPAddress.TabIndex = 0
        Me.CTxtIPAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtIPAddress.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIPAddress.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtSubnetMask
        '
        Me.CTxtSubnetMask.CaptionL = "子网掩码"
        Me.CTxtSubnetMask.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtSubnetMask.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSubnetMask.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtSubnetMask.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSubnetMask.CaptionLWidth = 110
        Me.CTxtSubnetMask.CaptionR = ""
        Me.CTxtSubnetMask.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtSubnetMask.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSubnetMask.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtSubnetMask.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSubnetMask.CaptionRWidth = 0
        Me.CTxtSubnetMask.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSubnetMask.HighlightFocused = False
        Me.CTxtSubnetMask.IsReadOnly = False
        Me.CTxtSubnetMask.Location = New System.Drawing.Point(6, 33)
        Me.CTxtSubnetMask.MaxLength = 15
        Me.CTxtSubnetMask.Multiline = False
        Me.CTxtSubnetMask.Name = "CTxtSubnetMask"
        Me.CTxtSubnetMask.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtSubnetMask.Size = New System.Drawing.Size(250, 21)
        Me.CTxtSubnetMask.TabIndex = 1
        Me.CTxtSubnetMask.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtSubnetMask.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSubnetMask.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtGateway
        '
        Me.CTxtGateway.CaptionL = "默认网关"
        Me.CTxtGateway.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtGateway.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtGateway.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtGateway.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtGateway.CaptionLWidth = 110
        Me.CTxtGateway.CaptionR = ""
        Me.CTxtGateway.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtGateway.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtGateway.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtGateway.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtGateway.CaptionRWidth = 0
        Me.CTxtGateway.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtGateway.HighlightFocused = False
        Me.CTxtGateway.IsReadOnly = False
        Me.CTxtGateway.Location = New System.Drawing.Point(6, 60)
        Me.CTxtGateway.MaxLength = 15
        Me.CTxtGateway.Multiline = False
        Me.CTxtGateway.Name = "CTxtGateway"
        Me.CTxtGateway.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtGateway.Size = New System.Drawing.Size(250, 21)
        Me.CTxtGateway.TabIndex = 2
        Me.CTxtGateway.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtGateway.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtGateway.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtDNS1
        '
        Me.CTxtDNS1.CaptionL = "首选DNS"
        Me.CTxtDNS1.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtDNS1.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDNS1.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDNS1.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDNS1.CaptionLWidth = 110
        Me.CTxtDNS1.CaptionR = ""
        Me.CTxtDNS1.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtDNS1.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDNS1.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDNS1.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDNS1.CaptionRWidth = 0
        Me.CTxtDNS1.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDNS1.HighlightFocused = False
        Me.CTxtDNS1.IsReadOnly = False
        Me.CTxtDNS1.Location = New System.Drawing.Point(6, 87)
        Me.CTxtDNS1.MaxLength = 15
        Me.CTxtDNS1.Multiline = False
        Me.CTxtDNS1.Name = "CTxtDNS1"
        Me.CTxtDNS1.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtDNS1.Size = New System.Drawing.Size(250, 21)
        Me.CTxtDNS1.TabIndex = 3
        Me.CTxtDNS1.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtDNS1.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDNS1.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtDNS2
        '
        Me.CTxtDNS2.CaptionL = "备用DNS"
        Me.CTxtDNS2.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtDNS2.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDNS2.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDNS2.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDNS2.CaptionLWidth = 110
        Me.CTxtDNS2.CaptionR = ""
        Me.CTxtDNS2.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtDNS2.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDNS2.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDNS2.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDNS2.CaptionRWidth = 0
        Me.CTxtDNS2.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDNS2.HighlightFocused = False
        Me.CTxtDNS2.IsReadOnly = False
        Me.CTxtDNS2.Location = New System.Drawing.Point(6, 114)
        Me.CTxtDNS2.MaxLength = 15
        Me.CTxtDNS2.Multiline = False
        Me.CTxtDNS2.Name = "CTxtDNS2"
        Me.CTxtDNS2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtDNS2.Size = New System.Drawing.Size(250, 21)
        Me.CTxtDNS2.TabIndex = 4
        Me.CTxtDNS2.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtDNS2.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDNS2.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'ChkDHCP
        '
        Me.ChkDHCP.AutoSize = True
        Me.ChkDHCP.Location = New System.Drawing.Point(119, 144)
        Me.ChkDHCP.Name = "ChkDHCP"
        Me.ChkDHCP.Size = New System.Drawing.Size(48, 16)
        Me.ChkDHCP.TabIndex = 5
        Me.ChkDHCP.Text = "DHCP"
        Me.ChkDHCP.UseVisualStyleBackColor = True
        '
        'CTxtHostname
        '
        Me.CTxtHostname.CaptionL = "主机名"
        Me.CTxtHostname.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtHostname.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHostname.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtHostname.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHostname.CaptionLWidth = 110
        Me.CTxtHostname.CaptionR = ""
        Me.CTxtHostname.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtHostname.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHostname.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtHostname.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHostname.CaptionRWidth = 0
        Me.CTxtHostname.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHostname.HighlightFocused = False
        Me.CTxtHostname.IsReadOnly = True
        Me.CTxtHostname.Location = New System.Drawing.Point(262, 6)
        Me.CTxtHostname.MaxLength = 32767
        Me.CTxtHostname.Multiline = False
        Me.CTxtHostname.Name = "CTxtHostname"
        Me.CTxtHostname.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtHostname.Size = New System.Drawing.Size(250, 21)
        Me.CTxtHostname.TabIndex = 6
        Me.CTxtHostname.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtHostname.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHostname.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtMACAddress
        '
        Me.CTxtMACAddress.CaptionL = "MAC地址"
        Me.CTxtMACAddress.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtMACAddress.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtMACAddress.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtMACAddress.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtMACAddress.CaptionLWidth = 110
        Me.CTxtMACAddress.CaptionR = ""
        Me.CTxtMACAddress.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtMACAddress.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtMACAddress.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtMACAddress.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtMACAddress.CaptionRWidth = 0
        Me.CTxtMACAddress.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtMACAddress.HighlightFocused = False
        Me.CTxtMACAddress.IsReadOnly = True
        Me.CTxtMACAddress.Location = New System.Drawing.Point(262, 33)
        Me.CTxtMACAddress.MaxLength = 32767
        Me.CTxtMACAddress.Multiline = False
        Me.CTxtMACAddress.Name = "CTxtMACAddress"
        Me.CTxtMACAddress.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtMACAddress.Size = New System.Drawing.Size(250, 21)
        Me.CTxtMACAddress.TabIndex = 7
        Me.CTxtMACAddress.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtMACAddress.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtMACAddress.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtMTU
        '
        Me.CTxtMTU.CaptionL = "MTU"
        Me.CTxtMTU.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtMTU.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtMTU.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtMTU.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtMTU.CaptionLWidth = 110
        Me.CTxtMTU.CaptionR = ""
        Me.CTxtMTU.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtMTU.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtMTU.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtMTU.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtMTU.CaptionRWidth = 0
        Me.CTxtMTU.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtMTU.HighlightFocused = False
        Me.CTxtMTU.IsReadOnly = False
        Me.CTxtMTU.Location = New System.Drawing.Point(262, 60)
        Me.CTxtMTU.MaxLength = 32767
        Me.CTxtMTU.Multiline = False
        Me.CTxtMTU.Name = "CTxtMTU"
        Me.CTxtMTU.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtMTU.Size = New System.Drawing.Size(250, 21)
        Me.CTxtMTU.TabIndex = 8
        Me.CTxtMTU.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtMTU.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtMTU.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Int
        '
        'CTxtDevicePort
        '
        Me.CTxtDevicePort.CaptionL = "服务端口"
        Me.CTxtDevicePort.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtDevicePort.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDevicePort.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDevicePort.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDevicePort.CaptionLWidth = 110
        Me.CTxtDevicePort.CaptionR = ""
        Me.CTxtDevicePort.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtDevicePort.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDevicePort.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDevicePort.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDevicePort.CaptionRWidth = 0
        Me.CTxtDevicePort.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDevicePort.HighlightFocused = False
        Me.CTxtDevicePort.IsReadOnly = False
        Me.CTxtDevicePort.Location = New System.Drawing.Point(262, 87)
        Me.CTxtDevicePort.MaxLength = 32767
        Me.CTxtDevicePort.Multiline = False
        Me.CTxtDevicePort.Name = "CTxtDevicePort"
        Me.CTxtDevicePort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtDevicePort.Size = New System.Drawing.Size(250, 21)
        Me.CTxtDevicePort.TabIndex = 9
        Me.CTxtDevicePort.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtDevicePort.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDevicePort.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Int
        '
        'CTxtHttpPort
        '
        Me.CTxtHttpPort.CaptionL = "HTTP端口"
        Me.CTxtHttpPort.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtHttpPort.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHttpPort.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtHttpPort.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHttpPort.CaptionLWidth = 110
        Me.CTxtHttpPort.CaptionR = ""
        Me.CTxtHttpPort.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtHttpPort.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHttpPort.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtHttpPort.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHttpPort.CaptionRWidth = 0
        Me.CTxtHttpPort.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHttpPort.HighlightFocused = False
        Me.CTxtHttpPort.IsReadOnly = False
        Me.CTxtHttpPort.Location = New System.Drawing.Point(262, 114)
        Me.CTxtHttpPort.MaxLength = 32767
        Me.CTxtHttpPort.Multiline = False
        Me.CTxtHttpPort.Name = "CTxtHttpPort"
        Me.CTxtHttpPort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtHttpPort.Size = New System.Drawing.Size(250, 21)
        Me.CTxtHttpPort.TabIndex = 10
        Me.CTxtHttpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtHttpPort.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHttpPort.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Int
        '
        'CtlDeviceNetwork
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.CTxtHttpPort)
        Me.Controls.Add(Me.CTxtDevicePort)
        Me.Controls.Add(Me.CTxtMTU)
        Me.Controls.Add(Me.CTxtMACAddress)
        Me.Controls.Add(Me.CTxtHostname)
        Me.Controls.Add(Me.ChkDHCP)
        Me.Controls.Add(Me.CTxtDNS2)
        Me.Controls.Add(Me.CTxtDNS1)
        Me.Controls.Add(Me.CTxtGateway)
        Me.Controls.Add(Me.CTxtSubnetMask)
        Me.Controls.Add(Me.CTxtIPAddress)
        Me.Name = "CtlDeviceNetwork"
        Me.Size = New System.Drawing.Size(514, 236)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CTxtIPAddress As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtSubnetMask As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtGateway As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtDNS1 As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtDNS2 As SysAppCtl.CtlTextBox
    Friend WithEvents ChkDHCP As System.Windows.Forms.CheckBox
    Friend WithEvents CTxtHostname As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtMACAddress As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtMTU As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtDevicePort As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtHttpPort As SysAppCtl.CtlTextBox
End Class
