<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CtlLocalPlayBackList
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.TvLocalPlayBackList = New System.Windows.Forms.TreeView()
        Me.CDgvLocalPlayBackList = New SysAppCtl.CtlDataGridViewEx()
        Me.colStartTime = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colEndTime = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colVideoDuration = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colSize = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.colVideoFilePath = New SysAppCtl.DataGridViewTextBoxColumnEx()
        Me.ScLocalPlayBackList = New System.Windows.Forms.SplitContainer()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CDtEndDate = New SysAppCtl.CtlDateTimeBox()
        Me.CDtStartDate = New SysAppCtl.CtlDateTimeBox()
        CType(Me.CDgvLocalPlayBackList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScLocalPlayBackList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ScLocalPlayBackList.Panel1.SuspendLayout()
        Me.ScLocalPlayBackList.Panel2.SuspendLayout()
        Me.ScLocalPlayBackList.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TvLocalPlayBackList
        '
        Me.TvLocalPlayBackList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TvLocalPlayBackList.Location = New System.Drawing.Point(0, 43)
        Me.TvLocalPlayBackList.Name = "TvLocalPlayBackList"
        Me.TvLocalPlayBackList.Size = New System.Drawing.Size(160, 107)
        Me.TvLocalPlayBackList.TabIndex = 1
        '
        'CDgvLocalPlayBackList
        '
        Me.CDgvLocalPlayBackList.AllowDisplayInput = False
        Me.CDgvLocalPlayBackList.AllowEdit = False
        Me.CDgvLocalPlayBackList.AllowUserToAddRows = False
        Me.CDgvLocalPlayBackList.AllowUserToDeleteRows = False
        Me.CDgvLocalPlayBackList.AllowUserToEditRows = False
        Me.CDgvLocalPlayBackList.AllowUserToResizeRows = False
        DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle19.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle19.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        DataGridViewCellStyle19.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle19.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle19.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle19.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CDgvLocalPlayBackList.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle19
        Me.CDgvLocalPlayBackList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.CDgvLocalPlayBackList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colStartTime, Me.colEndTime, Me.colVideoDuration, Me.colSize, Me.colVideoFilePath})
        Me.CDgvLocalPlayBackList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CDgvLocalPlayBackList.Location = New System.Drawing.Point(0, 0)
        Me.CDgvLocalPlayBackList.MultiSelect = False
        Me.CDgvLocalPlayBackList.Name = "CDgvLocalPlayBackList"
        Me.CDgvLocalPlayBackList.ReadOnly = True
        Me.CDgvLocalPlayBackList.RowHeadersVisible = False
        Me.CDgvLocalPlayBackList.RowTemplate.Height = 23
        Me.CDgvLocalPlayBackList.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.CDgvLocalPlayBackList.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.CDgvLocalPlayBackList.Size = New System.Drawing.Size(747, 150)
        Me.CDgvLocalPlayBackList.TabIndex = 0
        '
        'colStartTime
        '
        Me.colStartTime.AllowDisplayInput = False
        Me.colStartTime.AllowEdit = False
        Me.colStartTime.DataTable = Nothing
        Me.colStartTime.Decimals = 0
        Me.colStartTime.HeaderText = "开始时间"
        Me.colStartTime.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.IsInteger
        Me.colStartTime.IsSerialNumber = False
        Me.colStartTime.Name = "colStartTime"
        Me.colStartTime.ReadOnly = True
        Me.colStartTime.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colStartTime.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.None
        Me.colStartTime.Width = 65
        '
        'colEndTime
        '
        Me.colEndTime.AllowDisplayInput = False
        Me.colEndTime.AllowEdit = False
        Me.colEndTime.DataTable = Nothing
        Me.colEndTime.Decimals = 0
        Me.colEndTime.HeaderText = "结束时间"
        Me.colEndTime.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.IsInteger
        Me.colEndTime.IsSerialNumber = False
        Me.colEndTime.Name = "colEndTime"
        Me.colEndTime.ReadOnly = True
        Me.colEndTime.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colEndTime.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.None
        Me.colEndTime.Width = 65
        '
        'colVideoDuration
        '
        Me.colVideoDuration.AllowDisplayInput = False
        Me.colVideoDuration.AllowEdit = False
        Me.colVideoDuration.DataTable = Nothing
        Me.colVideoDuration.Decimals = 0
        Me.colVideoDuration.HeaderText = "录像时长(秒)"
        Me.colVideoDuration.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.IsInteger
        Me.colVideoDuration.IsSerialNumber = False
        Me.colVideoDuration.Name = "colVideoDuration"
        Me.colVideoDuration.ReadOnly = True
        Me.colVideoDuration.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colVideoDuration.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.None
        '
        'colSize
        '
        Me.colSize.AllowDisplayInput = False
        Me.colSize.AllowEdit = False
        Me.colSize.DataTable = Nothing
        Me.colSize.Decimals = 0
        Me.colSize.HeaderText = "录像大小"
        Me.colSize.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.IsInteger
        Me.colSize.IsSerialNumber = False
        Me.colSize.Name = "colSize"
        Me.colSize.ReadOnly = True
        Me.colSize.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colSize.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.None
        Me.colSize.Width = 65
        '
        'colVideoFilePath
        '
        Me.colVideoFilePath.AllowDisplayInput = False
        Me.colVideoFilePath.AllowEdit = False
        Me.colVideoFilePath.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colVideoFilePath.DataTable = Nothing
        Me.colVideoFilePath.Decimals = 0
        Me.colVideoFilePath.HeaderText = "路径"
        Me.colVideoFilePath.InputMode = SysAppCtl.DataGridViewTextBoxColumnEx.InputModeEnum.IsInteger
        Me.colVideoFilePath.IsSerialNumber = False
        Me.colVideoFilePath.Name = "colVideoFilePath"
        Me.colVideoFilePath.ReadOnly = True
        Me.colVideoFilePath.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.NotSet
        Me.colVideoFilePath.TextFormat = SysAppCtl.ModAppCtl.TextFormatEnum.None
        '
        'ScLocalPlayBackList
        '
        Me.ScLocalPlayBackList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ScLocalPlayBackList.Location = New System.Drawing.Point(0, 0)
        Me.ScLocalPlayBackList.Name = "ScLocalPlayBackList"
        '
        'ScLocalPlayBackList.Panel1
        '
        Me.ScLocalPlayBackList.Panel1.Controls.Add(Me.TvLocalPlayBackList)
        Me.ScLocalPlayBackList.Panel1.Controls.Add(Me.Panel1)
        Me.ScLocalPlayBackList.Panel1MinSize = 160
        '
        'ScLocalPlayBackList.Panel2
        '
        Me.ScLocalPlayBackList.Panel2.Controls.Add(Me.CDgvLocalPlayBackList)
        Me.ScLocalPlayBackList.Size = New System.Drawing.Size(913, 150)
        Me.ScLocalPlayBackList.SplitterDistance = 160
        Me.ScLocalPlayBackList.SplitterWidth = 6
        Me.ScLocalPlayBackList.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CDtEndDate)
        Me.Panel1.Controls.Add(Me.CDtStartDate)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(160, 43)
        Me.Panel1.TabIndex = 1
        '
        'CDtEndDate
        '
        Me.CDtEndDate.CaptionL = "结束日期 "
        Me.CDtEndDate.CaptionR = "Label2"
        Me.CDtEndDate.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CDtEndDate.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CDtEndDate.CaptionRWidth = 0
        Me.CDtEndDate.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CDtEndDate.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CDtEndDate.CaptionLWidth = 60
        Me.CDtEndDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.CDtEndDate.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CDtEndDate.HighlightFocused = False
        Me.CDtEndDate.IsReadOnly = False
        Me.CDtEndDate.Location = New System.Drawing.Point(0, 21)
        Me.CDtEndDate.Name = "CDtEndDate"
        Me.CDtEndDate.DateTimeStyle = SysAppCtl.CtlDateTimeBox.DateTimeStyleEnum.DATE_
        Me.CDtEndDate.Size = New System.Drawing.Size(160, 21)
        Me.CDtEndDate.TabIndex = 2
        Me.CDtEndDate.Value = New Date(2099, 12, 31, 0, 0, 0, 0)
        '
        'CDtStartDate
        '
        Me.CDtStartDate.CaptionL = "开始日期 "
        Me.CDtStartDate.CaptionR = "Label2"
        Me.CDtStartDate.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CDtStartDate.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CDtStartDate.CaptionRWidth = 0
        Me.CDtStartDate.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CDtStartDate.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CDtStartDate.CaptionLWidth = 60
        Me.CDtStartDate.Dock = System.Windows.Forms.DockStyle.Top
        Me.CDtStartDate.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CDtStartDate.HighlightFocused = False
        Me.CDtStartDate.IsReadOnly = False
        Me.CDtStartDate.Location = New System.Drawing.Point(0, 0)
        Me.CDtStartDate.Name = "CDtStartDate"
        Me.CDtStartDate.DateTimeStyle = SysAppCtl.CtlDateTimeBox.DateTimeStyleEnum.DATE_
        Me.CDtStartDate.Size = New System.Drawing.Size(160, 21)
        Me.CDtStartDate.TabIndex = 1
        Me.CDtStartDate.Value = New Date(1900, 1, 1, 0, 0, 0, 0)
        '
        'CtlLocalPlayBackList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ScLocalPlayBackList)
        Me.Name = "CtlLocalPlayBackList"
        Me.Size = New System.Drawing.Size(913, 150)
        CType(Me.CDgvLocalPlayBackList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ScLocalPlayBackList.Panel1.ResumeLayout(False)
        Me.ScLocalPlayBackList.Panel2.ResumeLayout(False)
        CType(Me.ScLocalPlayBackList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ScLocalPlayBackList.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CDgvLocalPlayBackList As SysAppCtl.CtlDataGridViewEx
    Friend WithEvents TvLocalPlayBackList As TreeView
    Friend WithEvents ScLocalPlayBackList As SplitContainer
    Friend WithEvents colStartTime As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colEndTime As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colVideoDuration As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colSize As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents colVideoFilePath As SysAppCtl.DataGridViewTextBoxColumnEx
    Friend WithEvents Panel1 As Panel
    Friend WithEvents CDtEndDate As SysAppCtl.CtlDateTimeBox
    Friend WithEvents CDtStartDate As SysAppCtl.CtlDateTimeBox
End Class
