<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlDeviceLoginInfo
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
        Me.TabDeviceAdd = New System.Windows.Forms.TabControl()
        Me.TpIP = New System.Windows.Forms.TabPage()
        Me.ChkTLS = New System.Windows.Forms.CheckBox()
        Me.CTxtUsername = New SysAppCtl.CtlTextBox()
        Me.CTxtDevName = New SysAppCtl.CtlTextBox()
        Me.CTxtPort = New SysAppCtl.CtlTextBox()
        Me.CTxtIP = New SysAppCtl.CtlTextBox()
        Me.CTxtPassword = New SysAppCtl.CtlTextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.TabDeviceAdd.SuspendLayout()
        Me.TpIP.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabDeviceAdd
        '
        Me.TabDeviceAdd.Controls.Add(Me.TpIP)
        Me.TabDeviceAdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabDeviceAdd.Location = New System.Drawing.Point(0, 0)
        Me.TabDeviceAdd.Name = "TabDeviceAdd"
        Me.TabDeviceAdd.SelectedIndex = 0
        Me.TabDeviceAdd.Size = New System.Drawing.Size(332, 257)
        Me.TabDeviceAdd.TabIndex = 1
        '
        'TpIP
        '
        Me.TpIP.Controls.Add(Me.ChkTLS)
        Me.TpIP.Controls.Add(Me.CTxtUsername)
        Me.TpIP.Controls.Add(Me.CTxtDevName)
        Me.TpIP.Controls.Add(Me.CTxtPort)
        Me.TpIP.Controls.Add(Me.CTxtIP)
        Me.TpIP.Controls.Add(Me.CTxtPassword)
        Me.TpIP.Location = New System.Drawing.Point(4, 22)
        Me.TpIP.Name = "TpIP"
        Me.TpIP.Padding = New System.Windows.Forms.Padding(3)
        Me.TpIP.Size = New System.Drawing.Size(324, 231)
        Me.TpIP.TabIndex = 0
        Me.TpIP.Text = "IP/域名"
        Me.TpIP.UseVisualStyleBackColor = True
        '
        'ChkTLS
        '
        Me.ChkTLS.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkTLS.AutoSize = True
        Me.ChkTLS.Location = New System.Drawing.Point(216, 141)
        Me.ChkTLS.Name = "ChkTLS"
        Me.ChkTLS.Size = New System.Drawing.Size(102, 16)
        Me.ChkTLS.TabIndex = 44
        Me.ChkTLS.Text = "传输加密(TLS)"
        Me.ChkTLS.UseVisualStyleBackColor = True
        Me.ChkTLS.Visible = False
        '
        'CTxtUsername
        '
        Me.CTxtUsername.AcceptsReturn = False
        Me.CTxtUsername.AcceptsTab = False
        Me.CTxtUsername.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtUsername.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtUsername.CaptionL = "用户名"
        Me.CTxtUsername.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtUsername.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtUsername.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtUsername.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtUsername.CaptionLWidth = 60
        Me.CTxtUsername.CaptionR = "Label2"
        Me.CTxtUsername.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtUsername.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtUsername.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtUsername.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtUsername.CaptionRWidth = 0
        Me.CTxtUsername.Decimals = 2
        Me.CTxtUsername.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtUsername.HighlightFocused = False
        Me.CTxtUsername.IsReadOnly = False
        Me.CTxtUsername.Location = New System.Drawing.Point(6, 87)
        Me.CTxtUsername.MaxLength = 32767
        Me.CTxtUsername.Multiline = False
        Me.CTxtUsername.Name = "CTxtUsername"
        Me.CTxtUsername.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtUsername.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtUsername.SelectionLength = 0
        Me.CTxtUsername.SelectionStart = 0
        Me.CTxtUsername.Size = New System.Drawing.Size(312, 21)
        Me.CTxtUsername.TabIndex = 3
        Me.CTxtUsername.Tag1 = Nothing
        Me.CTxtUsername.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtUsername.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtUsername.TextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CTxtUsername.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtUsername.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.AllCharacter
        Me.CTxtUsername.Tooltip = ""
        Me.CTxtUsername.UseSystemPasswordChar = False
        '
        'CTxtDevName
        '
        Me.CTxtDevName.AcceptsReturn = False
        Me.CTxtDevName.AcceptsTab = False
        Me.CTxtDevName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtDevName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtDevName.CaptionL = "设备名称"
        Me.CTxtDevName.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtDevName.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDevName.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDevName.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDevName.CaptionLWidth = 60
        Me.CTxtDevName.CaptionR = "Label2"
        Me.CTxtDevName.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtDevName.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDevName.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDevName.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDevName.CaptionRWidth = 0
        Me.CTxtDevName.Decimals = 2
        Me.CTxtDevName.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDevName.HighlightFocused = False
        Me.CTxtDevName.IsReadOnly = False
        Me.CTxtDevName.Location = New System.Drawing.Point(6, 6)
        Me.CTxtDevName.MaxLength = 32767
        Me.CTxtDevName.Multiline = False
        Me.CTxtDevName.Name = "CTxtDevName"
        Me.CTxtDevName.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtDevName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtDevName.SelectionLength = 0
        Me.CTxtDevName.SelectionStart = 0
        Me.CTxtDevName.Size = New System.Drawing.Size(312, 21)
        Me.CTxtDevName.TabIndex = 0
        Me.CTxtDevName.Tag1 = Nothing
        Me.CTxtDevName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtDevName.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtDevName.TextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CTxtDevName.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtDevName.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.AllCharacter
        Me.CTxtDevName.Tooltip = ""
        Me.CTxtDevName.UseSystemPasswordChar = False
        '
        'CTxtPort
        '
        Me.CTxtPort.AcceptsReturn = False
        Me.CTxtPort.AcceptsTab = False
        Me.CTxtPort.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtPort.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtPort.CaptionL = "端口"
        Me.CTxtPort.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtPort.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPort.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPort.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPort.CaptionLWidth = 60
        Me.CTxtPort.CaptionR = "Label2"
        Me.CTxtPort.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtPort.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPort.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPort.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPort.CaptionRWidth = 0
        Me.CTxtPort.Decimals = 2
        Me.CTxtPort.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPort.HighlightFocused = False
        Me.CTxtPort.IsReadOnly = False
        Me.CTxtPort.Location = New System.Drawing.Point(6, 60)
        Me.CTxtPort.MaxLength = 32767
        Me.CTxtPort.Multiline = False
        Me.CTxtPort.Name = "CTxtPort"
        Me.CTxtPort.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtPort.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtPort.SelectionLength = 0
        Me.CTxtPort.SelectionStart = 0
        Me.CTxtPort.Size = New System.Drawing.Size(312, 21)
        Me.CTxtPort.TabIndex = 2
        Me.CTxtPort.Tag1 = Nothing
        Me.CTxtPort.Text = "8000"
        Me.CTxtPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtPort.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtPort.TextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CTxtPort.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtPort.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.AllCharacter
        Me.CTxtPort.Tooltip = ""
        Me.CTxtPort.UseSystemPasswordChar = False
        '
        'CTxtIP
        '
        Me.CTxtIP.AcceptsReturn = False
        Me.CTxtIP.AcceptsTab = False
        Me.CTxtIP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtIP.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtIP.CaptionL = "地址"
        Me.CTxtIP.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtIP.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIP.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtIP.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIP.CaptionLWidth = 60
        Me.CTxtIP.CaptionR = "Label2"
        Me.CTxtIP.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtIP.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtIP.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtIP.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtIP.CaptionRWidth = 0
        Me.CTxtIP.Decimals = 2
        Me.CTxtIP.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtIP.HighlightFocused = False
        Me.CTxtIP.IsReadOnly = False
        Me.CTxtIP.Location = New System.Drawing.Point(6, 33)
        Me.CTxtIP.MaxLength = 32767
        Me.CTxtIP.Multiline = False
        Me.CTxtIP.Name = "CTxtIP"
        Me.CTxtIP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtIP.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtIP.SelectionLength = 0
        Me.CTxtIP.SelectionStart = 0
        Me.CTxtIP.Size = New System.Drawing.Size(312, 21)
        Me.CTxtIP.TabIndex = 1
        Me.CTxtIP.Tag1 = Nothing
        Me.CTxtIP.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtIP.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtIP.TextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CTxtIP.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtIP.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.AllCharacter
        Me.CTxtIP.Tooltip = ""
        Me.CTxtIP.UseSystemPasswordChar = False
        '
        'CTxtPassword
        '
        Me.CTxtPassword.AcceptsReturn = False
        Me.CTxtPassword.AcceptsTab = False
        Me.CTxtPassword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtPassword.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtPassword.CaptionL = "密码"
        Me.CTxtPassword.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtPassword.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPassword.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPassword.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPassword.CaptionLWidth = 60
        Me.CTxtPassword.CaptionR = "Label2"
        Me.CTxtPassword.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtPassword.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPassword.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPassword.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPassword.CaptionRWidth = 0
        Me.CTxtPassword.Decimals = 2
        Me.CTxtPassword.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPassword.HighlightFocused = False
        Me.CTxtPassword.IsReadOnly = False
        Me.CTxtPassword.Location = New System.Drawing.Point(6, 114)
        Me.CTxtPassword.MaxLength = 32767
        Me.CTxtPassword.Multiline = False
        Me.CTxtPassword.Name = "CTxtPassword"
        Me.CTxtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.CTxtPassword.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtPassword.SelectionLength = 0
        Me.CTxtPassword.SelectionStart = 0
        Me.CTxtPassword.Size = New System.Drawing.Size(312, 21)
        Me.CTxtPassword.TabIndex = 4
        Me.CTxtPassword.Tag1 = Nothing
        Me.CTxtPassword.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtPassword.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtPassword.TextFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.CTxtPassword.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtPassword.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.AllCharacter
        Me.CTxtPassword.Tooltip = ""
        Me.CTxtPassword.UseSystemPasswordChar = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 257)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(332, 29)
        Me.Panel1.TabIndex = 2
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(253, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "取消"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(172, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "添加"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'CtlDeviceLoginInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabDeviceAdd)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "CtlDeviceLoginInfo"
        Me.Size = New System.Drawing.Size(332, 286)
        Me.TabDeviceAdd.ResumeLayout(False)
        Me.TpIP.ResumeLayout(False)
        Me.TpIP.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabDeviceAdd As System.Windows.Forms.TabControl
    Friend WithEvents TpIP As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents ChkTLS As System.Windows.Forms.CheckBox
    Private WithEvents CTxtUsername As SysAppCtl.CtlTextBox
    Private WithEvents CTxtDevName As SysAppCtl.CtlTextBox
    Private WithEvents CTxtPort As SysAppCtl.CtlTextBox
    Private WithEvents CTxtIP As SysAppCtl.CtlTextBox
    Private WithEvents CTxtPassword As SysAppCtl.CtlTextBox

End Class
