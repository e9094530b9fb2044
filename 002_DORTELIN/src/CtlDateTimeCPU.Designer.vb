<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlDateTimeCPU
    Inherits System.Windows.Forms.UserControl

    'UserControL はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblCPUUsage = New System.Windows.Forms.Label()
        Me.lblCPU = New System.Windows.Forms.Label()
        Me.tmrDateTimeCPU = New System.Windows.Forms.Timer(Me.components)
        Me.lblRAM = New System.Windows.Forms.Label()
        Me.lblRAMUsage = New System.Windows.Forms.Label()
        Me.ttDateTimeCPU = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblSTO = New System.Windows.Forms.Label()
        Me.LblSTOTotal = New System.Windows.Forms.Label()
        Me.LblSTOUsage = New System.Windows.Forms.Label()
        Me.LblRAMTotal = New System.Windows.Forms.Label()
        Me.LblCPUTotal = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblTime
        '
        Me.lblTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTime.Location = New System.Drawing.Point(81, 0)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(60, 20)
        Me.lblTime.TabIndex = 0
        Me.lblTime.Text = "23:59:59"
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblDate
        '
        Me.lblDate.Location = New System.Drawing.Point(11, 0)
        Me.lblDate.Name = "lblDate"
        Me.lblDate.Size = New System.Drawing.Size(70, 20)
        Me.lblDate.TabIndex = 1
        Me.lblDate.Text = "2016-08-06"
        Me.lblDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCPUUsage
        '
        Me.lblCPUUsage.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblCPUUsage.Location = New System.Drawing.Point(42, 26)
        Me.lblCPUUsage.Name = "lblCPUUsage"
        Me.lblCPUUsage.Size = New System.Drawing.Size(10, 8)
        Me.lblCPUUsage.TabIndex = 2
        Me.lblCPUUsage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCPU
        '
        Me.lblCPU.Location = New System.Drawing.Point(11, 20)
        Me.lblCPU.Name = "lblCPU"
        Me.lblCPU.Size = New System.Drawing.Size(30, 20)
        Me.lblCPU.TabIndex = 3
        Me.lblCPU.Text = "CPU:"
        Me.lblCPU.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tmrDateTimeCPU
        '
        Me.tmrDateTimeCPU.Interval = 1000
        '
        'lblRAM
        '
        Me.lblRAM.Location = New System.Drawing.Point(11, 40)
        Me.lblRAM.Name = "lblRAM"
        Me.lblRAM.Size = New System.Drawing.Size(30, 20)
        Me.lblRAM.TabIndex = 5
        Me.lblRAM.Text = "RAM:"
        Me.lblRAM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblRAMUsage
        '
        Me.lblRAMUsage.BackColor = System.Drawing.SystemColors.Highlight
        Me.lblRAMUsage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRAMUsage.Location = New System.Drawing.Point(42, 46)
        Me.lblRAMUsage.Name = "lblRAMUsage"
        Me.lblRAMUsage.Size = New System.Drawing.Size(10, 8)
        Me.lblRAMUsage.TabIndex = 4
        Me.lblRAMUsage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblSTO
        '
        Me.LblSTO.Location = New System.Drawing.Point(11, 60)
        Me.LblSTO.Name = "LblSTO"
        Me.LblSTO.Size = New System.Drawing.Size(30, 20)
        Me.LblSTO.TabIndex = 6
        Me.LblSTO.Text = "STO:"
        Me.LblSTO.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblSTOTotal
        '
        Me.LblSTOTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSTOTotal.BackColor = System.Drawing.Color.Silver
        Me.LblSTOTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblSTOTotal.Location = New System.Drawing.Point(41, 65)
        Me.LblSTOTotal.Name = "LblSTOTotal"
        Me.LblSTOTotal.Size = New System.Drawing.Size(98, 10)
        Me.LblSTOTotal.TabIndex = 7
        '
        'LblSTOUsage
        '
        Me.LblSTOUsage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblSTOUsage.BackColor = System.Drawing.SystemColors.Highlight
        Me.LblSTOUsage.Location = New System.Drawing.Point(42, 66)
        Me.LblSTOUsage.Name = "LblSTOUsage"
        Me.LblSTOUsage.Size = New System.Drawing.Size(10, 8)
        Me.LblSTOUsage.TabIndex = 8
        '
        'LblRAMTotal
        '
        Me.LblRAMTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblRAMTotal.BackColor = System.Drawing.Color.Silver
        Me.LblRAMTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblRAMTotal.Location = New System.Drawing.Point(41, 45)
        Me.LblRAMTotal.Name = "LblRAMTotal"
        Me.LblRAMTotal.Size = New System.Drawing.Size(98, 10)
        Me.LblRAMTotal.TabIndex = 9
        '
        'LblCPUTotal
        '
        Me.LblCPUTotal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblCPUTotal.BackColor = System.Drawing.Color.Silver
        Me.LblCPUTotal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblCPUTotal.Location = New System.Drawing.Point(41, 25)
        Me.LblCPUTotal.Name = "LblCPUTotal"
        Me.LblCPUTotal.Size = New System.Drawing.Size(98, 10)
        Me.LblCPUTotal.TabIndex = 10
        '
        'CtlDateTimeCPU
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.LblSTOUsage)
        Me.Controls.Add(Me.LblSTOTotal)
        Me.Controls.Add(Me.LblSTO)
        Me.Controls.Add(Me.lblRAM)
        Me.Controls.Add(Me.lblRAMUsage)
        Me.Controls.Add(Me.lblCPU)
        Me.Controls.Add(Me.lblCPUUsage)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.LblCPUTotal)
        Me.Controls.Add(Me.LblRAMTotal)
        Me.Name = "CtlDateTimeCPU"
        Me.Size = New System.Drawing.Size(149, 80)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents lblCPUUsage As System.Windows.Forms.Label
    Friend WithEvents lblCPU As System.Windows.Forms.Label
    Friend WithEvents tmrDateTimeCPU As System.Windows.Forms.Timer
    Friend WithEvents lblRAM As System.Windows.Forms.Label
    Friend WithEvents lblRAMUsage As System.Windows.Forms.Label
    Friend WithEvents ttDateTimeCPU As System.Windows.Forms.ToolTip
    Friend WithEvents LblSTO As System.Windows.Forms.Label
    Friend WithEvents LblSTOTotal As System.Windows.Forms.Label
    Friend WithEvents LblSTOUsage As System.Windows.Forms.Label
    Friend WithEvents LblRAMTotal As System.Windows.Forms.Label
    Friend WithEvents LblCPUTotal As System.Windows.Forms.Label

End Class
