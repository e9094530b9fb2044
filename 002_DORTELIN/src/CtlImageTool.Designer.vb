<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlImageTool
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
        Me.PlTool = New System.Windows.Forms.Panel()
        Me.CCboImageCount = New SysAppCtl.CtlComboBox()
        Me.BtnOpen = New System.Windows.Forms.Button()
        Me.CtlImages1 = New DORTELIN.CtlImages()
        Me.PlTool.SuspendLayout()
        Me.SuspendLayout()
        '
        'PlTool
        '
        Me.PlTool.Controls.Add(Me.CCboImageCount)
        Me.PlTool.Controls.Add(Me.BtnOpen)
        Me.PlTool.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlTool.Location = New System.Drawing.Point(0, 0)
        Me.PlTool.Name = "PlTool"
        Me.PlTool.Size = New System.Drawing.Size(820, 30)
        Me.PlTool.TabIndex = 0
        '
        'CCboImageCount
        '
        Me.CCboImageCount.CaptionL = "画面数"
        Me.CCboImageCount.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CCboImageCount.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CCboImageCount.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboImageCount.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboImageCount.CaptionLWidth = 60
        Me.CCboImageCount.CaptionR = ""
        Me.CCboImageCount.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CCboImageCount.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CCboImageCount.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboImageCount.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboImageCount.CaptionRWidth = 0
        Me.CCboImageCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CCboImageCount.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CCboImageCount.HighlightFocused = False
        Me.CCboImageCount.IsReadOnly = False
        Me.CCboImageCount.Location = New System.Drawing.Point(3, 5)
        Me.CCboImageCount.Name = "CCboImageCount"
        Me.CCboImageCount.Size = New System.Drawing.Size(160, 20)
        Me.CCboImageCount.TabIndex = 0
        '
        'BtnOpen
        '
        Me.BtnOpen.Location = New System.Drawing.Point(172, 3)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(90, 23)
        Me.BtnOpen.TabIndex = 1
        Me.BtnOpen.Text = "打开图片"
        Me.BtnOpen.UseVisualStyleBackColor = True
        '
        'CtlImages1
        '
        Me.CtlImages1.ImageCount = 4
        Me.CtlImages1.MaxinumImageMode = False
        Me.CtlImages1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtlImages1.Location = New System.Drawing.Point(0, 30)
        Me.CtlImages1.Name = "CtlImages1"
        Me.CtlImages1.Size = New System.Drawing.Size(820, 651)
        Me.CtlImages1.TabIndex = 1
        '
        'CtlImageTool
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.CtlImages1)
        Me.Controls.Add(Me.PlTool)
        Me.Name = "CtlImageTool"
        Me.Size = New System.Drawing.Size(820, 681)
        Me.PlTool.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PlTool As System.Windows.Forms.Panel
    Friend WithEvents CCboImageCount As SysAppCtl.CtlComboBox
    Friend WithEvents BtnOpen As System.Windows.Forms.Button
    Friend WithEvents CtlImages1 As DORTELIN.CtlImages
End Class
