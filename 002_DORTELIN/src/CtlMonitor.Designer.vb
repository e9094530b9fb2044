Partial Class CtlMonitor
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CtlMonitor))
        Me.CmsMonitor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TsmiCurrentIndex = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TsmiClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiCloseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiSound = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiRecord = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiRecordSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiPicture = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiTalk = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiOSDInfo = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiFullScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiRotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.TmrMonitor = New System.Windows.Forms.Timer(Me.components)
        Me.PicRecFlag = New System.Windows.Forms.PictureBox()
        Me.TmrRecord = New System.Windows.Forms.Timer(Me.components)
        Me.PlRecFlag = New System.Windows.Forms.Panel()
        Me.LblRecText = New System.Windows.Forms.Label()
        Me.PlButton = New System.Windows.Forms.Panel()
        Me.PlRecordSaveAs = New System.Windows.Forms.Panel()
        Me.LblRecordSaveAs = New System.Windows.Forms.Label()
        Me.ILstMonitor = New System.Windows.Forms.ImageList(Me.components)
        Me.PlOSDInfo = New System.Windows.Forms.Panel()
        Me.LblOSDInfo = New System.Windows.Forms.Label()
        Me.PlPicture = New System.Windows.Forms.Panel()
        Me.LblPicture = New System.Windows.Forms.Label()
        Me.PlRecord = New System.Windows.Forms.Panel()
        Me.LblRecord = New System.Windows.Forms.Label()
        Me.LblDelayText = New System.Windows.Forms.Label()
        Me.TtMonitor = New System.Windows.Forms.ToolTip(Me.components)
        Me.PicMonitor = New System.Windows.Forms.PictureBox()
        Me.TmrIsShowButton = New System.Windows.Forms.Timer(Me.components)
        Me.LblLeft = New System.Windows.Forms.Label()
        Me.LblRight = New System.Windows.Forms.Label()
        Me.LblTop = New System.Windows.Forms.Label()
        Me.LblBottom = New System.Windows.Forms.Label()
        Me.PicMonitor1 = New System.Windows.Forms.PictureBox()
        Me.TmrRealPlay = New System.Windows.Forms.Timer(Me.components)
        Me.TmrDelayPreview = New System.Windows.Forms.Timer(Me.components)
        Me.LblCountBackwards = New System.Windows.Forms.Label()
        Me.PlOSDInfoButton = New System.Windows.Forms.Panel()
        Me.BtnOSDInfoCancel = New System.Windows.Forms.Button()
        Me.BtnOSDInfoOK = New System.Windows.Forms.Button()
        Me.PlRecSaveAsUI = New System.Windows.Forms.Panel()
        Me.BtnRecSaveAsCancel = New System.Windows.Forms.Button()
        Me.BtnRecSaveAsOK = New System.Windows.Forms.Button()
        Me.CTxtRecSaveAs = New SysAppCtl.CtlTextBox()
        Me.CmsMonitor.SuspendLayout()
        CType(Me.PicRecFlag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlRecFlag.SuspendLayout()
        Me.PlButton.SuspendLayout()
        Me.PlRecordSaveAs.SuspendLayout()
        Me.PlOSDInfo.SuspendLayout()
        Me.PlPicture.SuspendLayout()
        Me.PlRecord.SuspendLayout()
        CType(Me.PicMonitor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicMonitor1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlOSDInfoButton.SuspendLayout()
        Me.PlRecSaveAsUI.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmsMonitor
        '
        Me.CmsMonitor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiCurrentIndex, Me.ToolStripSeparator1, Me.TsmiClose, Me.TsmiCloseAll, Me.TsmiSound, Me.TsmiRecord, Me.TsmiRecordSaveAs, Me.TsmiPicture, Me.TsmiTalk, Me.TsmiOSDInfo, Me.TsmiRotate, Me.TsmiFullScreen})
        Me.CmsMonitor.Name = "contextMenuStrip1"
        Me.CmsMonitor.Size = New System.Drawing.Size(149, 252)
        '
        'TsmiCurrentIndex
        '
        Me.TsmiCurrentIndex.Name = "TsmiCurrentIndex"
        Me.TsmiCurrentIndex.Size = New System.Drawing.Size(148, 22)
        Me.TsmiCurrentIndex.Text = "窗口:1"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(145, 6)
        '
        'TsmiClose
        '
        Me.TsmiClose.AutoToolTip = True
        Me.TsmiClose.Name = "TsmiClose"
        Me.TsmiClose.Size = New System.Drawing.Size(148, 22)
        Me.TsmiClose.Text = "关闭"
        '
        'TsmiCloseAll
        '
        Me.TsmiCloseAll.Name = "TsmiCloseAll"
        Me.TsmiCloseAll.Size = New System.Drawing.Size(148, 22)
        Me.TsmiCloseAll.Text = "关闭所有"
        '
        'TsmiSound
        '
        Me.TsmiSound.Name = "TsmiSound"
        Me.TsmiSound.Size = New System.Drawing.Size(148, 22)
        Me.TsmiSound.Text = "声音"
        '
        'TsmiRecord
        '
        Me.TsmiRecord.Name = "TsmiRecord"
        Me.TsmiRecord.Size = New System.Drawing.Size(148, 22)
        Me.TsmiRecord.Text = "开始录像"
        '
        'TsmiRecordSaveAs
        '
        Me.TsmiRecordSaveAs.Name = "TsmiRecordSaveAs"
        Me.TsmiRecordSaveAs.Size = New System.Drawing.Size(148, 22)
        Me.TsmiRecordSaveAs.Text = "录像另存为"
        '
        'TsmiPicture
        '
        Me.TsmiPicture.Name = "TsmiPicture"
        Me.TsmiPicture.Size = New System.Drawing.Size(148, 22)
        Me.TsmiPicture.Text = "抓图"
        '
        'TsmiTalk
        '
        Me.TsmiTalk.Name = "TsmiTalk"
        Me.TsmiTalk.Size = New System.Drawing.Size(148, 22)
        Me.TsmiTalk.Text = "对讲"
        '
        'TsmiOSDInfo
        '
        Me.TsmiOSDInfo.Name = "TsmiOSDInfo"
        Me.TsmiOSDInfo.Size = New System.Drawing.Size(148, 22)
        Me.TsmiOSDInfo.Text = "屏幕提示信息"
        '
        'TsmiFullScreen
        '
        Me.TsmiFullScreen.Name = "TsmiFullScreen"
        Me.TsmiFullScreen.Size = New System.Drawing.Size(148, 22)
        Me.TsmiFullScreen.Text = "全屏"
        '
        'TsmiRotate
        '
        Me.TsmiRotate.Name = "TsmiRotate"
        Me.TsmiRotate.Size = New System.Drawing.Size(148, 22)
        Me.TsmiRotate.Text = "旋转(+)"
        Me.TsmiRotate.Visible = False
        '
        'TmrMonitor
        '
        Me.TmrMonitor.Interval = 1000
        '
        'PicRecFlag
        '
        Me.PicRecFlag.BackColor = System.Drawing.Color.Transparent
        Me.PicRecFlag.Location = New System.Drawing.Point(0, 0)
        Me.PicRecFlag.Name = "PicRecFlag"
        Me.PicRecFlag.Size = New System.Drawing.Size(20, 20)
        Me.PicRecFlag.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicRecFlag.TabIndex = 1
        Me.PicRecFlag.TabStop = False
        '
        'TmrRecord
        '
        Me.TmrRecord.Interval = 1000
        '
        'PlRecFlag
        '
        Me.PlRecFlag.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlRecFlag.BackColor = System.Drawing.Color.Transparent
        Me.PlRecFlag.Controls.Add(Me.LblRecText)
        Me.PlRecFlag.Controls.Add(Me.PicRecFlag)
        Me.PlRecFlag.Location = New System.Drawing.Point(203, 3)
        Me.PlRecFlag.Name = "PlRecFlag"
        Me.PlRecFlag.Size = New System.Drawing.Size(50, 20)
        Me.PlRecFlag.TabIndex = 2
        '
        'LblRecText
        '
        Me.LblRecText.BackColor = System.Drawing.Color.Transparent
        Me.LblRecText.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblRecText.ForeColor = System.Drawing.Color.White
        Me.LblRecText.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblRecText.Location = New System.Drawing.Point(20, 0)
        Me.LblRecText.Name = "LblRecText"
        Me.LblRecText.Size = New System.Drawing.Size(30, 20)
        Me.LblRecText.TabIndex = 2
        Me.LblRecText.Text = "REC"
        Me.LblRecText.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PlButton
        '
        Me.PlButton.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlButton.BackColor = System.Drawing.Color.Transparent
        Me.PlButton.Controls.Add(Me.PlRecordSaveAs)
        Me.PlButton.Controls.Add(Me.PlOSDInfo)
        Me.PlButton.Controls.Add(Me.PlPicture)
        Me.PlButton.Controls.Add(Me.PlRecord)
        Me.PlButton.Controls.Add(Me.LblDelayText)
        Me.PlButton.Location = New System.Drawing.Point(3, 234)
        Me.PlButton.Name = "PlButton"
        Me.PlButton.Size = New System.Drawing.Size(250, 22)
        Me.PlButton.TabIndex = 3
        '
        'PlRecordSaveAs
        '
        Me.PlRecordSaveAs.Controls.Add(Me.LblRecordSaveAs)
        Me.PlRecordSaveAs.Dock = System.Windows.Forms.DockStyle.Right
        Me.PlRecordSaveAs.Location = New System.Drawing.Point(150, 0)
        Me.PlRecordSaveAs.Name = "PlRecordSaveAs"
        Me.PlRecordSaveAs.Size = New System.Drawing.Size(25, 22)
        Me.PlRecordSaveAs.TabIndex = 9
        '
        'LblRecordSaveAs
        '
        Me.LblRecordSaveAs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblRecordSaveAs.ImageKey = "rec_save_as"
        Me.LblRecordSaveAs.ImageList = Me.ILstMonitor
        Me.LblRecordSaveAs.Location = New System.Drawing.Point(0, 0)
        Me.LblRecordSaveAs.Name = "LblRecordSaveAs"
        Me.LblRecordSaveAs.Size = New System.Drawing.Size(20, 20)
        Me.LblRecordSaveAs.TabIndex = 5
        '
        'ILstMonitor
        '
        Me.ILstMonitor.ImageStream = CType(resources.GetObject("ILstMonitor.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILstMonitor.TransparentColor = System.Drawing.Color.Transparent
        Me.ILstMonitor.Images.SetKeyName(0, "picture")
        Me.ILstMonitor.Images.SetKeyName(1, "record")
        Me.ILstMonitor.Images.SetKeyName(2, "stop")
        Me.ILstMonitor.Images.SetKeyName(3, "osd")
        Me.ILstMonitor.Images.SetKeyName(4, "rec_save_as")
        '
        'PlOSDInfo
        '
        Me.PlOSDInfo.Controls.Add(Me.LblOSDInfo)
        Me.PlOSDInfo.Dock = System.Windows.Forms.DockStyle.Right
        Me.PlOSDInfo.Location = New System.Drawing.Point(175, 0)
        Me.PlOSDInfo.Name = "PlOSDInfo"
        Me.PlOSDInfo.Size = New System.Drawing.Size(25, 22)
        Me.PlOSDInfo.TabIndex = 8
        '
        'LblOSDInfo
        '
        Me.LblOSDInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblOSDInfo.ImageKey = "osd"
        Me.LblOSDInfo.ImageList = Me.ILstMonitor
        Me.LblOSDInfo.Location = New System.Drawing.Point(0, 0)
        Me.LblOSDInfo.Name = "LblOSDInfo"
        Me.LblOSDInfo.Size = New System.Drawing.Size(20, 20)
        Me.LblOSDInfo.TabIndex = 4
        '
        'PlPicture
        '
        Me.PlPicture.Controls.Add(Me.LblPicture)
        Me.PlPicture.Dock = System.Windows.Forms.DockStyle.Right
        Me.PlPicture.Location = New System.Drawing.Point(200, 0)
        Me.PlPicture.Name = "PlPicture"
        Me.PlPicture.Size = New System.Drawing.Size(25, 22)
        Me.PlPicture.TabIndex = 7
        '
        'LblPicture
        '
        Me.LblPicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblPicture.ImageKey = "picture"
        Me.LblPicture.ImageList = Me.ILstMonitor
        Me.LblPicture.Location = New System.Drawing.Point(0, 0)
        Me.LblPicture.Name = "LblPicture"
        Me.LblPicture.Size = New System.Drawing.Size(20, 20)
        Me.LblPicture.TabIndex = 0
        '
        'PlRecord
        '
        Me.PlRecord.Controls.Add(Me.LblRecord)
        Me.PlRecord.Dock = System.Windows.Forms.DockStyle.Right
        Me.PlRecord.Location = New System.Drawing.Point(225, 0)
        Me.PlRecord.Name = "PlRecord"
        Me.PlRecord.Size = New System.Drawing.Size(25, 22)
        Me.PlRecord.TabIndex = 6
        '
        'LblRecord
        '
        Me.LblRecord.ImageKey = "record"
        Me.LblRecord.ImageList = Me.ILstMonitor
        Me.LblRecord.Location = New System.Drawing.Point(0, 0)
        Me.LblRecord.Name = "LblRecord"
        Me.LblRecord.Size = New System.Drawing.Size(20, 20)
        Me.LblRecord.TabIndex = 1
        '
        'LblDelayText
        '
        Me.LblDelayText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblDelayText.AutoSize = True
        Me.LblDelayText.BackColor = System.Drawing.Color.Transparent
        Me.LblDelayText.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblDelayText.ForeColor = System.Drawing.Color.White
        Me.LblDelayText.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblDelayText.Location = New System.Drawing.Point(0, 4)
        Me.LblDelayText.Name = "LblDelayText"
        Me.LblDelayText.Size = New System.Drawing.Size(96, 12)
        Me.LblDelayText.TabIndex = 3
        Me.LblDelayText.Text = "Delay in 180s"
        Me.LblDelayText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PicMonitor
        '
        Me.PicMonitor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicMonitor.Location = New System.Drawing.Point(0, 0)
        Me.PicMonitor.Name = "PicMonitor"
        Me.PicMonitor.Size = New System.Drawing.Size(256, 256)
        Me.PicMonitor.TabIndex = 4
        Me.PicMonitor.TabStop = False
        '
        'TmrIsShowButton
        '
        Me.TmrIsShowButton.Interval = 200
        '
        'LblLeft
        '
        Me.LblLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblLeft.BackColor = System.Drawing.Color.Red
        Me.LblLeft.Location = New System.Drawing.Point(0, 0)
        Me.LblLeft.Name = "LblLeft"
        Me.LblLeft.Size = New System.Drawing.Size(2, 256)
        Me.LblLeft.TabIndex = 5
        Me.LblLeft.Visible = False
        '
        'LblRight
        '
        Me.LblRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblRight.BackColor = System.Drawing.Color.Red
        Me.LblRight.Location = New System.Drawing.Point(254, 0)
        Me.LblRight.Name = "LblRight"
        Me.LblRight.Size = New System.Drawing.Size(2, 256)
        Me.LblRight.TabIndex = 6
        Me.LblRight.Visible = False
        '
        'LblTop
        '
        Me.LblTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblTop.BackColor = System.Drawing.Color.Red
        Me.LblTop.Location = New System.Drawing.Point(0, 0)
        Me.LblTop.Name = "LblTop"
        Me.LblTop.Size = New System.Drawing.Size(256, 2)
        Me.LblTop.TabIndex = 7
        Me.LblTop.Visible = False
        '
        'LblBottom
        '
        Me.LblBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblBottom.BackColor = System.Drawing.Color.Red
        Me.LblBottom.Location = New System.Drawing.Point(0, 254)
        Me.LblBottom.Name = "LblBottom"
        Me.LblBottom.Size = New System.Drawing.Size(256, 2)
        Me.LblBottom.TabIndex = 8
        Me.LblBottom.Visible = False
        '
        'PicMonitor1
        '
        Me.PicMonitor1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicMonitor1.Location = New System.Drawing.Point(123, 99)
        Me.PicMonitor1.Name = "PicMonitor1"
        Me.PicMonitor1.Size = New System.Drawing.Size(125, 129)
        Me.PicMonitor1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor1.TabIndex = 9
        Me.PicMonitor1.TabStop = False
        Me.PicMonitor1.Visible = False
        '
        'TmrRealPlay
        '
        Me.TmrRealPlay.Interval = 33
        '
        'LblCountBackwards
        '
        Me.LblCountBackwards.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCountBackwards.Font = New System.Drawing.Font("Arial", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblCountBackwards.ForeColor = System.Drawing.Color.White
        Me.LblCountBackwards.Location = New System.Drawing.Point(50, 48)
        Me.LblCountBackwards.Name = "LblCountBackwards"
        Me.LblCountBackwards.Size = New System.Drawing.Size(155, 159)
        Me.LblCountBackwards.TabIndex = 10
        Me.LblCountBackwards.Text = "180"
        Me.LblCountBackwards.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LblCountBackwards.Visible = False
        '
        'PlOSDInfoButton
        '
        Me.PlOSDInfoButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlOSDInfoButton.Controls.Add(Me.BtnOSDInfoCancel)
        Me.PlOSDInfoButton.Controls.Add(Me.BtnOSDInfoOK)
        Me.PlOSDInfoButton.Location = New System.Drawing.Point(201, 227)
        Me.PlOSDInfoButton.Name = "PlOSDInfoButton"
        Me.PlOSDInfoButton.Size = New System.Drawing.Size(52, 27)
        Me.PlOSDInfoButton.TabIndex = 11
        '
        'BtnOSDInfoCancel
        '
        Me.BtnOSDInfoCancel.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnOSDInfoCancel.Location = New System.Drawing.Point(27, 2)
        Me.BtnOSDInfoCancel.Name = "BtnOSDInfoCancel"
        Me.BtnOSDInfoCancel.Size = New System.Drawing.Size(23, 23)
        Me.BtnOSDInfoCancel.TabIndex = 1
        Me.BtnOSDInfoCancel.Text = "✗"
        Me.BtnOSDInfoCancel.UseVisualStyleBackColor = True
        '
        'BtnOSDInfoOK
        '
        Me.BtnOSDInfoOK.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.BtnOSDInfoOK.Location = New System.Drawing.Point(2, 2)
        Me.BtnOSDInfoOK.Name = "BtnOSDInfoOK"
        Me.BtnOSDInfoOK.Size = New System.Drawing.Size(23, 23)
        Me.BtnOSDInfoOK.TabIndex = 0
        Me.BtnOSDInfoOK.Text = "✓"
        Me.BtnOSDInfoOK.UseVisualStyleBackColor = True
        '
        'PlRecSaveAsUI
        '
        Me.PlRecSaveAsUI.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PlRecSaveAsUI.Controls.Add(Me.BtnRecSaveAsCancel)
        Me.PlRecSaveAsUI.Controls.Add(Me.BtnRecSaveAsOK)
        Me.PlRecSaveAsUI.Controls.Add(Me.CTxtRecSaveAs)
        Me.PlRecSaveAsUI.Location = New System.Drawing.Point(3, 202)
        Me.PlRecSaveAsUI.Name = "PlRecSaveAsUI"
        Me.PlRecSaveAsUI.Size = New System.Drawing.Size(250, 54)
        Me.PlRecSaveAsUI.TabIndex = 12
        '
        'BtnRecSaveAsCancel
        '
        Me.BtnRecSaveAsCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRecSaveAsCancel.Location = New System.Drawing.Point(169, 27)
        Me.BtnRecSaveAsCancel.Name = "BtnRecSaveAsCancel"
        Me.BtnRecSaveAsCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnRecSaveAsCancel.TabIndex = 2
        Me.BtnRecSaveAsCancel.Text = "取消"
        Me.BtnRecSaveAsCancel.UseVisualStyleBackColor = True
        '
        'BtnRecSaveAsOK
        '
        Me.BtnRecSaveAsOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRecSaveAsOK.Location = New System.Drawing.Point(88, 27)
        Me.BtnRecSaveAsOK.Name = "BtnRecSaveAsOK"
        Me.BtnRecSaveAsOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnRecSaveAsOK.TabIndex = 1
        Me.BtnRecSaveAsOK.Text = "录像"
        Me.BtnRecSaveAsOK.UseVisualStyleBackColor = True
        '
        'CTxtRecSaveAs
        '
        Me.CTxtRecSaveAs.AcceptsReturn = False
        Me.CTxtRecSaveAs.AcceptsTab = False
        Me.CTxtRecSaveAs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CTxtRecSaveAs.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CTxtRecSaveAs.CaptionL = "录像名称"
        Me.CTxtRecSaveAs.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CTxtRecSaveAs.CaptionLBackColor = System.Drawing.Color.Gray
        Me.CTxtRecSaveAs.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecSaveAs.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecSaveAs.CaptionLWidth = 60
        Me.CTxtRecSaveAs.CaptionR = "CaptionR"
        Me.CTxtRecSaveAs.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CTxtRecSaveAs.CaptionRBackColor = System.Drawing.Color.Black
        Me.CTxtRecSaveAs.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CTxtRecSaveAs.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CTxtRecSaveAs.CaptionRWidth = 0
        Me.CTxtRecSaveAs.Decimals = 2
        Me.CTxtRecSaveAs.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecSaveAs.HighlightFocused = False
        Me.CTxtRecSaveAs.IsReadOnly = False
        Me.CTxtRecSaveAs.Location = New System.Drawing.Point(0, 0)
        Me.CTxtRecSaveAs.MaxLength = 32767
        Me.CTxtRecSaveAs.Multiline = False
        Me.CTxtRecSaveAs.Name = "CTxtRecSaveAs"
        Me.CTxtRecSaveAs.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.CTxtRecSaveAs.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.CTxtRecSaveAs.SelectionLength = 0
        Me.CTxtRecSaveAs.SelectionStart = 0
        Me.CTxtRecSaveAs.Size = New System.Drawing.Size(244, 21)
        Me.CTxtRecSaveAs.TabIndex = 0
        Me.CTxtRecSaveAs.Tag1 = Nothing
        Me.CTxtRecSaveAs.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.CTxtRecSaveAs.TextBackColor = System.Drawing.SystemColors.Window
        Me.CTxtRecSaveAs.TextFont = New System.Drawing.Font("宋体", 9.0!)
        Me.CTxtRecSaveAs.TextForeColor = System.Drawing.SystemColors.WindowText
        Me.CTxtRecSaveAs.Tooltip = ""
        Me.CTxtRecSaveAs.UseSystemPasswordChar = False
        '
        'CtlMonitor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ContextMenuStrip = Me.CmsMonitor
        Me.Controls.Add(Me.LblLeft)
        Me.Controls.Add(Me.LblBottom)
        Me.Controls.Add(Me.LblRight)
        Me.Controls.Add(Me.PlRecSaveAsUI)
        Me.Controls.Add(Me.LblCountBackwards)
        Me.Controls.Add(Me.PicMonitor1)
        Me.Controls.Add(Me.LblTop)
        Me.Controls.Add(Me.PlButton)
        Me.Controls.Add(Me.PlRecFlag)
        Me.Controls.Add(Me.PicMonitor)
        Me.Controls.Add(Me.PlOSDInfoButton)
        Me.Name = "CtlMonitor"
        Me.Size = New System.Drawing.Size(256, 256)
        Me.CmsMonitor.ResumeLayout(False)
        CType(Me.PicRecFlag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlRecFlag.ResumeLayout(False)
        Me.PlButton.ResumeLayout(False)
        Me.PlButton.PerformLayout()
        Me.PlRecordSaveAs.ResumeLayout(False)
        Me.PlOSDInfo.ResumeLayout(False)
        Me.PlPicture.ResumeLayout(False)
        Me.PlRecord.ResumeLayout(False)
        CType(Me.PicMonitor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicMonitor1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlOSDInfoButton.ResumeLayout(False)
        Me.PlRecSaveAsUI.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CmsMonitor As ContextMenuStrip
    Private WithEvents TsmiPicture As ToolStripMenuItem
    Private WithEvents TsmiSound As ToolStripMenuItem
    Private WithEvents TsmiTalk As ToolStripMenuItem
End Class
