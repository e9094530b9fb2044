<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlSADPList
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblToolTip = New System.Windows.Forms.Label()
        Me.LblDeviceCount = New System.Windows.Forms.Label()
        Me.LblDeviceCountText = New System.Windows.Forms.Label()
        Me.BtnRefresh = New System.Windows.Forms.Button()
        Me.PlSADPList = New System.Windows.Forms.Panel()
        Me.CDgvSADPList = New SysAppCtl.CtlDataGridViewEx()
        Me.CmsSADPList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TsmiModifyDeviceNetworkParameters = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmiAddDeviceToClient = New System.Windows.Forms.ToolStripMenuItem()
        Me.添加所有设备ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TmrSADPList = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1.SuspendLayout()
        Me.PlSADPList.SuspendLayout()
        CType(Me.CDgvSADPList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CmsSADPList.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LblToolTip)
        Me.Panel1.Controls.Add(Me.LblDeviceCount)
        Me.Panel1.Controls.Add(Me.LblDeviceCountText)
        Me.Panel1.Controls.Add(Me.BtnRefresh)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(724, 32)
        Me.Panel1.TabIndex = 0
        '
        'LblToolTip
        '
        Me.LblToolTip.Location = New System.Drawing.Point(153, 4)
        Me.LblToolTip.Name = "LblToolTip"
        Me.LblToolTip.Size = New System.Drawing.Size(300, 23)
        Me.LblToolTip.TabIndex = 4
        Me.LblToolTip.Text = "(每60秒自动刷新)"
        Me.LblToolTip.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblDeviceCount
        '
        Me.LblDeviceCount.Location = New System.Drawing.Point(78, 4)
        Me.LblDeviceCount.Name = "LblDeviceCount"
        Me.LblDeviceCount.Size = New System.Drawing.Size(75, 23)
        Me.LblDeviceCount.TabIndex = 3
        Me.LblDeviceCount.Text = "0"
        Me.LblDeviceCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblDeviceCountText
        '
        Me.LblDeviceCountText.Location = New System.Drawing.Point(3, 4)
        Me.LblDeviceCountText.Name = "LblDeviceCountText"
        Me.LblDeviceCountText.Size = New System.Drawing.Size(75, 23)
        Me.LblDeviceCountText.TabIndex = 2
        Me.LblDeviceCountText.Text = "设备数量："
        Me.LblDeviceCountText.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnRefresh
        '
        Me.BtnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnRefresh.Location = New System.Drawing.Point(646, 4)
        Me.BtnRefresh.Name = "BtnRefresh"
        Me.BtnRefresh.Size = New System.Drawing.Size(75, 23)
        Me.BtnRefresh.TabIndex = 1
        Me.BtnRefresh.Text = "刷新"
        Me.BtnRefresh.UseVisualStyleBackColor = True
        '
        'PlSADPList
        '
        Me.PlSADPList.Controls.Add(Me.CDgvSADPList)
        Me.PlSADPList.Controls.Add(Me.Panel1)
        Me.PlSADPList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlSADPList.Location = New System.Drawing.Point(0, 0)
        Me.PlSADPList.Name = "PlSADPList"
        Me.PlSADPList.Size = New System.Drawing.Size(724, 350)
        Me.PlSADPList.TabIndex = 3
        '
        'CDgvSADPList
        '
        Me.CDgvSADPList.AllowContinueInput = False
        Me.CDgvSADPList.AllowDisplayInput = False
        Me.CDgvSADPList.AllowEdit = False
        Me.CDgvSADPList.AllowUserToAddRows = False
        Me.CDgvSADPList.AllowUserToDeleteRows = False
        Me.CDgvSADPList.AllowUserToEditRows = False
        Me.CDgvSADPList.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CDgvSADPList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.CDgvSADPList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CDgvSADPList.ContextMenuStrip = Me.CmsSADPList
        Me.CDgvSADPList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CDgvSADPList.Location = New System.Drawing.Point(0, 32)
        Me.CDgvSADPList.Name = "CDgvSADPList"
        Me.CDgvSADPList.ReadOnly = True
        Me.CDgvSADPList.RowHeadersVisible = False
        Me.CDgvSADPList.RowTemplate.Height = 23
        Me.CDgvSADPList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CDgvSADPList.Size = New System.Drawing.Size(724, 318)
        Me.CDgvSADPList.TabIndex = 1
        '
        'CmsSADPList
        '
        Me.CmsSADPList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiModifyDeviceNetworkParameters, Me.TsmiAddDeviceToClient, Me.添加所有设备ToolStripMenuItem})
        Me.CmsSADPList.Name = "cmsSADPList"
        Me.CmsSADPList.Size = New System.Drawing.Size(149, 70)
        '
        'TsmiModifyDeviceNetworkParameters
        '
        Me.TsmiModifyDeviceNetworkParameters.Name = "TsmiModifyDeviceNetworkParameters"
        Me.TsmiModifyDeviceNetworkParameters.Size = New System.Drawing.Size(148, 22)
        Me.TsmiModifyDeviceNetworkParameters.Text = "修改网络参数"
        '
        'TsmiAddDeviceToClient
        '
        Me.TsmiAddDeviceToClient.Name = "TsmiAddDeviceToClient"
        Me.TsmiAddDeviceToClient.Size = New System.Drawing.Size(148, 22)
        Me.TsmiAddDeviceToClient.Text = "添加至客户端"
        '
        '添加所有设备ToolStripMenuItem
        '
        Me.添加所有设备ToolStripMenuItem.Name = "添加所有设备ToolStripMenuItem"
        Me.添加所有设备ToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.添加所有设备ToolStripMenuItem.Text = "添加所有设备"
        Me.添加所有设备ToolStripMenuItem.Visible = False
        '
        'TmrSADPList
        '
        Me.TmrSADPList.Interval = 1000
        '
        'CtlSADPList
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoScroll = True
        Me.AutoScrollMinSize = New System.Drawing.Size(645, 350)
        Me.Controls.Add(Me.PlSADPList)
        Me.MinimumSize = New System.Drawing.Size(645, 350)
        Me.Name = "CtlSADPList"
        Me.Size = New System.Drawing.Size(724, 350)
        Me.Panel1.ResumeLayout(False)
        Me.PlSADPList.ResumeLayout(False)
        CType(Me.CDgvSADPList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CmsSADPList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CDgvSADPList As SysAppCtl.CtlDataGridViewEx
    Friend WithEvents BtnRefresh As System.Windows.Forms.Button
    Friend WithEvents PlSADPList As System.Windows.Forms.Panel
    Friend WithEvents LblDeviceCount As System.Windows.Forms.Label
    Friend WithEvents LblDeviceCountText As System.Windows.Forms.Label
    Friend WithEvents TmrSADPList As System.Windows.Forms.Timer
    Friend WithEvents CmsSADPList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TsmiModifyDeviceNetworkParameters As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiAddDeviceToClient As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 添加所有设备ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblToolTip As System.Windows.Forms.Label
End Class
