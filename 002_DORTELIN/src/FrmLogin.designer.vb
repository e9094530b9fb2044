<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLogin
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLogin))
        Me.PicLogo = New System.Windows.Forms.PictureBox()
        Me.LblTitle = New System.Windows.Forms.Label()
        Me.LblVersionCaption = New System.Windows.Forms.Label()
        Me.LblVersionValue = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PlCheckBox = New System.Windows.Forms.Panel()
        Me.ChkAutoLogin = New System.Windows.Forms.CheckBox()
        Me.ChkRememberPwd = New System.Windows.Forms.CheckBox()
        Me.LblRegister = New System.Windows.Forms.Label()
        Me.PlButton = New System.Windows.Forms.Panel()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.BtnConfirm = New System.Windows.Forms.Button()
        Me.LblForgot = New System.Windows.Forms.Label()
        Me.BtnTest = New System.Windows.Forms.Button()
        Me.CCboLang = New SysAppCtl.CtlComboBox()
        Me.CtlUserInfo1 = New DORTELIN.CtlUserInfo()
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PlCheckBox.SuspendLayout()
        Me.PlButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicLogo
        '
        Me.PicLogo.Image = My.Resources.Resources.Dortelin
        Me.PicLogo.Location = New System.Drawing.Point(350, 81)
        Me.PicLogo.Name = "PicLogo"
        Me.PicLogo.Size = New System.Drawing.Size(120, 120)
        Me.PicLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicLogo.TabIndex = 1
        Me.PicLogo.TabStop = False
        '
        'LblTitle
        '
        Me.LblTitle.Font = New System.Drawing.Font("宋体", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LblTitle.Location = New System.Drawing.Point(11, 49)
        Me.LblTitle.Name = "LblTitle"
        Me.LblTitle.Size = New System.Drawing.Size(459, 30)
        Me.LblTitle.TabIndex = 2
        Me.LblTitle.Text = "北风科技集团"
        '
        'LblVersionCaption
        '
        Me.LblVersionCaption.Location = New System.Drawing.Point(350, 204)
        Me.LblVersionCaption.Name = "LblVersionCaption"
        Me.LblVersionCaption.Size = New System.Drawing.Size(80, 21)
        Me.LblVersionCaption.TabIndex = 3
        Me.LblVersionCaption.Text = "DORTELIN Ver："
        Me.LblVersionCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblVersionCaption.Visible = False
        '
        'LblVersionValue
        '
        Me.LblVersionValue.Location = New System.Drawing.Point(430, 204)
        Me.LblVersionValue.Name = "LblVersionValue"
        Me.LblVersionValue.Size = New System.Drawing.Size(72, 21)
        Me.LblVersionValue.TabIndex = 4
        Me.LblVersionValue.Text = "1.0.0.0"
        Me.LblVersionValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblVersionValue.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(90, 135)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 21)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "1.0.0.0"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PlCheckBox
        '
        Me.PlCheckBox.Controls.Add(Me.ChkAutoLogin)
        Me.PlCheckBox.Controls.Add(Me.ChkRememberPwd)
        Me.PlCheckBox.Location = New System.Drawing.Point(15, 151)
        Me.PlCheckBox.Name = "PlCheckBox"
        Me.PlCheckBox.Size = New System.Drawing.Size(255, 25)
        Me.PlCheckBox.TabIndex = 8
        '
        'ChkAutoLogin
        '
        Me.ChkAutoLogin.AutoSize = True
        Me.ChkAutoLogin.Location = New System.Drawing.Point(175, 4)
        Me.ChkAutoLogin.Name = "ChkAutoLogin"
        Me.ChkAutoLogin.Size = New System.Drawing.Size(72, 16)
        Me.ChkAutoLogin.TabIndex = 1
        Me.ChkAutoLogin.Text = "自动登录"
        Me.ChkAutoLogin.UseVisualStyleBackColor = True
        '
        'ChkRememberPwd
        '
        Me.ChkRememberPwd.AutoSize = True
        Me.ChkRememberPwd.Location = New System.Drawing.Point(97, 4)
        Me.ChkRememberPwd.Name = "ChkRememberPwd"
        Me.ChkRememberPwd.Size = New System.Drawing.Size(72, 16)
        Me.ChkRememberPwd.TabIndex = 0
        Me.ChkRememberPwd.Text = "记住密码"
        Me.ChkRememberPwd.UseVisualStyleBackColor = True
        '
        'LblRegister
        '
        Me.LblRegister.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblRegister.Location = New System.Drawing.Point(276, 100)
        Me.LblRegister.Name = "LblRegister"
        Me.LblRegister.Size = New System.Drawing.Size(68, 21)
        Me.LblRegister.TabIndex = 2
        Me.LblRegister.Text = "注册"
        Me.LblRegister.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PlButton
        '
        Me.PlButton.Controls.Add(Me.BtnCancel)
        Me.PlButton.Controls.Add(Me.BtnConfirm)
        Me.PlButton.Location = New System.Drawing.Point(15, 176)
        Me.PlButton.Name = "PlButton"
        Me.PlButton.Size = New System.Drawing.Size(255, 25)
        Me.PlButton.TabIndex = 9
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.Location = New System.Drawing.Point(177, 1)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.TabIndex = 1
        Me.BtnCancel.Text = "取消"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'BtnConfirm
        '
        Me.BtnConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnConfirm.Location = New System.Drawing.Point(96, 1)
        Me.BtnConfirm.Name = "BtnConfirm"
        Me.BtnConfirm.Size = New System.Drawing.Size(75, 23)
        Me.BtnConfirm.TabIndex = 0
        Me.BtnConfirm.Text = "确定"
        Me.BtnConfirm.UseVisualStyleBackColor = True
        '
        'LblForgot
        '
        Me.LblForgot.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblForgot.Location = New System.Drawing.Point(276, 127)
        Me.LblForgot.Name = "LblForgot"
        Me.LblForgot.Size = New System.Drawing.Size(68, 21)
        Me.LblForgot.TabIndex = 10
        Me.LblForgot.Text = "忘记密码"
        Me.LblForgot.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnTest
        '
        Me.BtnTest.Location = New System.Drawing.Point(204, 12)
        Me.BtnTest.Name = "BtnTest"
        Me.BtnTest.Size = New System.Drawing.Size(75, 23)
        Me.BtnTest.TabIndex = 11
        Me.BtnTest.Text = "Test"
        Me.BtnTest.UseVisualStyleBackColor = True
        '
        'CCboLang
        '
        Me.CCboLang.CaptionL = "Language"
        Me.CCboLang.CaptionLAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CCboLang.CaptionLBackColor = System.Drawing.SystemColors.Control
        Me.CCboLang.CaptionLBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboLang.CaptionLForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboLang.CaptionLWidth = 60
        Me.CCboLang.CaptionR = "Label2"
        Me.CCboLang.CaptionRAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CCboLang.CaptionRBackColor = System.Drawing.SystemColors.Control
        Me.CCboLang.CaptionRBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.CCboLang.CaptionRForeColor = System.Drawing.SystemColors.ControlText
        Me.CCboLang.CaptionRWidth = 0
        Me.CCboLang.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CCboLang.DropDownHeight = 106
        Me.CCboLang.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CCboLang.DropDownWidth = 120
        Me.CCboLang.DroppedDown = False
        Me.CCboLang.Font = New System.Drawing.Font("宋体", 9.0!)
        Me.CCboLang.HighlightFocused = False
        Me.CCboLang.IsReadOnly = False
        Me.CCboLang.ItemHeight = 12
        Me.CCboLang.Location = New System.Drawing.Point(18, 13)
        Me.CCboLang.MaxDropDownItems = 8
        Me.CCboLang.Name = "CCboLang"
        Me.CCboLang.SelectedIndex = -1
        Me.CCboLang.SelectedItem = Nothing
        Me.CCboLang.SelectedText = ""
        Me.CCboLang.SelectedValue = ""
        Me.CCboLang.Size = New System.Drawing.Size(180, 20)
        Me.CCboLang.TabIndex = 5
        Me.CCboLang.Tag1 = Nothing
        '
        'CtlUserInfo1
        '
        Me.CtlUserInfo1.Answer = ""
        Me.CtlUserInfo1.AutoLogin = False
        Me.CtlUserInfo1.AutoSize = True
        Me.CtlUserInfo1.Location = New System.Drawing.Point(15, 97)
        Me.CtlUserInfo1.Name = "CtlUserInfo1"
        Me.CtlUserInfo1.Password = ""
        Me.CtlUserInfo1.Password1 = ""
        Me.CtlUserInfo1.Question = ""
        Me.CtlUserInfo1.RememberPwd = False
        Me.CtlUserInfo1.Size = New System.Drawing.Size(255, 52)
        Me.CtlUserInfo1.TabIndex = 0
        Me.CtlUserInfo1.UserInfoDisplayMode = DORTELIN.CtlUserInfo.UserInfoDisplayModeEnum.Login
        Me.CtlUserInfo1.Username = ""
        '
        'FrmLogin
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(504, 233)
        Me.Controls.Add(Me.BtnTest)
        Me.Controls.Add(Me.LblRegister)
        Me.Controls.Add(Me.LblForgot)
        Me.Controls.Add(Me.PlButton)
        Me.Controls.Add(Me.PlCheckBox)
        Me.Controls.Add(Me.CCboLang)
        Me.Controls.Add(Me.LblVersionValue)
        Me.Controls.Add(Me.LblVersionCaption)
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.PicLogo)
        Me.Controls.Add(Me.CtlUserInfo1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLogin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DORTELIN - 登录"
        CType(Me.PicLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PlCheckBox.ResumeLayout(False)
        Me.PlCheckBox.PerformLayout()
        Me.PlButton.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicLogo As PictureBox
    Friend WithEvents LblTitle As Label
    Friend WithEvents LblVersionCaption As Label
    Friend WithEvents LblVersionValue As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents CCboLang As SysAppCtl.CtlComboBox
    Friend WithEvents CtlUserInfo1 As CtlUserInfo
    Friend WithEvents PlCheckBox As Panel
    Friend WithEvents LblRegister As Label
    Friend WithEvents ChkAutoLogin As CheckBox
    Friend WithEvents ChkRememberPwd As CheckBox
    Friend WithEvents PlButton As Panel
    Friend WithEvents BtnCancel As Button
    Friend WithEvents BtnConfirm As Button
    Friend WithEvents LblForgot As Label
    Friend WithEvents BtnTest As Button
End Class
