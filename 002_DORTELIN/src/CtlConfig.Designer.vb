<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlConfig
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
        Me.GrpClient = New System.Windows.Forms.GroupBox()
        Me.CTxtLogFolder = New SysAppCtl.CtlTextBox()
        Me.CTxtPictureFolder = New SysAppCtl.CtlTextBox()
        Me.CTxtRecordFolder = New SysAppCtl.CtlTextBox()
        Me.CTxtRecordSaveAs = New SysAppCtl.CtlTextBox()
        Me.CCboPictureFormat = New SysAppCtl.CtlComboBox()
        Me.CCboPictureQuality = New SysAppCtl.CtlComboBox()
        Me.CCboRecordFormat = New SysAppCtl.CtlComboBox()
        Me.CCboRecordMode = New SysAppCtl.CtlComboBox()
        Me.CTxtRecordDuration = New SysAppCtl.CtlTextBox()
        Me.ChkRecordOverwrite = New System.Windows.Forms.CheckBox()
        Me.GrpPresets = New System.Windows.Forms.GroupBox()
        Me.CtlCustomPresets1 = New DORTELIN.CtlCustomPresets()
        Me.BtnPresetAdd = New System.Windows.Forms.Button()
        Me.BtnPresetRemove = New System.Windows.Forms.Button()
        Me.CTxtPresetValue = New SysAppCtl.CtlTextBox()
        Me.CTxtPresetTooltip = New SysAppCtl.CtlTextBox()
        Me.CCboPresetImage = New SysAppCtl.CtlComboBox()
        Me.PicPresetImage = New System.Windows.Forms.PictureBox()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.GrpClient.SuspendLayout()
        Me.GrpPresets.SuspendLayout()
        CType(Me.PicPresetImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrpClient
        '
        Me.GrpClient.Controls.Add(Me.CTxtLogFolder)
        Me.GrpClient.Controls.Add(Me.CTxtPictureFolder)
        Me.GrpClient.Controls.Add(Me.CTxtRecordFolder)
        Me.GrpClient.Controls.Add(Me.CTxtRecordSaveAs)
        Me.GrpClient.Controls.Add(Me.CCboPictureFormat)
        Me.GrpClient.Controls.Add(Me.CCboPictureQuality)
        Me.GrpClient.Controls.Add(Me.CCboRecordFormat)
        Me.GrpClient.Controls.Add(Me.CCboRecordMode)
        Me.GrpClient.Controls.Add(Me.CTxtRecordDuration)
        Me.GrpClient.Controls.Add(Me.ChkRecordOverwrite)
        Me.GrpClient.Location = New System.Drawing.Point(6, 6)
        Me.GrpClient.Name = "GrpClient"
        Me.GrpClient.Size = New System.Drawing.Size(440, 300)
        Me.GrpClient.TabIndex = 0
        Me.GrpClient.TabStop = False
        Me.GrpClient.Text = "客户端设置"
        '
        'CTxtLogFolder
        '
        Me.CTxtLogFolder.CaptionL = "日志保存路径"
        Me.CTxtLogFolder.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtLogFolder.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtLogFolder.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtLogFolder.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtLogFolder.CaptionLWidth = 100
        Me.CTxtLogFolder.CaptionR = "..."
        Me.CTxtLogFolder.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtLogFolder.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtLogFolder.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtLogFolder.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtLogFolder.CaptionRWidth = 24
        Me.CTxtLogFolder.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtLogFolder.HighlightFocused = False
        Me.CTxtLogFolder.IsReadOnly = False
        Me.CTxtLogFolder.Location = New System.Drawing.Point(8, 20)
        Me.CTxtLogFolder.MaxLength = 32767
        Me.CTxtLogFolder.Multiline = False
        Me.CTxtLogFolder.Name = "CTxtLogFolder"
        Me.CTxtLogFolder.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtLogFolder.Size = New System.Drawing.Size(420, 21)
        Me.CTxtLogFolder.TabIndex = 0
        Me.CTxtLogFolder.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtLogFolder.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtLogFolder.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtPictureFolder
        '
        Me.CTxtPictureFolder.CaptionL = "抓图保存路径"
        Me.CTxtPictureFolder.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtPictureFolder.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPictureFolder.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPictureFolder.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPictureFolder.CaptionLWidth = 100
        Me.CTxtPictureFolder.CaptionR = "..."
        Me.CTxtPictureFolder.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtPictureFolder.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPictureFolder.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPictureFolder.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPictureFolder.CaptionRWidth = 24
        Me.CTxtPictureFolder.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPictureFolder.HighlightFocused = False
        Me.CTxtPictureFolder.IsReadOnly = False
        Me.CTxtPictureFolder.Location = New System.Drawing.Point(8, 47)
        Me.CTxtPictureFolder.MaxLength = 32767
        Me.CTxtPictureFolder.Multiline = False
        Me.CTxtPictureFolder.Name = "CTxtPictureFolder"
        Me.CTxtPictureFolder.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtPictureFolder.Size = New System.Drawing.Size(420, 21)
        Me.CTxtPictureFolder.TabIndex = 1
        Me.CTxtPictureFolder.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtPictureFolder.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPictureFolder.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtRecordFolder
        '
        Me.CTxtRecordFolder.CaptionL = "录像保存路径"
        Me.CTxtRecordFolder.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtRecordFolder.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtRecordFolder.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecordFolder.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecordFolder.CaptionLWidth = 100
        Me.CTxtRecordFolder.CaptionR = "..."
        Me.CTxtRecordFolder.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtRecordFolder.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtRecordFolder.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecordFolder.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecordFolder.CaptionRWidth = 24
        Me.CTxtRecordFolder.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecordFolder.HighlightFocused = False
        Me.CTxtRecordFolder.IsReadOnly = False
        Me.CTxtRecordFolder.Location = New System.Drawing.Point(8, 74)
        Me.CTxtRecordFolder.MaxLength = 32767
        Me.CTxtRecordFolder.Multiline = False
        Me.CTxtRecordFolder.Name = "CTxtRecordFolder"
        Me.CTxtRecordFolder.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtRecordFolder.Size = New System.Drawing.Size(420, 21)
        Me.CTxtRecordFolder.TabIndex = 2
        Me.CTxtRecordFolder.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtRecordFolder.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecordFolder.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CTxtRecordSaveAs
        '
        Me.CTxtRecordSaveAs.CaptionL = "录像另存路径"
        Me.CTxtRecordSaveAs.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtRecordSaveAs.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtRecordSaveAs.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecordSaveAs.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecordSaveAs.CaptionLWidth = 100
        Me.CTxtRecordSaveAs.CaptionR = "..."
        Me.CTxtRecordSaveAs.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtRecordSaveAs.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtRecordSaveAs.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecordSaveAs.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecordSaveAs.CaptionRWidth = 24
        Me.CTxtRecordSaveAs.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecordSaveAs.HighlightFocused = False
        Me.CTxtRecordSaveAs.IsReadOnly = False
        Me.CTxtRecordSaveAs.Location = New System.Drawing.Point(8, 101)
        Me.CTxtRecordSaveAs.MaxLength = 32767
        Me.CTxtRecordSaveAs.Multiline = False
        Me.CTxtRecordSaveAs.Name = "CTxtRecordSaveAs"
        Me.CTxtRecordSaveAs.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtRecordSaveAs.Size = New System.Drawing.Size(420, 21)
        Me.CTxtRecordSaveAs.TabIndex = 3
        Me.CTxtRecordSaveAs.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtRecordSaveAs.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecordSaveAs.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CCboPictureFormat
        '
        Me.CCboPictureFormat.CaptionL = "抓图格式"
        Me.CCboPictureFormat.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CCboPictureFormat.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CCboPictureFormat.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboPictureFormat.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboPictureFormat.CaptionLWidth = 100
        Me.CCboPictureFormat.CaptionR = ""
        Me.CCboPictureFormat.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CCboPictureFormat.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CCboPictureFormat.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboPictureFormat.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboPictureFormat.CaptionRWidth = 0
        Me.CCboPictureFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CCboPictureFormat.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CCboPictureFormat.HighlightFocused = False
        Me.CCboPictureFormat.IsReadOnly = False
        Me.CCboPictureFormat.Location = New System.Drawing.Point(8, 128)
        Me.CCboPictureFormat.Name = "CCboPictureFormat"
        Me.CCboPictureFormat.Size = New System.Drawing.Size(250, 20)
        Me.CCboPictureFormat.TabIndex = 4
        '
        'CCboPictureQuality
        '
        Me.CCboPictureQuality.CaptionL = "抓图质量"
        Me.CCboPictureQuality.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CCboPictureQuality.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CCboPictureQuality.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboPictureQuality.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboPictureQuality.CaptionLWidth = 100
        Me.CCboPictureQuality.CaptionR = ""
        Me.CCboPictureQuality.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CCboPictureQuality.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CCboPictureQuality.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboPictureQuality.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboPictureQuality.CaptionRWidth = 0
        Me.CCboPictureQuality.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CCboPictureQuality.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CCboPictureQuality.HighlightFocused = False
        Me.CCboPictureQuality.IsReadOnly = False
        Me.CCboPictureQuality.Location = New System.Drawing.Point(8, 155)
        Me.CCboPictureQuality.Name = "CCboPictureQuality"
        Me.CCboPictureQuality.Size = New System.Drawing.Size(250, 20)
        Me.CCboPictureQuality.TabIndex = 5
        '
        'CCboRecordFormat
        '
        Me.CCboRecordFormat.CaptionL = "录像格式"
        Me.CCboRecordFormat.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CCboRecordFormat.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CCboRecordFormat.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboRecordFormat.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboRecordFormat.CaptionLWidth = 100
        Me.CCboRecordFormat.CaptionR = ""
        Me.CCboRecordFormat.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CCboRecordFormat.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CCboRecordFormat.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboRecordFormat.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboRecordFormat.CaptionRWidth = 0
        Me.CCboRecordFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CCboRecordFormat.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CCboRecordFormat.HighlightFocused = False
        Me.CCboRecordFormat.IsReadOnly = False
        Me.CCboRecordFormat.Location = New System.Drawing.Point(8, 182)
        Me.CCboRecordFormat.Name = "CCboRecordFormat"
        Me.CCboRecordFormat.Size = New System.Drawing.Size(250, 20)
        Me.CCboRecordFormat.TabIndex = 6
        '
        'CCboRecordMode
        '
        Me.CCboRecordMode.CaptionL = "录像打包方式"
        Me.CCboRecordMode.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CCboRecordMode.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CCboRecordMode.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboRecordMode.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboRecordMode.CaptionLWidth = 100
        Me.CCboRecordMode.CaptionR = ""
        Me.CCboRecordMode.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CCboRecordMode.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CCboRecordMode.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboRecordMode.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboRecordMode.CaptionRWidth = 0
        Me.CCboRecordMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CCboRecordMode.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CCboRecordMode.HighlightFocused = False
        Me.CCboRecordMode.IsReadOnly = False
        Me.CCboRecordMode.Location = New System.Drawing.Point(8, 209)
        Me.CCboRecordMode.Name = "CCboRecordMode"
        Me.CCboRecordMode.Size = New System.Drawing.Size(250, 20)
        Me.CCboRecordMode.TabIndex = 7
        '
        'CTxtRecordDuration
        '
        Me.CTxtRecordDuration.CaptionL = "打包大小"
        Me.CTxtRecordDuration.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtRecordDuration.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtRecordDuration.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecordDuration.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecordDuration.CaptionLWidth = 100
        Me.CTxtRecordDuration.CaptionR = "MB"
        Me.CTxtRecordDuration.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtRecordDuration.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtRecordDuration.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecordDuration.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecordDuration.CaptionRWidth = 40
        Me.CTxtRecordDuration.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecordDuration.HighlightFocused = False
        Me.CTxtRecordDuration.IsReadOnly = False
        Me.CTxtRecordDuration.Location = New System.Drawing.Point(8, 236)
        Me.CTxtRecordDuration.MaxLength = 32767
        Me.CTxtRecordDuration.Multiline = False
        Me.CTxtRecordDuration.Name = "CTxtRecordDuration"
        Me.CTxtRecordDuration.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtRecordDuration.Size = New System.Drawing.Size(250, 21)
        Me.CTxtRecordDuration.TabIndex = 8
        Me.CTxtRecordDuration.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtRecordDuration.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecordDuration.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Int
        '
        'ChkRecordOverwrite
        '
        Me.ChkRecordOverwrite.AutoSize = True
        Me.ChkRecordOverwrite.Location = New System.Drawing.Point(111, 266)
        Me.ChkRecordOverwrite.Name = "ChkRecordOverwrite"
        Me.ChkRecordOverwrite.Size = New System.Drawing.Size(72, 16)
        Me.ChkRecordOverwrite.TabIndex = 9
        Me.ChkRecordOverwrite.Text = "覆盖录像"
        Me.ChkRecordOverwrite.UseVisualStyleBackColor = True
        '
        'GrpPresets
        '
        Me.GrpPresets.Controls.Add(Me.CtlCustomPresets1)
        Me.GrpPresets.Controls.Add(Me.BtnPresetAdd)
        Me.GrpPresets.Controls.Add(Me.BtnPresetRemove)
        Me.GrpPresets.Controls.Add(Me.CTxtPresetValue)
        Me.GrpPresets.Controls.Add(Me.CTxtPresetTooltip)
        Me.GrpPresets.Controls.Add(Me.CCboPresetImage)
        Me.GrpPresets.Controls.Add(Me.PicPresetImage)
        Me.GrpPresets.Location = New System.Drawing.Point(452, 6)
        Me.GrpPresets.Name = "GrpPresets"
        Me.GrpPresets.Size = New System.Drawing.Size(336, 600)
        Me.GrpPresets.TabIndex = 1
        Me.GrpPresets.TabStop = False
        Me.GrpPresets.Text = "自定义预置点"
        '
        'CtlCustomPresets1
        '
        Me.CtlCustomPresets1.AutoScroll = True
        Me.CtlCustomPresets1.DisplayMode = DORTELIN.CtlCustomPresets.DisplayModeEnum.ConfigMode
        Me.CtlCustomPresets1.MinimumSize = New System.Drawing.Size(150, 0)
        Me.CtlCustomPresets1.Location = New System.Drawing.Point(6, 20)
        Me.CtlCustomPresets1.Name = "CtlCustomPresets1"
        Me.CtlCustomPresets1.Size = New System.Drawing.Size(150, 572)
        Me.CtlCustomPresets1.TabIndex = 0
        '
        'BtnPresetAdd
        '
        Me.BtnPresetAdd.Location = New System.Drawing.Point(162, 20)
        Me.BtnPresetAdd.Name = "BtnPresetAdd"
        Me.BtnPresetAdd.Size = New System.Drawing.Size(80, 23)
        Me.BtnPresetAdd.TabIndex = 1
        Me.BtnPresetAdd.Text = "添加"
        Me.BtnPresetAdd.UseVisualStyleBackColor = True
        '
        'BtnPresetRemove
        '
        Me.BtnPresetRemove.Location = New System.Drawing.Point(248, 20)
        Me.BtnPresetRemove.Name = "BtnPresetRemove"
        Me.BtnPresetRemove.Size = New System.Drawing.Size(80, 23)
        Me.BtnPresetRemove.TabIndex = 2
        Me.BtnPresetRemove.Text = "删除"
        Me.BtnPresetRemove.UseVisualStyleBackColor = True
        '
        'CTxtPresetValue
        '
        Me.CTxtPresetValue.CaptionL = "预置点号"
        Me.CTxtPresetValue.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtPresetValue.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPresetValue.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPresetValue.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPresetValue.CaptionLWidth = 80
        Me.CTxtPresetValue.CaptionR = ""
        Me.CTxtPresetValue.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtPresetValue.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPresetValue.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPresetValue.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPresetValue.CaptionRWidth = 0
        Me.CTxtPresetValue.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPresetValue.HighlightFocused = False
        Me.CTxtPresetValue.IsReadOnly = False
        Me.CTxtPresetValue.Location = New System.Drawing.Point(162, 52)
        Me.CTxtPresetValue.MaxLength = 32767
        Me.CTxtPresetValue.Multiline = False
        Me.CTxtPresetValue.Name = "CTxtPresetValue"
        Me.CTxtPresetValue.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtPresetValue.Size = New System.Drawing.Size(166, 21)
        Me.CTxtPresetValue.TabIndex = 3
        Me.CTxtPresetValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtPresetValue.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPresetValue.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Int
        '
        'CTxtPresetTooltip
        '
        Me.CTxtPresetTooltip.CaptionL = "说明"
        Me.CTxtPresetTooltip.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtPresetTooltip.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPresetTooltip.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPresetTooltip.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPresetTooltip.CaptionLWidth = 80
        Me.CTxtPresetTooltip.CaptionR = ""
        Me.CTxtPresetTooltip.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtPresetTooltip.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CTxtPresetTooltip.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtPresetTooltip.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtPresetTooltip.CaptionRWidth = 0
        Me.CTxtPresetTooltip.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPresetTooltip.HighlightFocused = False
        Me.CTxtPresetTooltip.IsReadOnly = False
        Me.CTxtPresetTooltip.Location = New System.Drawing.Point(162, 79)
        Me.CTxtPresetTooltip.MaxLength = 32767
        Me.CTxtPresetTooltip.Multiline = False
        Me.CTxtPresetTooltip.Name = "CTxtPresetTooltip"
        Me.CTxtPresetTooltip.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtPresetTooltip.Size = New System.Drawing.Size(166, 21)
        Me.CTxtPresetTooltip.TabIndex = 4
        Me.CTxtPresetTooltip.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtPresetTooltip.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtPresetTooltip.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.General
        '
        'CCboPresetImage
        '
        Me.CCboPresetImage.CaptionL = "图标"
        Me.CCboPresetImage.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CCboPresetImage.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CCboPresetImage.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboPresetImage.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboPresetImage.CaptionLWidth = 80
        Me.CCboPresetImage.CaptionR = ""
        Me.CCboPresetImage.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CCboPresetImage.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CCboPresetImage.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboPresetImage.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboPresetImage.CaptionRWidth = 0
        Me.CCboPresetImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CCboPresetImage.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CCboPresetImage.HighlightFocused = False
        Me.CCboPresetImage.IsReadOnly = False
        Me.CCboPresetImage.Location = New System.Drawing.Point(162, 106)
        Me.CCboPresetImage.Name = "CCboPresetImage"
        Me.CCboPresetImage.Size = New System.Drawing.Size(166, 20)
        Me.CCboPresetImage.TabIndex = 5
        '
        'PicPresetImage
        '
        Me.PicPresetImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicPresetImage.Location = New System.Drawing.Point(222, 133)
        Me.PicPresetImage.Name = "PicPresetImage"
        Me.PicPresetImage.Size = New System.Drawing.Size(64, 64)
        Me.PicPresetImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicPresetImage.TabIndex = 6
        Me.PicPresetImage.TabStop = False
        '
        'BtnOK
        '
        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.Location = New System.Drawing.Point(713, 644)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.TabIndex = 2
        Me.BtnOK.Text = "确定"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'CtlConfig
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.GrpPresets)
        Me.Controls.Add(Me.GrpClient)
        Me.Name = "CtlConfig"
        Me.Size = New System.Drawing.Size(794, 675)
        Me.GrpClient.ResumeLayout(False)
        Me.GrpPresets.ResumeLayout(False)
        CType(Me.PicPresetImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GrpClient As System.Windows.Forms.GroupBox
    Friend WithEvents CTxtLogFolder As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtPictureFolder As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtRecordFolder As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtRecordSaveAs As SysAppCtl.CtlTextBox
    Friend WithEvents CCboPictureFormat As SysAppCtl.CtlComboBox
    Friend WithEvents CCboPictureQuality As SysAppCtl.CtlComboBox
    Friend WithEvents CCboRecordFormat As SysAppCtl.CtlComboBox
    Friend WithEvents CCboRecordMode As SysAppCtl.CtlComboBox
    Friend WithEvents CTxtRecordDuration As SysAppCtl.CtlTextBox
    Friend WithEvents ChkRecordOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents GrpPresets As System.Windows.Forms.GroupBox
    Friend WithEvents CtlCustomPresets1 As DORTELIN.CtlCustomPresets
    Friend WithEvents BtnPresetAdd As System.Windows.Forms.Button
    Friend WithEvents BtnPresetRemove As System.Windows.Forms.Button
    Friend WithEvents CTxtPresetValue As SysAppCtl.CtlTextBox
    Friend WithEvents CTxtPresetTooltip As SysAppCtl.CtlTextBox
    Friend WithEvents CCboPresetImage As SysAppCtl.CtlComboBox
    Friend WithEvents PicPresetImage As System.Windows.Forms.PictureBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
End Class
