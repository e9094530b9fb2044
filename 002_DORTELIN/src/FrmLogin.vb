Imports SysUtility.ModUtility

Public Class FrmLogin
    Inherits Form

#Region "成员变量"
    Dim m_LoginText As String
    Dim m_RegText As String
#End Region

#Region "Load加载"
    Public Sub Init()
        If ExistsFile(Application.StartupPath + "\dev.config") = True Then
            BtnTest.Visible = True
        Else
            BtnTest.Visible = False
        End If

        ' The handler is detached while the list is cleared and refilled, so filling the items
        ' cannot trigger a language switch, a config save and a full relabel of the form once for
        ' every item added.
        RemoveHandler CCboLang.SelectedIndexChanged, AddressOf CCboLang_SelectedIndexChanged
        CCboLang.Items.Clear()
        For Each lang As SysLang.ClsLang In G_LangWK.GetLangs
            CCboLang.AddItem(lang.LangDesc, lang.LangID, -1)
        Next
        AddHandler CCboLang.SelectedIndexChanged, AddressOf CCboLang_SelectedIndexChanged

        ' The handler is attached again before this point, so any selection change made from here
        ' on goes through CCboLang_SelectedIndexChanged, which applies the language and saves it.
        If G_Config.CurrentLangID <> "" Then CCboLang.SelectedIndex = G_Config.CurrentLangID
        ' If nothing was stored or nothing got selected, the first language is used; with an empty
        ' list the index stays negative and no language is applied here.
        If CCboLang.SelectedIndex < 0 Then
            If CCboLang.Items.Count > 0 Then
                CCboLang.SelectedIndex = 0
            End If
        End If

        LblVersionValue.Text = "2.3.1.1"

        ' Both the user name and the password must be stored for either to be restored, so a
        ' remembered name with an empty password leaves the fields blank.
        If G_Config.RememberUid <> "" AndAlso G_Config.RememberPwd <> "" Then
            CtlUserInfo1.Username = G_Config.RememberUid
            CtlUserInfo1.Password = G_Config.RememberPwd
            ' The box is ticked only after the password is filled in: if assigning Password raises
            ' PasswordChangedEvent, its handler clears this box, and ticking it last keeps it
            ' ticked.
            ChkRememberPwd.Checked = True
        End If
        ' Ticking auto-login also ticks remember-password through ChkAutoLogin_CheckedChanged.
        If G_Config.AutoLogin = True Then ChkAutoLogin.Checked = True

    End Sub

    ''' <summary>
    ''' Any mode other than Login is titled as register, the same rule used by the mode-changed
    ''' handler and by SetLang.
    ''' </summary>
    Public Sub SetLoginMode(mode As CtlUserInfo.UserInfoDisplayModeEnum)
        CtlUserInfo1.UserInfoDisplayMode = mode
        If mode = CtlUserInfo.UserInfoDisplayModeEnum.Login Then
            Me.Text = G_APP_NAME + "-" + G_LangWK.GetUnit("commons").GetUnit("login").GetText
        Else
            Me.Text = G_APP_NAME + "-" + G_LangWK.GetUnit("commons").GetUnit("register").GetText
        End If
    End Sub

    ''' <summary>
    ''' The return value only says whether a login attempt was started; success is reported later
    ''' through ButtonConfirmEvent, which sets DialogResult to OK.
    ''' </summary>
    Public Function AutoLogin() As Boolean
        If ChkAutoLogin.Checked = True Then
            CtlUserInfo1.Login()
            Return True
        End If
        Return False
    End Function
#End Region

#Region "事件"
    ''' <summary>
    ''' This handler is where a successful login is committed. With an empty error message in Login
    ''' mode, it stores the user as current, saves the auto-login flag and the credentials, and
    ''' closes the dialog. A non-empty error message does nothing here.
    ''' </summary>
    Private Sub CtlUserInfo1_ButtonConfirmEvent(ByVal userinfo As ClsDBUsers.DBUserInfo, ByVal errorMsg As String) Handles CtlUserInfo1.ButtonConfirmEvent
        If CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Login Then
            If errorMsg = "" Then
                G_Users.CurrentLoginUser = userinfo
                G_Config.AutoLogin = ChkAutoLogin.Checked
                G_Config.RememberUid = CtlUserInfo1.Username
                ' An unticked box stores an empty password, and because Init needs both values,
                ' the user name is then not restored on the next start either.
                G_Config.RememberPwd = If(ChkRememberPwd.Checked, CtlUserInfo1.Password, "")
                G_Config.SaveConfig()
                ' Setting DialogResult on a form shown with ShowDialog closes it, and FormClosing
                ' lets the close through without asking because the result is OK.
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        ElseIf CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Add Then
            ' After a registration made inside the embedded control, the form returns to login
            ' mode with the new name filled in and the password left empty to be typed.
            If errorMsg = "" Then
                ''Reset登录input
                MsgBox(G_LangWK.GetUnit("msgs").GetUnit("00009").GetText)
                SetLoginMode(CtlUserInfo.UserInfoDisplayModeEnum.Login)
                CtlUserInfo1.Username = userinfo.Username
                CtlUserInfo1.Password = ""
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cancel only starts the close; FormClosing then asks for confirmation and may keep the form
    ''' open.
    ''' </summary>
    Private Sub CtlUserInfo1_ButtonCancelEvent() Handles CtlUserInfo1.ButtonCancelEvent
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub CtlUserInfo1_UserInfoDisplayModeChangedEvent(ByVal mode As CtlUserInfo.UserInfoDisplayModeEnum) Handles CtlUserInfo1.UserInfoDisplayModeChangedEvent
        If mode = CtlUserInfo.UserInfoDisplayModeEnum.Login Then
            Me.Text = G_APP_NAME + "-" + G_LangWK.GetUnit("commons").GetUnit("login").GetText
        Else
            Me.Text = G_APP_NAME + "-" + G_LangWK.GetUnit("commons").GetUnit("register").GetText
        End If
    End Sub

    ''' <summary>
    ''' Every close that is not a successful login, from the cancel button or the window's close
    ''' box, asks a yes/no question built from message 00010 with the app name put in place of
    ''' "#x#". Answering No keeps the form open.
    ''' </summary>
    Private Sub FrmLogin_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then
            If SysMsgBox(Replace(G_LangWK.GetUnit("msgs").GetUnit("00010").GetText, "#x#", G_APP_NAME), SysAppCtl.FrmMsgBox.SysMsgBoxStyle.YesNo, G_MSG_TITLE) = SysAppCtl.FrmMsgBox.SysMsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Together with the handler below, this keeps the rule that auto-login implies a remembered
    ''' password. Each handler acts in only one direction, so the two cannot keep triggering each
    ''' other.
    ''' </summary>
    Private Sub ChkRememberPwd_CheckedChanged(sender As Object, e As EventArgs) Handles ChkRememberPwd.CheckedChanged
        If ChkRememberPwd.Checked = False Then ChkAutoLogin.Checked = False
    End Sub
    Private Sub ChkAutoLogin_CheckedChanged(sender As Object, e As EventArgs) Handles ChkAutoLogin.CheckedChanged
        If ChkAutoLogin.Checked = True Then ChkRememberPwd.Checked = True
    End Sub

    ''' <summary>
    ''' Registration also works through a separate FrmReg in Add mode. On OK, the new user name is
    ''' copied into the login fields and the password is cleared.
    ''' </summary>
    Private Sub LblRegister_Click(sender As Object, e As EventArgs) Handles LblRegister.Click
        Dim frmReg1 As New FrmReg
        frmReg1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Add
        frmReg1.SetLang()
        If frmReg1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SysMsgBox(G_LangWK.GetUnit("msgs").GetUnit("00009").GetText, SysAppCtl.FrmMsgBox.SysMsgBoxStyle.OK, G_MSG_TITLE)
            CtlUserInfo1.Username = frmReg1.Username
            CtlUserInfo1.Password = ""
        End If
    End Sub

    ''' <summary>
    ''' Password recovery needs a name that exists in G_Users; otherwise a message is shown and the
    ''' dialog is never opened. FrmReg gets the stored user record in Forgot mode, and on OK the
    ''' password field is cleared so the new one must be typed.
    ''' </summary>
    Private Sub LblForgot_Click(sender As Object, e As EventArgs) Handles LblForgot.Click
        If CtlUserInfo1.Username = "" Then
            SysMsgBox(G_LangWK.GetUnit("msgs").GetUnit("00000").GetText, SysAppCtl.FrmMsgBox.SysMsgBoxStyle.OK, G_MSG_TITLE)
            Exit Sub
        End If
        If Not G_Users.ContainsUsername(CtlUserInfo1.Username) Then
            SysMsgBox(G_LangWK.GetUnit("msgs").GetUnit("00033").GetText, SysAppCtl.FrmMsgBox.SysMsgBoxStyle.OK, G_MSG_TITLE)
            Exit Sub
        End If
        Dim frmReg1 As New FrmReg()
        frmReg1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Forgot
        frmReg1.UserInfo = G_Users.GetUserInfo(CtlUserInfo1.Username)
        frmReg1.SetLang()
        If frmReg1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SysMsgBox(G_LangWK.GetUnit("msgs").GetUnit("00031").GetText, SysAppCtl.FrmMsgBox.SysMsgBoxStyle.OK, G_MSG_TITLE)
            CtlUserInfo1.Password = ""
        End If
    End Sub

    ''' <summary>
    ''' Hover effect shared by both link labels: bold blue while the mouse is over the label,
    ''' regular black after it leaves, with a new Font built each time from the label's current name
    ''' and size.
    ''' </summary>
    Private Sub LblRegister_MouseEnter(sender As Object, e As EventArgs) Handles LblRegister.MouseEnter, LblForgot.MouseEnter
        Dim mFont As Font = New Font(TryCast(sender, Label).Font.Name, TryCast(sender, Label).Font.Size, FontStyle.Bold)
        TryCast(sender, Label).Font = mFont
        TryCast(sender, Label).ForeColor = Color.Blue
    End Sub
    Private Sub LblRegister_MouseLeave(sender As Object, e As EventArgs) Handles LblRegister.MouseLeave, LblForgot.MouseLeave
        Dim mFont As Font = New Font(TryCast(sender, Label).Font.Name, TryCast(sender, Label).Font.Size, FontStyle.Regular)
        TryCast(sender, Label).Font = mFont
        TryCast(sender, Label).ForeColor = Color.Black
    End Sub
    ''' <summary>
    ''' The form's own buttons only forward to the user control, which raises the confirm and cancel
    ''' events handled above.
    ''' </summary>
    Private Sub BtnConfirm_Click(sender As Object, e As EventArgs) Handles BtnConfirm.Click
        CtlUserInfo1.ConfirmClick()
    End Sub
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        CtlUserInfo1.CancelClick()
    End Sub
    ''' <summary>
    ''' The new language goes into G_LangWK at once and is saved to the config before every caption
    ''' is refreshed.
    ''' </summary>
    Private Sub CCboLang_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CCboLang.SelectedIndexChanged
        '切换语言
        G_LangWK.CurrentLangID = CCboLang.SelectedValue
        G_Config.CurrentLangID = CCboLang.SelectedValue
        G_Config.SaveConfig()

        SetLang()
    End Sub
    ''' <summary>
    ''' Besides the form's captions, this resets the globals G_APP_NAME and G_MSG_TITLE, which the
    ''' titles and message boxes here read. It also relabels the user control and the shared wait
    ''' form.
    ''' </summary>
    Private Sub SetLang()
        G_APP_NAME = G_LangWK.GetUnit("commons").GetUnit("dortelin").GetText
        If CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Login Then
            Me.Text = G_APP_NAME + "-" + G_LangWK.GetUnit("commons").GetUnit("login").GetText
        Else
            Me.Text = G_APP_NAME + "-" + G_LangWK.GetUnit("commons").GetUnit("register").GetText
        End If
        ' The title label depends only on the language ID: ID 0 gets one text, while ID 1 and any
        ' other ID share the second text.
        If G_LangWK.CurrentLangID = 0 Then
            LblTitle.Text = "Northwind Technology Group"
        ElseIf G_LangWK.CurrentLangID = 1 Then
            LblTitle.Text = "北风科技集团"
        Else
            LblTitle.Text = "北风科技集团"
        End If

        CCboLang.CaptionL = G_LangWK.GetUnit("commons").GetUnit("lang").GetText
        CtlUserInfo1.SetLang()

        G_MSG_TITLE = G_LangWK.GetUnit("commons").GetUnit("msgtitle").GetText
        G_FormWait.SetLang()

        m_LoginText = G_LangWK.GetUnit("commons").GetUnit("login").GetText
        m_RegText = G_LangWK.GetUnit("commons").GetUnit("register").GetText
        ' The link label offers the mode that is not showing: in Login mode it reads as register,
        ' otherwise as login.
        If CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Login Then
            LblRegister.Text = m_RegText
        Else
            LblRegister.Text = m_LoginText
        End If
        LblForgot.Text = G_LangWK.GetUnit("commons").GetUnit("forgot").GetText
        ChkRememberPwd.Text = G_LangWK.GetUnit("controls").GetUnit("ctluserinfo").GetUnit("ChkRememberPwd").GetText
        ChkAutoLogin.Text = G_LangWK.GetUnit("controls").GetUnit("ctluserinfo").GetUnit("ChkAutoLogin").GetText
        BtnConfirm.Text = G_LangWK.GetUnit("commons").GetUnit("confirm").GetText
        BtnCancel.Text = G_LangWK.GetUnit("commons").GetUnit("cancel").GetText
    End Sub
    ''' <summary>
    ''' Any edit to the password unticks remember-password, and through its handler also auto-login.
    ''' An edited password is therefore not saved unless the box is ticked again.
    ''' </summary>
    Private Sub CtlUserInfo1_PasswordChangedEvent(pwd As String) Handles CtlUserInfo1.PasswordChangedEvent
        If ChkRememberPwd.Checked = True Then ChkRememberPwd.Checked = False
    End Sub

    ''' <summary>
    ''' This button is visible only when Init found the marker file beside the executable.
    ''' </summary>
    Private Sub BtnTest_Click(sender As Object, e As EventArgs) Handles BtnTest.Click
        TestONVIFOSD()
    End Sub

    ''' <summary>
    ''' This method connects to an ONVIF device and deletes every existing on-screen overlay. It
    ''' then creates two plain-text overlays at custom positions, given as fractional x/y values
    ''' with the same font size and colour. The token is left empty for overlays being created.
    ''' </summary>
    Private Sub TestONVIFOSD()
        Dim onvif As New SysONVIF.ClsONVIF("192.168.83.22", "admin", "<password>")
        For Each osd As SysONVIF.MediaConf.ClsOSD.OSDStructure In onvif.MediaConf.OSD.OSDs.Values
            onvif.MediaConf.OSD.DeleteOSD(osd)
        Next

        Dim osdl As New SysONVIF.MediaConf.ClsOSD.OSDStructure
        osdl.Token = ""
        osdl.Type = "Text"

        osdl.Position.Type = "Custom"
        osdl.Position.Pos.x = 0.454545
        osdl.Position.Pos.y = -0.777778

        '遮挡学习ABCDE
        osdl.TextString.Type = "Plain"
        osdl.TextString.FontSize = 32
        osdl.TextString.FontColor.X = 16
        osdl.TextString.FontColor.Y = 128
        osdl.TextString.FontColor.Z = 128
        osdl.TextString.PlainText = "ABCDE"
        onvif.MediaConf.OSD.CreateOSD(osdl)

        Dim osdr As New SysONVIF.MediaConf.ClsOSD.OSDStructure
        osdr.Token = ""
        osdr.Type = "Text"

        osdr.Position.Type = "Custom"
        osdr.Position.Pos.x = -0.573864
        osdr.Position.Pos.y = 0.5

        osdr.TextString.Type = "Plain"
        osdr.TextString.FontSize = 32
        osdr.TextString.FontColor.X = 16
        osdr.TextString.FontColor.Y = 128
        osdr.TextString.FontColor.Z = 128
        osdr.TextString.PlainText = "FGHIJK"
        onvif.MediaConf.OSD.CreateOSD(osdr)
    End Sub

    ''' <summary>
    ''' Builds OSD settings for five text lines, each with enable, content and position fields, and
    ''' sends them both in the query string and as the POST body with a Basic authorization header.
    ''' The server's reply is shown in a message box.
    ''' </summary>
    Private Sub TestCGIOSD()
        Dim http As New SysUtility.ClsHttp
        Dim headers As New Net.WebHeaderCollection
        headers.Add("Authorization", "Basic <credentials>")

        Dim postData As String
        postData = "&OSD.IntervColor=0&OSD.osdColor=128&OSD.enTime=128&OSD.enFrame=128&OSD.timePos=0,0"
        ' Positions step by 50 on both axes, from 50,50 for TEXT0 up to 250,250 for TEXT4.
        postData = postData & "&OSD.TEXT0.enable=1&OSD.TEXT0.Cont=测试字符叠加1&OSD.TEXT0.Pos=50,50"
        postData = postData & "&OSD.TEXT1.enable=1&OSD.TEXT1.Cont=测试字符叠加2&OSD.TEXT1.Pos=100,100"
        postData = postData & "&OSD.TEXT2.enable=1&OSD.TEXT2.Cont=测试字符叠加3&OSD.TEXT2.Pos=150,150"
        postData = postData & "&OSD.TEXT3.enable=1&OSD.TEXT3.Cont=测试字符叠加4&OSD.TEXT3.Pos=200,200"
        postData = postData & "&OSD.TEXT4.enable=1&OSD.TEXT4.Cont=测试字符叠加5&OSD.TEXT4.Pos=250,250"

        MsgBox(http.HttpPost("http://192.168.163.29/cgi-bin/param.cgi?" & "action=update&group=OSD&&channel=0" & postData, "IPC_CGI", "192.168.163.29", "text/html", headers, postData))

    End Sub
#End Region

End Class
