<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TabMain = New System.Windows.Forms.TabControl()
        Me.TpMonitors = New System.Windows.Forms.TabPage()
        Me.CtlMonitors1 = New DORTELIN.CtlMonitors()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PlSplitMonitors = New System.Windows.Forms.Panel()
        Me.PicMonitor6 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor8 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor1 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor4 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor9 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor13 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor16 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor25 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor36 = New SysAppCtl.CtlPicButton()
        Me.PicMonitor64 = New SysAppCtl.CtlPicButton()
        Me.CDgvMain = New SysAppCtl.CtlDataGridViewEx()
        Me.colType = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colDate = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colDeviceName = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colChannelNo = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colUserName = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colRemarks = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.TpLocalPlayBack = New System.Windows.Forms.TabPage()
        Me.CtlLocalPlayBack1 = New DORTELIN.CtlLocalPlayBack()
        Me.CtlLocalPlayBackList1 = New DORTELIN.CtlLocalPlayBackList()
        Me.TpDeviceSearch = New System.Windows.Forms.TabPage()
        Me.CtlSADPList3 = New DORTELIN.CtlSADPList()
        Me.TpDeviceConfig = New System.Windows.Forms.TabPage()
        Me.CtlDeviceConfig1 = New DORTELIN.CtlDeviceConfig()
        Me.TpMonitorPoints = New System.Windows.Forms.TabPage()
        Me.ScMonitorPoints = New System.Windows.Forms.SplitContainer()
        Me.CtlSADPList1 = New DORTELIN.CtlSADPList()
        Me.CtlMonitorPoints1 = New DORTELIN.CtlMonitorPoints()
        Me.TpClientConfig = New System.Windows.Forms.TabPage()
        Me.CtlConfig1 = New DORTELIN.CtlConfig()
        Me.TpUserManager = New System.Windows.Forms.TabPage()
        Me.TabUserManager = New System.Windows.Forms.TabControl()
        Me.TpUserList = New System.Windows.Forms.TabPage()
        Me.CtlUsers1 = New DORTELIN.CtlUsers()
        Me.TpUserInfo = New System.Windows.Forms.TabPage()
        Me.PlButton = New System.Windows.Forms.Panel()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnConfirm = New System.Windows.Forms.Button()
        Me.CtlUserInfo1 = New DORTELIN.CtlUserInfo()
        Me.TpAbout = New System.Windows.Forms.TabPage()
        Me.CtlAbout1 = New DORTELIN.CtlAbout()
        Me.TpStoPlans = New System.Windows.Forms.TabPage()
        Me.CtlStoragePlan1 = New DORTELIN.CtlStoragePlan()
        Me.TpImageTool = New System.Windows.Forms.TabPage()
        Me.ImglstMonitors = New System.Windows.Forms.ImageList(Me.components)
        Me.SsMain = New System.Windows.Forms.StatusStrip()
        Me.TsslblMsg = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TmrMain = New System.Windows.Forms.Timer(Me.components)
        Me.CtlMenus1 = New DORTELIN.ctlMenus()
        Me.CtlImageTool1 = New DORTELIN.CtlImageTool()
        Me.TabMain.SuspendLayout()
        Me.TpMonitors.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PlSplitMonitors.SuspendLayout()
        CType(Me.CDgvMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TpLocalPlayBack.SuspendLayout()
        Me.TpDeviceSearch.SuspendLayout()
        Me.TpDeviceConfig.SuspendLayout()
        Me.TpMonitorPoints.SuspendLayout()
        CType(Me.ScMonitorPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ScMonitorPoints.Panel1.SuspendLayout()
        Me.ScMonitorPoints.Panel2.SuspendLayout()
        Me.ScMonitorPoints.SuspendLayout()
        Me.TpClientConfig.SuspendLayout()
        Me.TpUserManager.SuspendLayout()
        Me.TabUserManager.SuspendLayout()
        Me.TpUserList.SuspendLayout()
        Me.TpUserInfo.SuspendLayout()
        Me.PlButton.SuspendLayout()
        Me.TpAbout.SuspendLayout()
        Me.TpStoPlans.SuspendLayout()
        Me.TpImageTool.SuspendLayout()
        Me.SsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabMain
        '
        Me.TabMain.Controls.Add(Me.TpMonitors)
        Me.TabMain.Controls.Add(Me.TpLocalPlayBack)
        Me.TabMain.Controls.Add(Me.TpDeviceSearch)
        Me.TabMain.Controls.Add(Me.TpDeviceConfig)
        Me.TabMain.Controls.Add(Me.TpMonitorPoints)
        Me.TabMain.Controls.Add(Me.TpClientConfig)
        Me.TabMain.Controls.Add(Me.TpUserManager)
        Me.TabMain.Controls.Add(Me.TpAbout)
        Me.TabMain.Controls.Add(Me.TpStoPlans)
        Me.TabMain.Controls.Add(Me.TpImageTool)
        Me.TabMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabMain.Location = New System.Drawing.Point(180, 0)
        Me.TabMain.Name = "TabMain"
        Me.TabMain.SelectedIndex = 0
        Me.TabMain.Size = New System.Drawing.Size(828, 707)
        Me.TabMain.TabIndex = 4
        '
        'TpMonitors
        '
        Me.TpMonitors.Controls.Add(Me.CtlMonitors1)
        Me.TpMonitors.Controls.Add(Me.Panel1)
        Me.TpMonitors.Controls.Add(Me.CDgvMain)
        Me.TpMonitors.Location = New System.Drawing.Point(4, 22)
        Me.TpMonitors.Name = "TpMonitors"
        Me.TpMonitors.Padding = New System.Windows.Forms.Padding(3)
        Me.TpMonitors.Size = New System.Drawing.Size(820, 681)
        Me.TpMonitors.TabIndex = 0
        Me.TpMonitors.Text = "主预览"
        Me.TpMonitors.UseVisualStyleBackColor = True
        '
        'CtlMonitors1
        '
        Me.CtlMonitors1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlMonitors1.Location = New System.Drawing.Point(3, 3)
        Me.CtlMonitors1.MaxinumMonitorMode = False
        Me.CtlMonitors1.MonitorCount = 4
        Me.CtlMonitors1.Name = "CtlMonitors1"
        Me.CtlMonitors1.SelectedMonitorIndex = 0
        Me.CtlMonitors1.Size = New System.Drawing.Size(814, 537)
        Me.CtlMonitors1.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PlSplitMonitors)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 540)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(814, 36)
        Me.Panel1.TabIndex = 21
        '
        'PlSplitMonitors
        '
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor6)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor8)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor1)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor4)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor9)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor13)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor16)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor25)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor36)
        Me.PlSplitMonitors.Controls.Add(Me.PicMonitor64)
        Me.PlSplitMonitors.Location = New System.Drawing.Point(199, 0)
        Me.PlSplitMonitors.Name = "PlSplitMonitors"
        Me.PlSplitMonitors.Size = New System.Drawing.Size(447, 36)
        Me.PlSplitMonitors.TabIndex = 10
        '
        'PicMonitor6
        '
        Me.PicMonitor6.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor6.Caption = "PicButton"
        Me.PicMonitor6.Checked = False
        Me.PicMonitor6.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor6.CheckMode = False
        Me.PicMonitor6.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor6.HighLightImage = Nothing
        Me.PicMonitor6.Image = CType(resources.GetObject("PicMonitor6.Image"), System.Drawing.Image)
        Me.PicMonitor6.ImageForClicked = Nothing
        Me.PicMonitor6.Index = 0
        Me.PicMonitor6.IsShowCaption = False
        Me.PicMonitor6.IsShowClickedImage = False
        Me.PicMonitor6.Location = New System.Drawing.Point(112, 2)
        Me.PicMonitor6.Name = "PicMonitor6"
        Me.PicMonitor6.NormalImageSize = 28
        Me.PicMonitor6.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor6.TabIndex = 11
        Me.PicMonitor6.TabStop = False
        Me.PicMonitor6.ToolTip = Nothing
        '
        'PicMonitor8
        '
        Me.PicMonitor8.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor8.Caption = "PicButton"
        Me.PicMonitor8.Checked = False
        Me.PicMonitor8.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor8.CheckMode = False
        Me.PicMonitor8.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor8.HighLightImage = Nothing
        Me.PicMonitor8.Image = CType(resources.GetObject("PicMonitor8.Image"), System.Drawing.Image)
        Me.PicMonitor8.ImageForClicked = Nothing
        Me.PicMonitor8.Index = 0
        Me.PicMonitor8.IsShowCaption = False
        Me.PicMonitor8.IsShowClickedImage = False
        Me.PicMonitor8.Location = New System.Drawing.Point(150, 2)
        Me.PicMonitor8.Name = "PicMonitor8"
        Me.PicMonitor8.NormalImageSize = 28
        Me.PicMonitor8.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor8.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor8.TabIndex = 12
        Me.PicMonitor8.TabStop = False
        Me.PicMonitor8.ToolTip = Nothing
        '
        'PicMonitor1
        '
        Me.PicMonitor1.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor1.Caption = "PicButton"
        Me.PicMonitor1.Checked = False
        Me.PicMonitor1.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor1.CheckMode = False
        Me.PicMonitor1.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor1.HighLightImage = Nothing
        Me.PicMonitor1.Image = CType(resources.GetObject("PicMonitor1.Image"), System.Drawing.Image)
        Me.PicMonitor1.ImageForClicked = Nothing
        Me.PicMonitor1.Index = 0
        Me.PicMonitor1.IsShowCaption = False
        Me.PicMonitor1.IsShowClickedImage = False
        Me.PicMonitor1.Location = New System.Drawing.Point(36, 2)
        Me.PicMonitor1.Name = "PicMonitor1"
        Me.PicMonitor1.NormalImageSize = 28
        Me.PicMonitor1.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor1.TabIndex = 10
        Me.PicMonitor1.TabStop = False
        Me.PicMonitor1.ToolTip = Nothing
        '
        'PicMonitor4
        '
        Me.PicMonitor4.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor4.Caption = "PicButton"
        Me.PicMonitor4.Checked = False
        Me.PicMonitor4.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor4.CheckMode = False
        Me.PicMonitor4.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor4.HighLightImage = Nothing
        Me.PicMonitor4.Image = CType(resources.GetObject("PicMonitor4.Image"), System.Drawing.Image)
        Me.PicMonitor4.ImageForClicked = Nothing
        Me.PicMonitor4.Index = 0
        Me.PicMonitor4.IsShowCaption = False
        Me.PicMonitor4.IsShowClickedImage = False
        Me.PicMonitor4.Location = New System.Drawing.Point(74, 2)
        Me.PicMonitor4.Name = "PicMonitor4"
        Me.PicMonitor4.NormalImageSize = 28
        Me.PicMonitor4.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor4.TabIndex = 13
        Me.PicMonitor4.TabStop = False
        Me.PicMonitor4.ToolTip = Nothing
        '
        'PicMonitor9
        '
        Me.PicMonitor9.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor9.Caption = "PicButton"
        Me.PicMonitor9.Checked = False
        Me.PicMonitor9.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor9.CheckMode = False
        Me.PicMonitor9.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor9.HighLightImage = Nothing
        Me.PicMonitor9.Image = CType(resources.GetObject("PicMonitor9.Image"), System.Drawing.Image)
        Me.PicMonitor9.ImageForClicked = Nothing
        Me.PicMonitor9.Index = 0
        Me.PicMonitor9.IsShowCaption = False
        Me.PicMonitor9.IsShowClickedImage = False
        Me.PicMonitor9.Location = New System.Drawing.Point(188, 2)
        Me.PicMonitor9.Name = "PicMonitor9"
        Me.PicMonitor9.NormalImageSize = 28
        Me.PicMonitor9.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor9.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor9.TabIndex = 14
        Me.PicMonitor9.TabStop = False
        Me.PicMonitor9.ToolTip = Nothing
        '
        'PicMonitor13
        '
        Me.PicMonitor13.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor13.Caption = "PicButton"
        Me.PicMonitor13.Checked = False
        Me.PicMonitor13.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor13.CheckMode = False
        Me.PicMonitor13.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor13.HighLightImage = Nothing
        Me.PicMonitor13.Image = CType(resources.GetObject("PicMonitor13.Image"), System.Drawing.Image)
        Me.PicMonitor13.ImageForClicked = Nothing
        Me.PicMonitor13.Index = 0
        Me.PicMonitor13.IsShowCaption = False
        Me.PicMonitor13.IsShowClickedImage = False
        Me.PicMonitor13.Location = New System.Drawing.Point(226, 2)
        Me.PicMonitor13.Name = "PicMonitor13"
        Me.PicMonitor13.NormalImageSize = 28
        Me.PicMonitor13.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor13.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor13.TabIndex = 15
        Me.PicMonitor13.TabStop = False
        Me.PicMonitor13.ToolTip = Nothing
        '
        'PicMonitor16
        '
        Me.PicMonitor16.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor16.Caption = "PicButton"
        Me.PicMonitor16.Checked = False
        Me.PicMonitor16.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor16.CheckMode = False
        Me.PicMonitor16.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor16.HighLightImage = Nothing
        Me.PicMonitor16.Image = CType(resources.GetObject("PicMonitor16.Image"), System.Drawing.Image)
        Me.PicMonitor16.ImageForClicked = Nothing
        Me.PicMonitor16.Index = 0
        Me.PicMonitor16.IsShowCaption = False
        Me.PicMonitor16.IsShowClickedImage = False
        Me.PicMonitor16.Location = New System.Drawing.Point(264, 2)
        Me.PicMonitor16.Name = "PicMonitor16"
        Me.PicMonitor16.NormalImageSize = 28
        Me.PicMonitor16.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor16.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor16.TabIndex = 16
        Me.PicMonitor16.TabStop = False
        Me.PicMonitor16.ToolTip = Nothing
        '
        'PicMonitor25
        '
        Me.PicMonitor25.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor25.Caption = "PicButton"
        Me.PicMonitor25.Checked = False
        Me.PicMonitor25.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor25.CheckMode = False
        Me.PicMonitor25.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor25.HighLightImage = Nothing
        Me.PicMonitor25.Image = CType(resources.GetObject("PicMonitor25.Image"), System.Drawing.Image)
        Me.PicMonitor25.ImageForClicked = Nothing
        Me.PicMonitor25.Index = 0
        Me.PicMonitor25.IsShowCaption = False
        Me.PicMonitor25.IsShowClickedImage = False
        Me.PicMonitor25.Location = New System.Drawing.Point(302, 2)
        Me.PicMonitor25.Name = "PicMonitor25"
        Me.PicMonitor25.NormalImageSize = 28
        Me.PicMonitor25.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor25.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor25.TabIndex = 17
        Me.PicMonitor25.TabStop = False
        Me.PicMonitor25.ToolTip = Nothing
        '
        'PicMonitor36
        '
        Me.PicMonitor36.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor36.Caption = "PicButton"
        Me.PicMonitor36.Checked = False
        Me.PicMonitor36.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor36.CheckMode = False
        Me.PicMonitor36.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor36.HighLightImage = Nothing
        Me.PicMonitor36.Image = CType(resources.GetObject("PicMonitor36.Image"), System.Drawing.Image)
        Me.PicMonitor36.ImageForClicked = Nothing
        Me.PicMonitor36.Index = 0
        Me.PicMonitor36.IsShowCaption = False
        Me.PicMonitor36.IsShowClickedImage = False
        Me.PicMonitor36.Location = New System.Drawing.Point(340, 2)
        Me.PicMonitor36.Name = "PicMonitor36"
        Me.PicMonitor36.NormalImageSize = 28
        Me.PicMonitor36.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor36.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor36.TabIndex = 18
        Me.PicMonitor36.TabStop = False
        Me.PicMonitor36.ToolTip = Nothing
        '
        'PicMonitor64
        '
        Me.PicMonitor64.BackColor = System.Drawing.Color.Transparent
        Me.PicMonitor64.Caption = "PicButton"
        Me.PicMonitor64.Checked = False
        Me.PicMonitor64.CheckedBackColor = System.Drawing.Color.Empty
        Me.PicMonitor64.CheckMode = False
        Me.PicMonitor64.HighLightBackColor = System.Drawing.Color.Transparent
        Me.PicMonitor64.HighLightImage = Nothing
        Me.PicMonitor64.Image = CType(resources.GetObject("PicMonitor64.Image"), System.Drawing.Image)
        Me.PicMonitor64.ImageForClicked = Nothing
        Me.PicMonitor64.Index = 0
        Me.PicMonitor64.IsShowCaption = False
        Me.PicMonitor64.IsShowClickedImage = False
        Me.PicMonitor64.Location = New System.Drawing.Point(378, 2)
        Me.PicMonitor64.Name = "PicMonitor64"
        Me.PicMonitor64.NormalImageSize = 28
        Me.PicMonitor64.Size = New System.Drawing.Size(32, 32)
        Me.PicMonitor64.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicMonitor64.TabIndex = 19
        Me.PicMonitor64.TabStop = False
        Me.PicMonitor64.ToolTip = Nothing
        '
        'CDgvMain
        '
        Me.CDgvMain.AllowContinueInput = False
        Me.CDgvMain.AllowDisplayInput = False
        Me.CDgvMain.AllowEdit = False
        Me.CDgvMain.AllowUserToAddRows = False
        Me.CDgvMain.AllowUserToDeleteRows = False
        Me.CDgvMain.AllowUserToEditRows = False
        Me.CDgvMain.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CDgvMain.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.CDgvMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CDgvMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colType, Me.colDate, Me.colDeviceName, Me.colChannelNo, Me.colUserName, Me.colRemarks})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CDgvMain.DefaultCellStyle = DataGridViewCellStyle2
        Me.CDgvMain.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CDgvMain.Location = New System.Drawing.Point(3, 576)
        Me.CDgvMain.Name = "CDgvMain"
        Me.CDgvMain.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.CDgvMain.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.CDgvMain.RowHeadersVisible = False
        Me.CDgvMain.RowTemplate.Height = 23
        Me.CDgvMain.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CDgvMain.Size = New System.Drawing.Size(814, 102)
        Me.CDgvMain.TabIndex = 1
        '
        'colType
        '
        Me.colType.AllowDisplayInput = False
        Me.colType.AllowEdit = False
        Me.colType.DataTable = Nothing
        Me.colType.Decimals = 0
        Me.colType.HeaderText = "类型"
        Me.colType.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.Normal
        Me.colType.IsSerialNumber = False
        Me.colType.Name = "colType"
        Me.colType.ReadOnly = True
        Me.colType.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colType.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Normal
        '
        'colDate
        '
        Me.colDate.AllowDisplayInput = False
        Me.colDate.AllowEdit = False
        Me.colDate.DataTable = Nothing
        Me.colDate.Decimals = 0
        Me.colDate.HeaderText = "日期"
        Me.colDate.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.Normal
        Me.colDate.IsSerialNumber = False
        Me.colDate.Name = "colDate"
        Me.colDate.ReadOnly = True
        Me.colDate.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colDate.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Normal
        Me.colDate.Width = 150
        '
        'colDeviceName
        '
        Me.colDeviceName.AllowDisplayInput = False
        Me.colDeviceName.AllowEdit = False
        Me.colDeviceName.DataTable = Nothing
        Me.colDeviceName.Decimals = 0
        Me.colDeviceName.HeaderText = "设备"
        Me.colDeviceName.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.Normal
        Me.colDeviceName.IsSerialNumber = False
        Me.colDeviceName.Name = "colDeviceName"
        Me.colDeviceName.ReadOnly = True
        Me.colDeviceName.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colDeviceName.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Normal
        '
        'colChannelNo
        '
        Me.colChannelNo.AllowDisplayInput = False
        Me.colChannelNo.AllowEdit = False
        Me.colChannelNo.DataTable = Nothing
        Me.colChannelNo.Decimals = 0
        Me.colChannelNo.HeaderText = "通道"
        Me.colChannelNo.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.Normal
        Me.colChannelNo.IsSerialNumber = False
        Me.colChannelNo.Name = "colChannelNo"
        Me.colChannelNo.ReadOnly = True
        Me.colChannelNo.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colChannelNo.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Normal
        Me.colChannelNo.Width = 50
        '
        'colUserName
        '
        Me.colUserName.AllowDisplayInput = False
        Me.colUserName.AllowEdit = False
        Me.colUserName.DataTable = Nothing
        Me.colUserName.Decimals = 0
        Me.colUserName.HeaderText = "用户"
        Me.colUserName.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.Normal
        Me.colUserName.IsSerialNumber = False
        Me.colUserName.Name = "colUserName"
        Me.colUserName.ReadOnly = True
        Me.colUserName.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colUserName.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Normal
        Me.colUserName.Width = 120
        '
        'colRemarks
        '
        Me.colRemarks.AllowDisplayInput = False
        Me.colRemarks.AllowEdit = False
        Me.colRemarks.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colRemarks.DataTable = Nothing
        Me.colRemarks.Decimals = 0
        Me.colRemarks.HeaderText = "描述"
        Me.colRemarks.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.Normal
        Me.colRemarks.IsSerialNumber = False
        Me.colRemarks.Name = "colRemarks"
        Me.colRemarks.ReadOnly = True
        Me.colRemarks.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colRemarks.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.Normal
        '
        'TpLocalPlayBack
        '
        Me.TpLocalPlayBack.Controls.Add(Me.CtlLocalPlayBack1)
        Me.TpLocalPlayBack.Controls.Add(Me.CtlLocalPlayBackList1)
        Me.TpLocalPlayBack.Location = New System.Drawing.Point(4, 22)
        Me.TpLocalPlayBack.Name = "TpLocalPlayBack"
        Me.TpLocalPlayBack.Padding = New System.Windows.Forms.Padding(3)
        Me.TpLocalPlayBack.Size = New System.Drawing.Size(820, 681)
        Me.TpLocalPlayBack.TabIndex = 1
        Me.TpLocalPlayBack.Text = "本地回放"
        Me.TpLocalPlayBack.UseVisualStyleBackColor = True
        '
        'CtlLocalPlayBack1
        '
        Me.CtlLocalPlayBack1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlLocalPlayBack1.Location = New System.Drawing.Point(3, 3)
        Me.CtlLocalPlayBack1.Name = "CtlLocalPlayBack1"
        Me.CtlLocalPlayBack1.Size = New System.Drawing.Size(814, 574)
        Me.CtlLocalPlayBack1.TabIndex = 2
        '
        'CtlLocalPlayBackList1
        '
        Me.CtlLocalPlayBackList1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CtlLocalPlayBackList1.Location = New System.Drawing.Point(3, 577)
        Me.CtlLocalPlayBackList1.Name = "CtlLocalPlayBackList1"
        Me.CtlLocalPlayBackList1.Size = New System.Drawing.Size(814, 101)
        Me.CtlLocalPlayBackList1.TabIndex = 3
        '
        'TpDeviceSearch
        '
        Me.TpDeviceSearch.Controls.Add(Me.CtlSADPList3)
        Me.TpDeviceSearch.Location = New System.Drawing.Point(4, 22)
        Me.TpDeviceSearch.Name = "TpDeviceSearch"
        Me.TpDeviceSearch.Size = New System.Drawing.Size(820, 681)
        Me.TpDeviceSearch.TabIndex = 2
        Me.TpDeviceSearch.Text = "设备搜索"
        Me.TpDeviceSearch.UseVisualStyleBackColor = True
        '
        'CtlSADPList3
        '
        Me.CtlSADPList3.AutoScroll = True
        Me.CtlSADPList3.AutoScrollMinSize = New System.Drawing.Size(645, 350)
        Me.CtlSADPList3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlSADPList3.Location = New System.Drawing.Point(0, 0)
        Me.CtlSADPList3.MinimumSize = New System.Drawing.Size(645, 450)
        Me.CtlSADPList3.Name = "CtlSADPList3"
        Me.CtlSADPList3.Size = New System.Drawing.Size(820, 681)
        Me.CtlSADPList3.TabIndex = 3
        '
        'TpDeviceConfig
        '
        Me.TpDeviceConfig.Controls.Add(Me.CtlDeviceConfig1)
        Me.TpDeviceConfig.Location = New System.Drawing.Point(4, 22)
        Me.TpDeviceConfig.Name = "TpDeviceConfig"
        Me.TpDeviceConfig.Size = New System.Drawing.Size(820, 681)
        Me.TpDeviceConfig.TabIndex = 3
        Me.TpDeviceConfig.Text = "设备配置"
        Me.TpDeviceConfig.UseVisualStyleBackColor = True
        '
        'CtlDeviceConfig1
        '
        Me.CtlDeviceConfig1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlDeviceConfig1.Location = New System.Drawing.Point(0, 0)
        Me.CtlDeviceConfig1.LoginID = -1
        Me.CtlDeviceConfig1.Name = "CtlDeviceConfig1"
        Me.CtlDeviceConfig1.Size = New System.Drawing.Size(820, 681)
        Me.CtlDeviceConfig1.TabIndex = 0
        '
        'TpMonitorPoints
        '
        Me.TpMonitorPoints.Controls.Add(Me.ScMonitorPoints)
        Me.TpMonitorPoints.Location = New System.Drawing.Point(4, 22)
        Me.TpMonitorPoints.Name = "TpMonitorPoints"
        Me.TpMonitorPoints.Size = New System.Drawing.Size(820, 681)
        Me.TpMonitorPoints.TabIndex = 4
        Me.TpMonitorPoints.Text = "监控点管理"
        Me.TpMonitorPoints.UseVisualStyleBackColor = True
        '
        'ScMonitorPoints
        '
        Me.ScMonitorPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScMonitorPoints.Location = New System.Drawing.Point(0, 0)
        Me.ScMonitorPoints.Name = "ScMonitorPoints"
        Me.ScMonitorPoints.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ScMonitorPoints.Panel1
        '
        Me.ScMonitorPoints.Panel1.AutoScroll = True
        Me.ScMonitorPoints.Panel1.AutoScrollMinSize = New System.Drawing.Size(0, 350)
        Me.ScMonitorPoints.Panel1.Controls.Add(Me.CtlSADPList1)
        '
        'ScMonitorPoints.Panel2
        '
        Me.ScMonitorPoints.Panel2.Controls.Add(Me.CtlMonitorPoints1)
        Me.ScMonitorPoints.Panel2MinSize = 215
        Me.ScMonitorPoints.Size = New System.Drawing.Size(820, 681)
        Me.ScMonitorPoints.SplitterDistance = 386
        Me.ScMonitorPoints.TabIndex = 2
        '
        'CtlSADPList1
        '
        Me.CtlSADPList1.AutoScroll = True
        Me.CtlSADPList1.AutoScrollMinSize = New System.Drawing.Size(645, 350)
        Me.CtlSADPList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlSADPList1.Location = New System.Drawing.Point(0, 0)
        Me.CtlSADPList1.MinimumSize = New System.Drawing.Size(645, 350)
        Me.CtlSADPList1.Name = "CtlSADPList1"
        Me.CtlSADPList1.Size = New System.Drawing.Size(820, 386)
        Me.CtlSADPList1.TabIndex = 1
        '
        'CtlMonitorPoints1
        '
        Me.CtlMonitorPoints1.AutoScroll = True
        Me.CtlMonitorPoints1.AutoScrollMinSize = New System.Drawing.Size(0, 215)
        Me.CtlMonitorPoints1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlMonitorPoints1.Location = New System.Drawing.Point(0, 0)
        Me.CtlMonitorPoints1.MinimumSize = New System.Drawing.Size(0, 215)
        Me.CtlMonitorPoints1.Name = "CtlMonitorPoints1"
        Me.CtlMonitorPoints1.SelectedDevice = Nothing
        Me.CtlMonitorPoints1.SelectedMonitorDevice = Nothing
        Me.CtlMonitorPoints1.SelectedMonitorPlayHandle = 0
        Me.CtlMonitorPoints1.ShowMenu = True
        Me.CtlMonitorPoints1.ShowRootNode = True
        Me.CtlMonitorPoints1.ShowVideoStream = False
        Me.CtlMonitorPoints1.Size = New System.Drawing.Size(820, 291)
        Me.CtlMonitorPoints1.TabIndex = 0
        '
        'TpClientConfig
        '
        Me.TpClientConfig.Controls.Add(Me.CtlConfig1)
        Me.TpClientConfig.Location = New System.Drawing.Point(4, 22)
        Me.TpClientConfig.Name = "TpClientConfig"
        Me.TpClientConfig.Size = New System.Drawing.Size(820, 681)
        Me.TpClientConfig.TabIndex = 5
        Me.TpClientConfig.Text = "客户端配置"
        Me.TpClientConfig.UseVisualStyleBackColor = True
        '
        'CtlConfig1
        '
        Me.CtlConfig1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlConfig1.Location = New System.Drawing.Point(3, 3)
        Me.CtlConfig1.Name = "CtlConfig1"
        Me.CtlConfig1.Size = New System.Drawing.Size(794, 675)
        Me.CtlConfig1.TabIndex = 0
        '
        'TpUserManager
        '
        Me.TpUserManager.Controls.Add(Me.TabUserManager)
        Me.TpUserManager.Location = New System.Drawing.Point(4, 22)
        Me.TpUserManager.Name = "TpUserManager"
        Me.TpUserManager.Size = New System.Drawing.Size(820, 681)
        Me.TpUserManager.TabIndex = 7
        Me.TpUserManager.Text = "用户管理"
        Me.TpUserManager.UseVisualStyleBackColor = True
        '
        'TabUserManager
        '
        Me.TabUserManager.Controls.Add(Me.TpUserList)
        Me.TabUserManager.Controls.Add(Me.TpUserInfo)
        Me.TabUserManager.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabUserManager.Location = New System.Drawing.Point(0, 0)
        Me.TabUserManager.Name = "TabUserManager"
        Me.TabUserManager.SelectedIndex = 0
        Me.TabUserManager.Size = New System.Drawing.Size(820, 681)
        Me.TabUserManager.TabIndex = 1
        '
        'TpUserList
        '
        Me.TpUserList.Controls.Add(Me.CtlUsers1)
        Me.TpUserList.Location = New System.Drawing.Point(4, 22)
        Me.TpUserList.Name = "TpUserList"
        Me.TpUserList.Padding = New System.Windows.Forms.Padding(3)
        Me.TpUserList.Size = New System.Drawing.Size(812, 655)
        Me.TpUserList.TabIndex = 0
        Me.TpUserList.Text = "用户列表"
        Me.TpUserList.UseVisualStyleBackColor = True
        '
        'CtlUsers1
        '
        Me.CtlUsers1.CurrentSelectedUserID = -1
        Me.CtlUsers1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlUsers1.Location = New System.Drawing.Point(3, 3)
        Me.CtlUsers1.Name = "CtlUsers1"
        Me.CtlUsers1.Size = New System.Drawing.Size(806, 649)
        Me.CtlUsers1.TabIndex = 0
        '
        'TpUserInfo
        '
        Me.TpUserInfo.Controls.Add(Me.PlButton)
        Me.TpUserInfo.Controls.Add(Me.CtlUserInfo1)
        Me.TpUserInfo.Location = New System.Drawing.Point(4, 22)
        Me.TpUserInfo.Name = "TpUserInfo"
        Me.TpUserInfo.Padding = New System.Windows.Forms.Padding(3)
        Me.TpUserInfo.Size = New System.Drawing.Size(812, 655)
        Me.TpUserInfo.TabIndex = 1
        Me.TpUserInfo.Text = "用户信息"
        Me.TpUserInfo.UseVisualStyleBackColor = True
        '
        'PlButton
        '
        Me.PlButton.Controls.Add(Me.BtnCancel)
        Me.PlButton.Controls.Add(Me.BtnConfirm)
        Me.PlButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PlButton.Location = New System.Drawing.Point(3, 627)
        Me.PlButton.Name = "PlButton"
        Me.PlButton.Size = New System.Drawing.Size(806, 25)
        Me.PlButton.TabIndex = 10
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.Location = New System.Drawing.Point(728, 1)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "取消"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnConfirm
        '
        Me.BtnConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnConfirm.Location = New System.Drawing.Point(647, 1)
        Me.BtnConfirm.Name = "BtnConfirm"
        Me.BtnConfirm.Size = New System.Drawing.Size(75, 23)
        Me.BtnConfirm.TabIndex = 0
        Me.BtnConfirm.Text = "确定"
        Me.BtnConfirm.UseVisualStyleBackColor = True
        '
        'CtlUserInfo1
        '
        Me.CtlUserInfo1.Answer = ""
        Me.CtlUserInfo1.AutoLogin = False
        Me.CtlUserInfo1.AutoSize = True
        Me.CtlUserInfo1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlUserInfo1.Location = New System.Drawing.Point(3, 3)
        Me.CtlUserInfo1.Name = "CtlUserInfo1"
        Me.CtlUserInfo1.Password = ""
        Me.CtlUserInfo1.Password1 = ""
        Me.CtlUserInfo1.Question = ""
        Me.CtlUserInfo1.RememberPwd = False
        Me.CtlUserInfo1.Size = New System.Drawing.Size(806, 649)
        Me.CtlUserInfo1.TabIndex = 0
        Me.CtlUserInfo1.UserInfo = Nothing
        Me.CtlUserInfo1.UserInfoDisplayMode = DORTELIN.CtlUserInfo.UserInfoDisplayModeEnum.Normal
        Me.CtlUserInfo1.Username = ""
        '
        'TpAbout
        '
        Me.TpAbout.Controls.Add(Me.CtlAbout1)
        Me.TpAbout.Location = New System.Drawing.Point(4, 22)
        Me.TpAbout.Name = "TpAbout"
        Me.TpAbout.Size = New System.Drawing.Size(820, 681)
        Me.TpAbout.TabIndex = 8
        Me.TpAbout.Text = "帮助"
        Me.TpAbout.UseVisualStyleBackColor = True
        '
        'CtlAbout1
        '
        Me.CtlAbout1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlAbout1.Location = New System.Drawing.Point(0, 0)
        Me.CtlAbout1.Name = "CtlAbout1"
        Me.CtlAbout1.Size = New System.Drawing.Size(820, 681)
        Me.CtlAbout1.TabIndex = 0
        '
        'TpStoPlans
        '
        Me.TpStoPlans.Controls.Add(Me.CtlStoragePlan1)
        Me.TpStoPlans.Location = New System.Drawing.Point(4, 22)
        Me.TpStoPlans.Name = "TpStoPlans"
        Me.TpStoPlans.Size = New System.Drawing.Size(820, 681)
        Me.TpStoPlans.TabIndex = 9
        Me.TpStoPlans.Text = "存储计划"
        Me.TpStoPlans.UseVisualStyleBackColor = True
        '
        'CtlStoragePlan1
        '
        Me.CtlStoragePlan1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlStoragePlan1.Location = New System.Drawing.Point(0, 0)
        Me.CtlStoragePlan1.Name = "CtlStoragePlan1"
        Me.CtlStoragePlan1.Size = New System.Drawing.Size(820, 681)
        Me.CtlStoragePlan1.TabIndex = 0
        '
        'TpImageTool
        '
        Me.TpImageTool.Controls.Add(Me.CtlImageTool1)
        Me.TpImageTool.Location = New System.Drawing.Point(4, 22)
        Me.TpImageTool.Name = "TpImageTool"
        Me.TpImageTool.Size = New System.Drawing.Size(820, 681)
        Me.TpImageTool.TabIndex = 10
        Me.TpImageTool.Text = "图像工具"
        Me.TpImageTool.UseVisualStyleBackColor = True
        '
        'ImglstMonitors
        '
        Me.ImglstMonitors.ImageStream = CType(resources.GetObject("ImglstMonitors.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImglstMonitors.TransparentColor = System.Drawing.Color.Transparent
        Me.ImglstMonitors.Images.SetKeyName(0, "m1")
        Me.ImglstMonitors.Images.SetKeyName(1, "m4")
        Me.ImglstMonitors.Images.SetKeyName(2, "m6")
        Me.ImglstMonitors.Images.SetKeyName(3, "m8")
        Me.ImglstMonitors.Images.SetKeyName(4, "m9")
        Me.ImglstMonitors.Images.SetKeyName(5, "m13")
        Me.ImglstMonitors.Images.SetKeyName(6, "m16")
        Me.ImglstMonitors.Images.SetKeyName(7, "m25")
        Me.ImglstMonitors.Images.SetKeyName(8, "m36")
        Me.ImglstMonitors.Images.SetKeyName(9, "m64")
        '
        'SsMain
        '
        Me.SsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsslblMsg})
        Me.SsMain.Location = New System.Drawing.Point(0, 707)
        Me.SsMain.Name = "SsMain"
        Me.SsMain.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SsMain.Size = New System.Drawing.Size(1008, 22)
        Me.SsMain.TabIndex = 2
        Me.SsMain.Text = "StatusStrip1"
        '
        'TsslblMsg
        '
        Me.TsslblMsg.Name = "TsslblMsg"
        Me.TsslblMsg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TsslblMsg.Size = New System.Drawing.Size(56, 17)
        Me.TsslblMsg.Text = "信息提醒"
        Me.TsslblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TmrMain
        '
        Me.TmrMain.Enabled = True
        Me.TmrMain.Interval = 1000
        '
        'CtlMenus1
        '
        Me.CtlMenus1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CtlMenus1.Location = New System.Drawing.Point(0, 0)
        Me.CtlMenus1.Name = "CtlMenus1"
        Me.CtlMenus1.SelectedDevice = Nothing
        Me.CtlMenus1.SelectedMonitorDevice = Nothing
        Me.CtlMenus1.SelectedMonitorPlayHandle = 0
        Me.CtlMenus1.Size = New System.Drawing.Size(180, 707)
        Me.CtlMenus1.TabIndex = 0
        '
        'CtlImageTool1
        '
        Me.CtlImageTool1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlImageTool1.Location = New System.Drawing.Point(0, 0)
        Me.CtlImageTool1.Name = "CtlImageTool1"
        Me.CtlImageTool1.Size = New System.Drawing.Size(820, 681)
        Me.CtlImageTool1.TabIndex = 0
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 729)
        Me.Controls.Add(Me.TabMain)
        Me.Controls.Add(Me.CtlMenus1)
        Me.Controls.Add(Me.SsMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "FrmMain"
        Me.Text = "示例光电"
        Me.TabMain.ResumeLayout(False)
        Me.TpMonitors.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.PlSplitMonitors.ResumeLayout(False)
        CType(Me.CDgvMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TpLocalPlayBack.ResumeLayout(False)
        Me.TpDeviceSearch.ResumeLayout(False)
        Me.TpDeviceConfig.ResumeLayout(False)
        Me.TpMonitorPoints.ResumeLayout(False)
        Me.ScMonitorPoints.Panel1.ResumeLayout(False)
        Me.ScMonitorPoints.Panel2.ResumeLayout(False)
        CType(Me.ScMonitorPoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ScMonitorPoints.ResumeLayout(False)
        Me.TpClientConfig.ResumeLayout(False)
        Me.TpUserManager.ResumeLayout(False)
        Me.TabUserManager.ResumeLayout(False)
        Me.TpUserList.ResumeLayout(False)
        Me.TpUserInfo.ResumeLayout(False)
        Me.TpUserInfo.PerformLayout()
        Me.PlButton.ResumeLayout(False)
        Me.TpAbout.ResumeLayout(False)
        Me.TpStoPlans.ResumeLayout(False)
        Me.TpImageTool.ResumeLayout(False)
        Me.SsMain.ResumeLayout(False)
        Me.SsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CtlMenus1 As DORTELIN.ctlMenus
    Friend WithEvents CtlMonitors1 As DORTELIN.CtlMonitors
    Friend WithEvents CDgvMain As SysAppCtl.CtlDataGridViewEx
    Friend WithEvents colType As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colDate As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colDeviceName As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colChannelNo As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colUserName As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colRemarks As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents CtlSADPList3 As CtlSADPList
    Friend WithEvents TabMain As System.Windows.Forms.TabControl
    Friend WithEvents TpMonitors As System.Windows.Forms.TabPage
    Friend WithEvents TpLocalPlayBack As System.Windows.Forms.TabPage
    Friend WithEvents TpDeviceSearch As System.Windows.Forms.TabPage
    Friend WithEvents TpMonitorPoints As System.Windows.Forms.TabPage
    Friend WithEvents CtlMonitorPoints1 As CtlMonitorPoints
    Friend WithEvents TpClientConfig As System.Windows.Forms.TabPage
    Friend WithEvents CtlConfig1 As CtlConfig
    Friend WithEvents SsMain As System.Windows.Forms.StatusStrip
    Friend WithEvents TsslblMsg As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CtlSADPList1 As CtlSADPList
    Friend WithEvents ScMonitorPoints As System.Windows.Forms.SplitContainer
    Friend WithEvents TmrMain As System.Windows.Forms.Timer
    Friend WithEvents CtlLocalPlayBackList1 As CtlLocalPlayBackList
    Friend WithEvents TpDeviceConfig As System.Windows.Forms.TabPage
    Friend WithEvents CtlDeviceConfig1 As CtlDeviceConfig
    Friend WithEvents TpUserManager As System.Windows.Forms.TabPage
    Friend WithEvents TabUserManager As System.Windows.Forms.TabControl
    Friend WithEvents TpUserList As System.Windows.Forms.TabPage
    Friend WithEvents CtlUsers1 As CtlUsers
    Friend WithEvents TpUserInfo As System.Windows.Forms.TabPage
    Friend WithEvents CtlUserInfo1 As CtlUserInfo
    Friend WithEvents TpAbout As System.Windows.Forms.TabPage
    Friend WithEvents CtlAbout1 As CtlAbout
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ImglstMonitors As System.Windows.Forms.ImageList
    Friend WithEvents PlSplitMonitors As System.Windows.Forms.Panel
    Friend WithEvents PicMonitor1 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor9 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor6 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor8 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor4 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor13 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor16 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor25 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor36 As SysAppCtl.CtlPicButton
    Friend WithEvents PicMonitor64 As SysAppCtl.CtlPicButton
    Friend WithEvents CtlLocalPlayBack1 As CtlLocalPlayBack
    Friend WithEvents PlButton As System.Windows.Forms.Panel
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnConfirm As System.Windows.Forms.Button
    Friend WithEvents TpStoPlans As System.Windows.Forms.TabPage
    Friend WithEvents CtlStoragePlan1 As CtlStoragePlan
    Friend WithEvents TpImageTool As TabPage
    Friend WithEvents CtlImageTool1 As CtlImageTool
End Class
