<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlMonitorPoints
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlMonitorPoints))
        Me.TvMonitorPoints = New System.Windows.Forms.TreeView()
        Me.IlstDevices = New System.Windows.Forms.ImageList(Me.components)
        Me.CmsMonitorPoints = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TsmiAddPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiAddDevice = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiAlter = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiRealTime = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiDelay = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType0Delay = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType0Delay3M = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType0Delay10M = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType0Delay180M = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType1Delay = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType1Delay3S = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType1Delay10S = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiStreamType1Delay180S = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiDisconnect = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiDevInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PlDispBuf = New System.Windows.Forms.Panel()
        Me.BtnDispBuf = New System.Windows.Forms.Button()
        Me.CSTxtDispBuf = New SysAppCtl.CtlScrollTextBox()
        Me.PlButton = New System.Windows.Forms.Panel()
        Me.BtnAlter = New System.Windows.Forms.Button()
        Me.BtnDelete = New System.Windows.Forms.Button()
        Me.BtnAddDevice = New System.Windows.Forms.Button()
        Me.BtnAddPoint = New System.Windows.Forms.Button()
        Me.CtlDeviceLoginInfo1 = New DORTELIN.CtlDeviceLoginInfo()
        Me.TmrShowDispBuf = New System.Windows.Forms.Timer(Me.components)
        Me.CmsMonitorPoints.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PlDispBuf.SuspendLayout()
        Me.PlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'TvMonitorPoints
        '
        Me.TvMonitorPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TvMonitorPoints.HideSelection = False
        Me.TvMonitorPoints.ImageIndex = 0
        Me.TvMonitorPoints.ImageList = Me.IlstDevices
        Me.TvMonitorPoints.Location = New System.Drawing.Point(0, 0)
        Me.TvMonitorPoints.Name = "TvMonitorPoints"
        Me.TvMonitorPoints.SelectedImageIndex = 0
        Me.TvMonitorPoints.Size = New System.Drawing.Size(356, 187)
        Me.TvMonitorPoints.TabIndex = 2
        '
        'IlstDevices
        '
        Me.IlstDevices.ImageStream = CType(resources.GetObject("IlstDevices.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IlstDevices.TransparentColor = System.Drawing.Color.Transparent
        Me.IlstDevices.Images.SetKeyName(0, "golbe")
        Me.IlstDevices.Images.SetKeyName(1, "point")
        Me.IlstDevices.Images.SetKeyName(2, "device")
        Me.IlstDevices.Images.SetKeyName(3, "stream")
        Me.IlstDevices.Images.SetKeyName(4, "realtime")
        Me.IlstDevices.Images.SetKeyName(5, "delay")
        '
        'CmsMonitorPoints
        '
        Me.CmsMonitorPoints.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiAddPoint, Me.TsmiAddDevice, Me.TsmiAlter, Me.TsmiDelete, Me.TsmiStreamType, Me.TsmiDisconnect, Me.TsmiDevInfo})
        Me.CmsMonitorPoints.Name = "CmsMonitorPoints"
        Me.CmsMonitorPoints.Size = New System.Drawing.Size(125, 158)
        '
        'TsmiAddPoint
        '
        Me.TsmiAddPoint.Name = "TsmiAddPoint"
        Me.TsmiAddPoint.Size = New System.Drawing.Size(124, 22)
        Me.TsmiAddPoint.Text = "添加区域"
        '
        'TsmiAddDevice
        '
        Me.TsmiAddDevice.Name = "TsmiAddDevice"
        Me.TsmiAddDevice.Size = New System.Drawing.Size(124, 22)
        Me.TsmiAddDevice.Text = "添加设备"
        '
        'TsmiAlter
        '
        Me.TsmiAlter.Name = "TsmiAlter"
        Me.TsmiAlter.Size = New System.Drawing.Size(124, 22)
        Me.TsmiAlter.Text = "修改"
        '
        'TsmiDelete
        '
        Me.TsmiDelete.Name = "TsmiDelete"
        Me.TsmiDelete.Size = New System.Drawing.Size(124, 22)
        Me.TsmiDelete.Text = "删除"
        '
        'TsmiStreamType
        '
        Me.TsmiStreamType.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiRealTime, Me.TsmiDelay})
        Me.TsmiStreamType.Name = "TsmiStreamType"
        Me.TsmiStreamType.Size = New System.Drawing.Size(124, 22)
        Me.TsmiStreamType.Text = "视频流"
        '
        'TsmiRealTime
        '
        Me.TsmiRealTime.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiStreamType0, Me.TsmiStreamType1, Me.TsmiStreamType2})
        Me.TsmiRealTime.Name = "TsmiRealTime"
        Me.TsmiRealTime.Size = New System.Drawing.Size(100, 22)
        Me.TsmiRealTime.Text = "实时"
        '
        'TsmiStreamType0
        '
        Me.TsmiStreamType0.Name = "TsmiStreamType0"
        Me.TsmiStreamType0.Size = New System.Drawing.Size(124, 22)
        Me.TsmiStreamType0.Tag = "0"
        Me.TsmiStreamType0.Text = "主码流"
        '
        'TsmiStreamType1
        '
        Me.TsmiStreamType1.Name = "TsmiStreamType1"
        Me.TsmiStreamType1.Size = New System.Drawing.Size(124, 22)
        Me.TsmiStreamType1.Tag = "1"
        Me.TsmiStreamType1.Text = "次码流"
        '
        'TsmiStreamType2
        '
        Me.TsmiStreamType2.Name = "TsmiStreamType2"
        Me.TsmiStreamType2.Size = New System.Drawing.Size(124, 22)
        Me.TsmiStreamType2.Tag = "2"
        Me.TsmiStreamType2.Text = "第三码流"
        '
        'TsmiDelay
        '
        Me.TsmiDelay.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiStreamType0Delay, Me.TsmiStreamType1Delay})
        Me.TsmiDelay.Name = "TsmiDelay"
        Me.TsmiDelay.Size = New System.Drawing.Size(100, 22)
        Me.TsmiDelay.Text = "延迟"
        '
        'TsmiStreamType0Delay
        '
        Me.TsmiStreamType0Delay.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiStreamType0Delay3M, Me.TsmiStreamType0Delay10M, Me.TsmiStreamType0Delay180M})
        Me.TsmiStreamType0Delay.Name = "TsmiStreamType0Delay"
        Me.TsmiStreamType0Delay.Size = New System.Drawing.Size(112, 22)
        Me.TsmiStreamType0Delay.Tag = "0"
        Me.TsmiStreamType0Delay.Text = "主码流"
        '
        'TsmiStreamType0Delay3M
        '
        Me.TsmiStreamType0Delay3M.Name = "TsmiStreamType0Delay3M"
        Me.TsmiStreamType0Delay3M.Size = New System.Drawing.Size(103, 22)
        Me.TsmiStreamType0Delay3M.Tag = "0"
        Me.TsmiStreamType0Delay3M.Text = "3s"
        Me.TsmiStreamType0Delay3M.Visible = False
        '
        'TsmiStreamType0Delay10M
        '
        Me.TsmiStreamType0Delay10M.Name = "TsmiStreamType0Delay10M"
        Me.TsmiStreamType0Delay10M.Size = New System.Drawing.Size(103, 22)
        Me.TsmiStreamType0Delay10M.Tag = "0"
        Me.TsmiStreamType0Delay10M.Text = "10s"
        Me.TsmiStreamType0Delay10M.Visible = False
        '
        'TsmiStreamType0Delay180M
        '
        Me.TsmiStreamType0Delay180M.Name = "TsmiStreamType0Delay180M"
        Me.TsmiStreamType0Delay180M.Size = New System.Drawing.Size(103, 22)
        Me.TsmiStreamType0Delay180M.Tag = "0"
        Me.TsmiStreamType0Delay180M.Text = "180s"
        Me.TsmiStreamType0Delay180M.Visible = False
        '
        'TsmiStreamType1Delay
        '
        Me.TsmiStreamType1Delay.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiStreamType1Delay3S, Me.TsmiStreamType1Delay10S, Me.TsmiStreamType1Delay180S})
        Me.TsmiStreamType1Delay.Name = "TsmiStreamType1Delay"
        Me.TsmiStreamType1Delay.Size = New System.Drawing.Size(112, 22)
        Me.TsmiStreamType1Delay.Tag = "1"
        Me.TsmiStreamType1Delay.Text = "次码流"
        '
        'TsmiStreamType1Delay3S
        '
        Me.TsmiStreamType1Delay3S.Name = "TsmiStreamType1Delay3S"
        Me.TsmiStreamType1Delay3S.Size = New System.Drawing.Size(103, 22)
        Me.TsmiStreamType1Delay3S.Tag = "1"
        Me.TsmiStreamType1Delay3S.Text = "3s"
        Me.TsmiStreamType1Delay3S.Visible = False
        '
        'TsmiStreamType1Delay10S
        '
        Me.TsmiStreamType1Delay10S.Name = "TsmiStreamType1Delay10S"
        Me.TsmiStreamType1Delay10S.Size = New System.Drawing.Size(103, 22)
        Me.TsmiStreamType1Delay10S.Tag = "1"
        Me.TsmiStreamType1Delay10S.Text = "10s"
        Me.TsmiStreamType1Delay10S.Visible = False
        '
        'TsmiStreamType1Delay180S
        '
        Me.TsmiStreamType1Delay180S.Name = "TsmiStreamType1Delay180S"
        Me.TsmiStreamType1Delay180S.Size = New System.Drawing.Size(103, 22)
        Me.TsmiStreamType1Delay180S.Tag = "1"
        Me.TsmiStreamType1Delay180S.Text = "180s"
        Me.TsmiStreamType1Delay180S.Visible = False
        '
        'TsmiDisconnect
        '
        Me.TsmiDisconnect.Name = "TsmiDisconnect"
        Me.TsmiDisconnect.Size = New System.Drawing.Size(124, 22)
        Me.TsmiDisconnect.Text = "断开连接"
        '
        'TsmiDevInfo
        '
        Me.TsmiDevInfo.Name = "TsmiDevInfo"
        Me.TsmiDevInfo.Size = New System.Drawing.Size(124, 22)
        Me.TsmiDevInfo.Text = "设备信息"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PlDispBuf)
        Me.Panel1.Controls.Add(Me.TvMonitorPoints)
        Me.Panel1.Controls.Add(Me.PlButton)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(356, 215)
        Me.Panel1.TabIndex = 4
        '
        'PlDispBuf
        '
        Me.PlDispBuf.Controls.Add(Me.BtnDispBuf)
        Me.PlDispBuf.Controls.Add(Me.CSTxtDispBuf)
        Me.PlDispBuf.Location = New System.Drawing.Point(105, 96)
        Me.PlDispBuf.Name = "PlDispBuf"
        Me.PlDispBuf.Size = New System.Drawing.Size(111, 21)
        Me.PlDispBuf.TabIndex = 5
        '
        'BtnDispBuf
        '
        Me.BtnDispBuf.Location = New System.Drawing.Point(90, 0)
        Me.BtnDispBuf.Name = "BtnDispBuf"
        Me.BtnDispBuf.Size = New System.Drawing.Size(21, 21)
        Me.BtnDispBuf.TabIndex = 5
        Me.BtnDispBuf.Text = "→"
        Me.BtnDispBuf.UseVisualStyleBackColor = True
        '
        'CSTxtDispBuf
        '
        Me.CSTxtDispBuf.AllowInput = True
        Me.CSTxtDispBuf.CaptionL = "缓冲"
        Me.CSTxtDispBuf.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CSTxtDispBuf.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CSTxtDispBuf.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CSTxtDispBuf.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CSTxtDispBuf.CaptionLWidth = 50
        Me.CSTxtDispBuf.CaptionR = "CaptionR"
        Me.CSTxtDispBuf.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CSTxtDispBuf.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CSTxtDispBuf.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CSTxtDispBuf.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CSTxtDispBuf.CaptionRWidth = 0
        Me.CSTxtDispBuf.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CSTxtDispBuf.HighlightFocused = False
        Me.CSTxtDispBuf.IsReadOnly = False
        Me.CSTxtDispBuf.Location = New System.Drawing.Point(0, 0)
        Me.CSTxtDispBuf.Maximum = 50
        Me.CSTxtDispBuf.Minimum = 1
        Me.CSTxtDispBuf.Name = "CSTxtDispBuf"
        Me.CSTxtDispBuf.Size = New System.Drawing.Size(90, 21)
        Me.CSTxtDispBuf.TabIndex = 4
        Me.CSTxtDispBuf.Tag1 = Nothing
        Me.CSTxtDispBuf.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.CSTxtDispBuf.Value = 5
        Me.CSTxtDispBuf.VScrollBarWidth = 20
        '
        'PlButton
        '
        Me.PlButton.Controls.Add(Me.BtnAlter)
        Me.PlButton.Controls.Add(Me.BtnDelete)
        Me.PlButton.Controls.Add(Me.BtnAddDevice)
        Me.PlButton.Controls.Add(Me.BtnAddPoint)
        Me.PlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PlButton.Location = New System.Drawing.Point(0, 187)
        Me.PlButton.Name = "PlButton"
        Me.PlButton.Size = New System.Drawing.Size(356, 28)
        Me.PlButton.TabIndex = 3
        '
        'BtnAlter
        '
        Me.BtnAlter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAlter.Location = New System.Drawing.Point(165, 3)
        Me.BtnAlter.Name = "BtnAlter"
        Me.BtnAlter.Size = New System.Drawing.Size(75, 23)
        Me.BtnAlter.TabIndex = 0
        Me.BtnAlter.Text = "修改"
        Me.BtnAlter.UseVisualStyleBackColor = True
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDelete.Location = New System.Drawing.Point(246, 2)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.Size = New System.Drawing.Size(75, 23)
        Me.BtnDelete.TabIndex = 0
        Me.BtnDelete.Text = "删除"
        Me.BtnDelete.UseVisualStyleBackColor = True
        '
        'BtnAddDevice
        '
        Me.BtnAddDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAddDevice.Location = New System.Drawing.Point(84, 3)
        Me.BtnAddDevice.Name = "BtnAddDevice"
        Me.BtnAddDevice.Size = New System.Drawing.Size(75, 23)
        Me.BtnAddDevice.TabIndex = 0
        Me.BtnAddDevice.Text = "添加设备"
        Me.BtnAddDevice.UseVisualStyleBackColor = True
        '
        'BtnAddPoint
        '
        Me.BtnAddPoint.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnAddPoint.Location = New System.Drawing.Point(3, 2)
        Me.BtnAddPoint.Name = "BtnAddPoint"
        Me.BtnAddPoint.Size = New System.Drawing.Size(75, 23)
        Me.BtnAddPoint.TabIndex = 0
        Me.BtnAddPoint.Text = "添加区域"
        Me.BtnAddPoint.UseVisualStyleBackColor = True
        '
        'CtlDeviceLoginInfo1
        '
        Me.CtlDeviceLoginInfo1.Action = DORTELIN.CtlDeviceLoginInfo.ActionEnum.AddNew
        Me.CtlDeviceLoginInfo1.Dock = System.Windows.Forms.DockStyle.Right
        Me.CtlDeviceLoginInfo1.Location = New System.Drawing.Point(356, 0)
        Me.CtlDeviceLoginInfo1.Name = "CtlDeviceLoginInfo1"
        Me.CtlDeviceLoginInfo1.Size = New System.Drawing.Size(300, 215)
        Me.CtlDeviceLoginInfo1.TabIndex = 3
        Me.CtlDeviceLoginInfo1.Visible = False
        '
        'TmrShowDispBuf
        '
        '
        'CtlMonitorPoints
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(0, 215)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CtlDeviceLoginInfo1)
        Me.MinimumSize = New System.Drawing.Size(0, 215)
        Me.Name = "CtlMonitorPoints"
        Me.Size = New System.Drawing.Size(656, 215)
        Me.CmsMonitorPoints.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PlDispBuf.ResumeLayout(False)
        Me.PlButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents TvMonitorPoints As System.Windows.Forms.TreeView
    Friend WithEvents IlstDevices As System.Windows.Forms.ImageList
    Friend WithEvents CmsMonitorPoints As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TsmiAddPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiAddDevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiAlter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CtlDeviceLoginInfo1 As DORTELIN.CtlDeviceLoginInfo
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PlButton As System.Windows.Forms.Panel
    Friend WithEvents BtnAddPoint As System.Windows.Forms.Button
    Friend WithEvents BtnAlter As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnAddDevice As System.Windows.Forms.Button
    Friend WithEvents TsmiDisconnect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiRealTime As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiDelay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType0Delay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType0Delay3M As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType0Delay10M As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType0Delay180M As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType1Delay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType1Delay3S As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType1Delay10S As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStreamType1Delay180S As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiDevInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CSTxtDispBuf As SysAppCtl.CtlScrollTextBox
    Friend WithEvents PlDispBuf As System.Windows.Forms.Panel
    Friend WithEvents BtnDispBuf As System.Windows.Forms.Button
    Friend WithEvents TmrShowDispBuf As System.Windows.Forms.Timer

End Class
