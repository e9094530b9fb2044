<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlImageColor
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblBrightness = New System.Windows.Forms.Label()
        Me.TbBrightness = New System.Windows.Forms.TrackBar()
        Me.LblContrast = New System.Windows.Forms.Label()
        Me.TbContrast = New System.Windows.Forms.TrackBar()
        Me.LblSaturation = New System.Windows.Forms.Label()
        Me.TbSaturation = New System.Windows.Forms.TrackBar()
        Me.LblTone = New System.Windows.Forms.Label()
        Me.TbTone = New System.Windows.Forms.TrackBar()
        Me.PlImageColor = New System.Windows.Forms.Panel()
        CType(Me.TbBrightness, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbContrast, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbSaturation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TbTone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlImageColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'LblBrightness
        '
        Me.LblBrightness.Location = New System.Drawing.Point(7, 19)
        Me.LblBrightness.Name = "LblBrightness"
        Me.LblBrightness.Size = New System.Drawing.Size(45, 23)
        Me.LblBrightness.TabIndex = 0
        Me.LblBrightness.Text = "亮度"
        Me.LblBrightness.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TbBrightness
        '
        Me.TbBrightness.Location = New System.Drawing.Point(7, 42)
        Me.TbBrightness.Minimum = 1
        Me.TbBrightness.Name = "TbBrightness"
        Me.TbBrightness.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TbBrightness.Size = New System.Drawing.Size(45, 120)
        Me.TbBrightness.TabIndex = 1
        Me.TbBrightness.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TbBrightness.Value = 1
        '
        'LblContrast
        '
        Me.LblContrast.Location = New System.Drawing.Point(68, 19)
        Me.LblContrast.Name = "LblContrast"
        Me.LblContrast.Size = New System.Drawing.Size(45, 23)
        Me.LblContrast.TabIndex = 2
        Me.LblContrast.Text = "对比度"
        Me.LblContrast.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TbContrast
        '
        Me.TbContrast.Location = New System.Drawing.Point(68, 42)
        Me.TbContrast.Minimum = 1
        Me.TbContrast.Name = "TbContrast"
        Me.TbContrast.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TbContrast.Size = New System.Drawing.Size(45, 120)
        Me.TbContrast.TabIndex = 1
        Me.TbContrast.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TbContrast.Value = 1
        '
        'LblSaturation
        '
        Me.LblSaturation.Location = New System.Drawing.Point(7, 162)
        Me.LblSaturation.Name = "LblSaturation"
        Me.LblSaturation.Size = New System.Drawing.Size(45, 23)
        Me.LblSaturation.TabIndex = 0
        Me.LblSaturation.Text = "饱和度"
        Me.LblSaturation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TbSaturation
        '
        Me.TbSaturation.Location = New System.Drawing.Point(7, 185)
        Me.TbSaturation.Minimum = 1
        Me.TbSaturation.Name = "TbSaturation"
        Me.TbSaturation.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TbSaturation.Size = New System.Drawing.Size(45, 120)
        Me.TbSaturation.TabIndex = 1
        Me.TbSaturation.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TbSaturation.Value = 1
        '
        'LblTone
        '
        Me.LblTone.Location = New System.Drawing.Point(68, 162)
        Me.LblTone.Name = "LblTone"
        Me.LblTone.Size = New System.Drawing.Size(45, 23)
        Me.LblTone.TabIndex = 0
        Me.LblTone.Text = "色调"
        Me.LblTone.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TbTone
        '
        Me.TbTone.Location = New System.Drawing.Point(68, 185)
        Me.TbTone.Minimum = 1
        Me.TbTone.Name = "TbTone"
        Me.TbTone.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.TbTone.Size = New System.Drawing.Size(45, 120)
        Me.TbTone.TabIndex = 1
        Me.TbTone.TickStyle = System.Windows.Forms.TickStyle.Both
        Me.TbTone.Value = 1
        '
        'PlImageColor
        '
        Me.PlImageColor.Controls.Add(Me.LblContrast)
        Me.PlImageColor.Controls.Add(Me.LblBrightness)
        Me.PlImageColor.Controls.Add(Me.TbContrast)
        Me.PlImageColor.Controls.Add(Me.LblSaturation)
        Me.PlImageColor.Controls.Add(Me.TbTone)
        Me.PlImageColor.Controls.Add(Me.TbBrightness)
        Me.PlImageColor.Controls.Add(Me.TbSaturation)
        Me.PlImageColor.Controls.Add(Me.LblTone)
        Me.PlImageColor.Location = New System.Drawing.Point(15, 15)
        Me.PlImageColor.Name = "PlImageColor"
        Me.PlImageColor.Size = New System.Drawing.Size(120, 324)
        Me.PlImageColor.TabIndex = 3
        '
        'CtlImageColor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.PlImageColor)
        Me.Name = "CtlImageColor"
        Me.Size = New System.Drawing.Size(150, 354)
        CType(Me.TbBrightness, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbContrast, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbSaturation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TbTone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlImageColor.ResumeLayout(False)
        Me.PlImageColor.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblBrightness As Label
    Friend WithEvents TbBrightness As TrackBar
    Friend WithEvents LblContrast As Label
    Friend WithEvents TbContrast As TrackBar
    Friend WithEvents LblSaturation As Label
    Friend WithEvents TbSaturation As TrackBar
    Friend WithEvents LblTone As Label
    Friend WithEvents TbTone As TrackBar
    Friend WithEvents PlImageColor As Panel
End Class
