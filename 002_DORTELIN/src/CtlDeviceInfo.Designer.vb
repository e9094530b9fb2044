<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlDeviceInfo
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
        Me.CTxtDeviceName = New SysAppCtl.CtlTextBox()
        Me.CTxtDeviceNo = New SysAppCtl.CtlTextBox()
        Me.CTxtManufacturer = New SysAppCtl.CtlTextBox()
        Me.CTxtModel = New SysAppCtl.CtlTextBox()
        Me.CTxtSerialNumber = New SysAppCtl.CtlTextBox()
        Me.CTxtFirmwareVersion = New SysAppCtl.CtlTextBox()
        Me.CTxtHardwareVersion = New SysAppCtl.CtlTextBox()
        Me.CTxtChannelNum = New SysAppCtl.CtlTextBox()
        Me.ChkRecycleRecord = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'CTxtDeviceName
        '
        Me.CTxtDeviceName.CaptionL = "设备名称"
        Me.CTxtDeviceName.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtDeviceName.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDeviceName.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDeviceName.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDeviceName.CaptionLWidth = 110
        Me.CTxtDeviceName.CaptionR = ""
        Me.CTxtDeviceName.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtDeviceName.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDeviceName.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDeviceName.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDeviceName.CaptionRWidth = 0
        Me.CTxtDeviceName.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDeviceName.HighlightFocused = False
        Me.CTxtDeviceName.IsReadOnly = False
        Me.CTxtDeviceName.Location = New System.Drawing.Point(6, 6)
        Me.CTxtDeviceName.MaxLength = 31
        Me.CTxtDeviceName.Multiline = False
        Me.CTxtDeviceName.Name = "CTxtDeviceName"
        Me.CTxtDeviceName.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtDeviceName.Size = New System.Drawing.Size(250, 21)
        Me.CTxtDeviceName.TabIndex = 0
        Me.CTxtDeviceName.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtDeviceName.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDeviceName.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtDeviceNo
        '
        Me.CTxtDeviceNo.CaptionL = "设备编号"
        Me.CTxtDeviceNo.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtDeviceNo.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDeviceNo.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDeviceNo.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDeviceNo.CaptionLWidth = 110
        Me.CTxtDeviceNo.CaptionR = ""
        Me.CTxtDeviceNo.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtDeviceNo.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtDeviceNo.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtDeviceNo.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtDeviceNo.CaptionRWidth = 0
        Me.CTxtDeviceNo.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDeviceNo.HighlightFocused = False
        Me.CTxtDeviceNo.IsReadOnly = False
        Me.CTxtDeviceNo.Location = New System.Drawing.Point(6, 33)
        Me.CTxtDeviceNo.MaxLength = 32767
        Me.CTxtDeviceNo.Multiline = False
        Me.CTxtDeviceNo.Name = "CTxtDeviceNo"
        Me.CTxtDeviceNo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtDeviceNo.Size = New System.Drawing.Size(250, 21)
        Me.CTxtDeviceNo.TabIndex = 1
        Me.CTxtDeviceNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtDeviceNo.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtDeviceNo.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Int
        '
        'CTxtManufacturer
        '
        Me.CTxtManufacturer.CaptionL = "制造商"
        Me.CTxtManufacturer.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtManufacturer.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtManufacturer.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtManufacturer.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtManufacturer.CaptionLWidth = 110
        Me.CTxtManufacturer.CaptionR = ""
        Me.CTxtManufacturer.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtManufacturer.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtManufacturer.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtManufacturer.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtManufacturer.CaptionRWidth = 0
        Me.CTxtManufacturer.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtManufacturer.HighlightFocused = False
        Me.CTxtManufacturer.IsReadOnly = True
        Me.CTxtManufacturer.Location = New System.Drawing.Point(6, 60)
        Me.CTxtManufacturer.MaxLength = 32767
        Me.CTxtManufacturer.Multiline = False
        Me.CTxtManufacturer.Name = "CTxtManufacturer"
        Me.CTxtManufacturer.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtManufacturer.Size = New System.Drawing.Size(250, 21)
        Me.CTxtManufacturer.TabIndex = 2
        Me.CTxtManufacturer.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtManufacturer.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtManufacturer.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtModel
        '
        Me.CTxtModel.CaptionL = "设备型号"
        Me.CTxtModel.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtModel.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtModel.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtModel.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtModel.CaptionLWidth = 110
        Me.CTxtModel.CaptionR = ""
        Me.CTxtModel.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtModel.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtModel.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtModel.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtModel.CaptionRWidth = 0
        Me.CTxtModel.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtModel.HighlightFocused = False
        Me.CTxtModel.IsReadOnly = True
        Me.CTxtModel.Location = New System.Drawing.Point(6, 87)
        Me.CTxtModel.MaxLength = 32767
        Me.CTxtModel.Multiline = False
        Me.CTxtModel.Name = "CTxtModel"
        Me.CTxtModel.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtModel.Size = New System.Drawing.Size(250, 21)
        Me.CTxtModel.TabIndex = 3
        Me.CTxtModel.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtModel.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtModel.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtSerialNumber
        '
        Me.CTxtSerialNumber.CaptionL = "序列号"
        Me.CTxtSerialNumber.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtSerialNumber.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSerialNumber.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtSerialNumber.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSerialNumber.CaptionLWidth = 110
        Me.CTxtSerialNumber.CaptionR = ""
        Me.CTxtSerialNumber.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtSerialNumber.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtSerialNumber.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtSerialNumber.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtSerialNumber.CaptionRWidth = 0
        Me.CTxtSerialNumber.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSerialNumber.HighlightFocused = False
        Me.CTxtSerialNumber.IsReadOnly = True
        Me.CTxtSerialNumber.Location = New System.Drawing.Point(6, 114)
        Me.CTxtSerialNumber.MaxLength = 32767
        Me.CTxtSerialNumber.Multiline = False
        Me.CTxtSerialNumber.Name = "CTxtSerialNumber"
        Me.CTxtSerialNumber.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtSerialNumber.Size = New System.Drawing.Size(250, 21)
        Me.CTxtSerialNumber.TabIndex = 4
        Me.CTxtSerialNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtSerialNumber.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtSerialNumber.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtFirmwareVersion
        '
        Me.CTxtFirmwareVersion.CaptionL = "固件版本"
        Me.CTxtFirmwareVersion.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtFirmwareVersion.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtFirmwareVersion.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtFirmwareVersion.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtFirmwareVersion.CaptionLWidth = 110
        Me.CTxtFirmwareVersion.CaptionR = ""
        Me.CTxtFirmwareVersion.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtFirmwareVersion.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtFirmwareVersion.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtFirmwareVersion.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtFirmwareVersion.CaptionRWidth = 0
        Me.CTxtFirmwareVersion.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtFirmwareVersion.HighlightFocused = False
        Me.CTxtFirmwareVersion.IsReadOnly = True
        Me.CTxtFirmwareVersion.Location = New System.Drawing.Point(262, 6)
        Me.CTxtFirmwareVersion.MaxLength = 32767
        Me.CTxtFirmwareVersion.Multiline = False
        Me.CTxtFirmwareVersion.Name = "CTxtFirmwareVersion"
        Me.CTxtFirmwareVersion.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtFirmwareVersion.Size = New System.Drawing.Size(250, 21)
        Me.CTxtFirmwareVersion.TabIndex = 5
        Me.CTxtFirmwareVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtFirmwareVersion.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtFirmwareVersion.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtHardwareVersion
        '
        Me.CTxtHardwareVersion.CaptionL = "硬件版本"
        Me.CTxtHardwareVersion.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtHardwareVersion.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHardwareVersion.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtHardwareVersion.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHardwareVersion.CaptionLWidth = 110
        Me.CTxtHardwareVersion.CaptionR = ""
        Me.CTxtHardwareVersion.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtHardwareVersion.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtHardwareVersion.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtHardwareVersion.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtHardwareVersion.CaptionRWidth = 0
        Me.CTxtHardwareVersion.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHardwareVersion.HighlightFocused = False
        Me.CTxtHardwareVersion.IsReadOnly = True
        Me.CTxtHardwareVersion.Location = New System.Drawing.Point(262, 33)
        Me.CTxtHardwareVersion.MaxLength = 32767
        Me.CTxtHardwareVersion.Multiline = False
        Me.CTxtHardwareVersion.Name = "CTxtHardwareVersion"
        Me.CTxtHardwareVersion.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtHardwareVersion.Size = New System.Drawing.Size(250, 21)
        Me.CTxtHardwareVersion.TabIndex = 6
        Me.CTxtHardwareVersion.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtHardwareVersion.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtHardwareVersion.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtChannelNum
        '
        Me.CTxtChannelNum.CaptionL = "通道个数"
        Me.CTxtChannelNum.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtChannelNum.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtChannelNum.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtChannelNum.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtChannelNum.CaptionLWidth = 110
        Me.CTxtChannelNum.CaptionR = ""
        Me.CTxtChannelNum.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtChannelNum.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtChannelNum.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtChannelNum.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtChannelNum.CaptionRWidth = 0
        Me.CTxtChannelNum.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtChannelNum.HighlightFocused = False
        Me.CTxtChannelNum.IsReadOnly = True
        Me.CTxtChannelNum.Location = New System.Drawing.Point(262, 60)
        Me.CTxtChannelNum.MaxLength = 32767
        Me.CTxtChannelNum.Multiline = False
        Me.CTxtChannelNum.Name = "CTxtChannelNum"
        Me.CTxtChannelNum.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtChannelNum.Size = New System.Drawing.Size(250, 21)
        Me.CTxtChannelNum.TabIndex = 7
        Me.CTxtChannelNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtChannelNum.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtChannelNum.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'ChkRecycleRecord
        '
        Me.ChkRecycleRecord.AutoSize = True
        Me.ChkRecycleRecord.Location = New System.Drawing.Point(375, 90)
        Me.ChkRecycleRecord.Name = "ChkRecycleRecord"
        Me.ChkRecycleRecord.Size = New System.Drawing.Size(72, 16)
        Me.ChkRecycleRecord.TabIndex = 8
        Me.ChkRecycleRecord.Text = "循环录像"
        Me.ChkRecycleRecord.UseVisualStyleBackColor = True
        '
        'CtlDeviceInfo
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.ChkRecycleRecord)
        Me.Controls.Add(Me.CTxtChannelNum)
        Me.Controls.Add(Me.CTxtHardwareVersion)
        Me.Controls.Add(Me.CTxtFirmwareVersion)
        Me.Controls.Add(Me.CTxtSerialNumber)
        Me.Controls.Add(Me.CTxtModel)
        Me.Controls.Add(Me.CTxtManufacturer)
        Me.Controls.Add(Me.CTxtDeviceNo)
        Me.Controls.Add(Me.CTxtDeviceName)
        Me.Name = "CtlDeviceInfo"
        Me.Size = New System.Drawing.Size(514, 236)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CTxtDeviceName As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtDeviceNo As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtManufacturer As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtModel As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtSerialNumber As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtFirmwareVersion As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtHardwareVersion As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtChannelNum As SysAppCtl.CtlTextBox
    Friend WithEvents ChkRecycleRecord As System.Windows.Forms.CheckBox
End Class
