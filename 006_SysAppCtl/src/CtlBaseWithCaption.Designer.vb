<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CtlBaseWithCaption
    Inherits CtlBase

    'Form 让 Dispose 覆盖，以清理组件列表。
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
        Me.LblCaptionL = New System.Windows.Forms.Label()
        Me.LblCaptionR = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblCaptionL
        '
        Me.LblCaptionL.Location = New System.Drawing.Point(0, 3)
        Me.LblCaptionL.Name = "LblCaptionL"
        Me.LblCaptionL.Size = New System.Drawing.Size(60, 12)
        Me.LblCaptionL.TabIndex = 1
        Me.LblCaptionL.Text = "CaptionL"
        Me.LblCaptionL.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LblCaptionR
        '
        Me.LblCaptionR.Location = New System.Drawing.Point(87, 3)
        Me.LblCaptionR.Name = "LblCaptionR"
        Me.LblCaptionR.Size = New System.Drawing.Size(60, 12)
        Me.LblCaptionR.TabIndex = 2
        Me.LblCaptionR.Text = "CaptionR"
        '
        'CtlBaseWithCaption
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.LblCaptionR)
        Me.Controls.Add(Me.LblCaptionL)
        Me.Name = "CtlBaseWithCaption"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LblCaptionL As System.Windows.Forms.Label
    Friend WithEvents LblCaptionR As System.Windows.Forms.Label

End Class
