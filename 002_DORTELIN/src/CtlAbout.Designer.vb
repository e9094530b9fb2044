<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlAbout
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
        Me.PicLogo = New System.Windows.Forms.PictureBox()
        Me.LblProductNameText = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LblVersionText = New System.Windows.Forms.Label()
        Me.LblVersion = New System.Windows.Forms.Label()
        Me.LblPhoneText = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LblEMailText = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LblHomePageText = New System.Windows.Forms.Label()
        Me.LblHomePage = New System.Windows.Forms.Label()
        Me.LblCopyright = New System.Windows.Forms.Label()
        Me.BtnConfirm = New System.Windows.Forms.Button()
        Me.LblUserManual = New System.Windows.Forms.Label()
        Me.PlInfo = New System.Windows.Forms.Panel()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlInfo.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicLogo
        '
        Me.PicLogo.Image = Global.DORTELIN.My.Resources.Resources.Dortelin
        Me.PicLogo.Location = New System.Drawing.Point(30, 40)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(120, 120)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 2
        Me.PicLogo.TabStop = False
        '
        'LblProductNameText
        '
        Me.LblProductNameText.AutoSize = True
        Me.LblProductNameText.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblProductNameText.Location = New System.Drawing.Point(0, 0)
        Me.LblProductNameText.Name = "LblProductNameText"
        Me.LblProductNameText.Size = New System.Drawing.Size(49, 14)
        Me.LblProductNameText.TabIndex = 3
        Me.LblProductNameText.Text = "名称："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(55, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(49, 14)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "DORTELIN"
        '
        'LblVersionText
        '
        Me.LblVersionText.AutoSize = True
        Me.LblVersionText.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblVersionText.Location = New System.Drawing.Point(0, 26)
        Me.LblVersionText.Name = "LblVersionText"
        Me.LblVersionText.Size = New System.Drawing.Size(49, 14)
        Me.LblVersionText.TabIndex = 5
        Me.LblVersionText.Text = "版本："
        '
        'LblVersion
        '
        Me.LblVersion.AutoSize = True
        Me.LblVersion.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblVersion.Location = New System.Drawing.Point(55, 26)
        Me.LblVersion.Name = "LblVersion"
        Me.LblVersion.Size = New System.Drawing.Size(56, 14)
        Me.LblVersion.TabIndex = 6
        Me.LblVersion.Text = "1.0.0.0"
        '
        'LblPhoneText
        '
        Me.LblPhoneText.AutoSize = True
        Me.LblPhoneText.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblPhoneText.Location = New System.Drawing.Point(0, 52)
        Me.LblPhoneText.Name = "LblPhoneText"
        Me.LblPhoneText.Size = New System.Drawing.Size(49, 14)
        Me.LblPhoneText.TabIndex = 7
        Me.LblPhoneText.Text = "电话："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label6.Location = New System.Drawing.Point(55, 52)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(126, 14)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "+86 100 0000 0000"
        '
        'LblEMailText
        '
        Me.LblEMailText.AutoSize = True
        Me.LblEMailText.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblEMailText.Location = New System.Drawing.Point(0, 78)
        Me.LblEMailText.Name = "LblEMailText"
        Me.LblEMailText.Size = New System.Drawing.Size(49, 14)
        Me.LblEMailText.TabIndex = 9
        Me.LblEMailText.Text = "邮箱："
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label8.Location = New System.Drawing.Point(55, 78)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(105, 14)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "service@company.example"
        '
        'LblHomePageText
        '
        Me.LblHomePageText.AutoSize = True
        Me.LblHomePageText.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblHomePageText.Location = New System.Drawing.Point(0, 104)
        Me.LblHomePageText.Name = "LblHomePageText"
        Me.LblHomePageText.Size = New System.Drawing.Size(49, 14)
        Me.LblHomePageText.TabIndex = 11
        Me.LblHomePageText.Text = "主页："
        '
        'LblHomePage
        '
        Me.LblHomePage.AutoSize = True
        Me.LblHomePage.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblHomePage.Location = New System.Drawing.Point(55, 104)
        Me.LblHomePage.Name = "LblHomePage"
        Me.LblHomePage.Size = New System.Drawing.Size(126, 14)
        Me.LblHomePage.TabIndex = 12
        Me.LblHomePage.Text = "www.company.example"
        '
        'LblCopyright
        '
        Me.LblCopyright.AutoSize = True
        Me.LblCopyright.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblCopyright.Location = New System.Drawing.Point(0, 130)
        Me.LblCopyright.Name = "LblCopyright"
        Me.LblCopyright.Size = New System.Drawing.Size(308, 14)
        Me.LblCopyright.TabIndex = 13
        Me.LblCopyright.Text = "2002-2023 @ 示例公司 版权所有"
        '
        'BtnConfirm
        '
        Me.BtnConfirm.Location = New System.Drawing.Point(413, 194)
        Me.BtnConfirm.Name = "BtnConfirm"
        Me.BtnConfirm.Size = New System.Drawing.Size(75, 23)
        Me.BtnConfirm.TabIndex = 14
        Me.BtnConfirm.Text = "确定"
        Me.BtnConfirm.UseVisualStyleBackColor = True
        Me.BtnConfirm.Visible = False
        '
        'LblUserManual
        '
        Me.LblUserManual.AutoSize = True
        Me.LblUserManual.Font = New System.Drawing.Font("宋体", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblUserManual.Location = New System.Drawing.Point(0, 156)
        Me.LblUserManual.Name = "LblUserManual"
        Me.LblUserManual.Size = New System.Drawing.Size(91, 14)
        Me.LblUserManual.TabIndex = 15
        Me.LblUserManual.Text = "用户使用手册"
        '
        'PlInfo
        '
        Me.PlInfo.Controls.Add(Me.LblUserManual)
        Me.PlInfo.Controls.Add(Me.LblProductNameText)
        Me.PlInfo.Controls.Add(Me.Label2)
        Me.PlInfo.Controls.Add(Me.LblCopyright)
        Me.PlInfo.Controls.Add(Me.LblVersionText)
        Me.PlInfo.Controls.Add(Me.LblHomePage)
        Me.PlInfo.Controls.Add(Me.LblVersion)
        Me.PlInfo.Controls.Add(Me.LblHomePageText)
        Me.PlInfo.Controls.Add(Me.LblPhoneText)
        Me.PlInfo.Controls.Add(Me.Label8)
        Me.PlInfo.Controls.Add(Me.Label6)
        Me.PlInfo.Controls.Add(Me.LblEMailText)
        Me.PlInfo.Location = New System.Drawing.Point(180, 15)
        Me.PlInfo.Name = "PlInfo"
        Me.PlInfo.Size = New System.Drawing.Size(513, 173)
        Me.PlInfo.TabIndex = 16
        '
        'CtlAbout
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.BtnConfirm)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.PlInfo)
        Me.Name = "CtlAbout"
        Me.Size = New System.Drawing.Size(696, 417)
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlInfo.ResumeLayout(False)
        Me.PlInfo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PicLogo As PictureBox
    Friend WithEvents LblProductNameText As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents LblVersionText As Label
    Friend WithEvents LblVersion As Label
    Friend WithEvents LblPhoneText As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents LblEMailText As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents LblHomePageText As Label
    Friend WithEvents LblHomePage As Label
    Friend WithEvents LblCopyright As Label
    Friend WithEvents BtnConfirm As Button
    Friend WithEvents LblUserManual As Label
    Friend WithEvents PlInfo As Panel
End Class
