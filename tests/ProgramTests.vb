Imports System.IO
Imports DORTELIN
Imports SysAppCtl
Imports Xunit

''' <summary>
''' The start and system jobs, from Sub Main as a user works them: first start, login, register,
''' forgot password, log off, users, language.
''' </summary>
Public Class ProgramTests
    ''' <summary>
    ''' Every test here logs in as the superuser "dortelin" with this password, either through
    ''' LogInAs or by filling the login window directly.
    ''' </summary>
    Private Const SUPER_PASSWORD As String = "<SUPERUSER_PASSWORD>"

    ''' <summary>
    ''' Two runs of Main on the same data folder: the first creates the database and logs in with
    ''' auto-login checked, and the second has no login step at all, so it only reaches the main
    ''' window if the saved config logs in by itself.
    ''' </summary>
    <Fact>
    Public Sub FirstStartCreatesDatabaseAndTheLoginRemembersTheUser()
        ' NewDataDir points G_DataDirPath at a copy without data.db, so Main must build the
        ' database from the copied table scripts.
        Dim data = NewDataDir()
        ' Filled on the UI thread inside the main-window step and compared only after RunMain has
        ' returned.
        Dim tables As String() = Nothing
        RunMain(60, Steps({
            Function()
                Dim login = Top(Of FrmLogin)()
                If login Is Nothing Then Return False
                Find(Of CtlTextBox)(login, "CTxtUsername").Text = "dortelin"
                Find(Of CtlTextBox)(login, "CTxtPassword").Text = SUPER_PASSWORD
                ' Checking auto-login is what lets the second RunMain reach the main window
                ' without a login step.
                Find(Of CheckBox)(login, "ChkAutoLogin").Checked = True
                Return Click(login, "BtnConfirm")
            End Function,
            OnMain(Sub(m)
                       ' The query is ordered by name, so the array lines up with the sorted list
                       ' compared below.
                       tables = G_DBWorker.GetDataSet("select name from sqlite_master where type='table' order by name").Tables(0).
                           Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToArray()
                       Assert.Equal("DORTELIN", G_APP_NAME.ToUpper())
                   End Sub)}, CloseMain()))
        Assert.True(File.Exists(Path.Combine(data, "data.db")))
        ' The expected list holds nine tables; a missing or extra table fails the comparison.
        Assert.Equal({"dt_config", "dt_devices", "dt_osds", "dt_plan_acts", "dt_plan_dates", "dt_plans", "dt_points", "dt_presets", "dt_users"}, tables)

        ' The next start reads the saved config and logs in by itself: no login window is answered.
        RunMain(60, Steps({OnMain(Sub(m) Assert.Equal("dortelin", G_Config.RememberUid))}, CloseMain()))
    End Sub

    ''' <summary>
    ''' One run of Main goes through registering, a wrong password, an unknown user, forgot password
    ''' and a login with the new password. Each failed login shows a plain MsgBox whose text must
    ''' equal the message unit read from the language database, so the check follows the current
    ''' language.
    ''' </summary>
    <Fact>
    Public Sub RegisterWrongPasswordUnknownUserAndForgotPassword()
        NewDataDir()
        ' The register window is filled the same way for registering and for the forgot-password
        ' path; only the registration step sets the username here.
        Dim fill = Function(reg As FrmReg, pwd As String)
                       Find(Of CtlTextBox)(reg, "CTxtPassword").Text = pwd
                       Find(Of CtlTextBox)(reg, "CTxtPassword1").Text = pwd
                       Find(Of CtlTextBox)(reg, "CTxtQuestion").Text = "pet"
                       Find(Of CtlTextBox)(reg, "CTxtAnswer").Text = "rex"
                       Return Click(reg, "BtnConfirm")
                   End Function
        ' Returns False until the login window is shown; AndAlso keeps Click from being called on
        ' Nothing.
        RunMain(60, Steps({
            Function() Top(Of FrmLogin)() IsNot Nothing AndAlso Click(Top(Of FrmLogin)(), "LblRegister"),
            Function()
                Dim reg = Top(Of FrmReg)()
                If reg Is Nothing Then Return False
                Find(Of CtlTextBox)(reg, "CTxtUsername").Text = "alice"
                ' The password "first1" is the one later replaced through forgot password.
                Return fill(reg, "first1")
            End Function,
            Answer(True),
            LogInAs("alice", "wrong!"),
            CloseMessage(Sub(text) Assert.Equal(G_LangWK.GetUnit("msgs").GetUnit("00007").GetText, text)),
            LogInAs("nobody", "whatever"),
            CloseMessage(Sub(text) Assert.Equal(G_LangWK.GetUnit("msgs").GetUnit("00008").GetText, text)),
            Function()
                ' The login window stays open behind the message box closed in the step before, so
                ' it is used here without waiting for it.
                Find(Of CtlTextBox)(Top(Of FrmLogin)(), "CTxtUsername").Text = "alice"
                Return Click(Top(Of FrmLogin)(), "LblForgot")
            End Function,
            Function() Top(Of FrmReg)() IsNot Nothing AndAlso fill(Top(Of FrmReg)(), "second2"),
            Answer(True),
            LogInAs("alice", "second2"),
            OnMain(Sub(m) Assert.Equal("alice", G_Users.CurrentLoginUser.Username))}, CloseMain()))
    End Sub

    ''' <summary>
    ''' Adds, updates and deletes the user "bobby" through the user-list buttons. After each
    ''' confirm, a step waits on G_Users until the change shows there.
    ''' </summary>
    <Fact>
    Public Sub UsersAreAddedEditedAndDeletedFromTheMainWindow()
        NewDataDir()
        Dim info As CtlUserInfo = Nothing
        ' Waits until the user-list page is in TabUserManager, selects the grid's last row (the
        ' newest user after an add) and clicks the named button; on an empty grid no row is
        ' selected.
        Dim selectLast = Function(button As String) As Func(Of Boolean)
                             Return Function()
                                        Dim grid = G_FormMain.CtlUsers1.CDgvUsers
                                        If Not G_FormMain.TabUserManager.TabPages.Contains(G_FormMain.TpUserList) Then Return False
                                        If grid.Rows.Count > 0 Then grid.Rows(grid.Rows.Count - 1).Selected = True
                                        Return Click(G_FormMain.CtlUsers1.Controls.Find(button, True).First())
                                    End Function
                         End Function
        ' Waits for the user-info page, fills the shared CtlUserInfo through the given action and
        ' clicks the main window's confirm button.
        Dim confirmWhenShown = Function(fill As Action) As Func(Of Boolean)
                                   Return Function()
                                              If Not G_FormMain.TabUserManager.TabPages.Contains(G_FormMain.TpUserInfo) Then Return False
                                              fill()
                                              Return Click(G_FormMain.BtnConfirm)
                                          End Function
                               End Function
        RunMain(60, Steps({
            LogInAs("dortelin", SUPER_PASSWORD),
            OnMain(Sub(m)
                       ' Kept so that the later fill actions can reach the user-info control.
                       info = m.CtlUserInfo1
                       Click(m.CtlMenus1.BtnUserManager)
                   End Sub),
            selectLast("BtnUserAdd"),
            confirmWhenShown(Sub()
                                 info.Username = "bobby"
                                 info.Password = "pw1"
                                 info.Password1 = "pw1"
                                 info.Question = "q"
                                 info.Answer = "a"
                             End Sub),
            Function() G_Users.ContainsUsername("bobby"),
            selectLast("BtnUserUpdate"),
            confirmWhenShown(Sub()
                                 ' Update works on the last row, so the info page must show bobby
                                 ' loaded from that row.
                                 Assert.Equal("bobby", info.Username)
                                 info.Password = "pw2"
                                 info.Password1 = "pw2"
                             End Sub),
            Function() G_Users.GetUserInfo("bobby").Password = "pw2",
            selectLast("BtnUserDelete"),
            confirmWhenShown(Sub() Assert.Equal("bobby", info.Username)),
            CloseMessage(button:="Yes"),
            OnMain(Sub(m) Assert.False(G_Users.ContainsUsername("bobby")))}, CloseMain()))
    End Sub

    ''' <summary>
    ''' Chooses a language in the login window and logs in. It then opens About and logs off back to
    ''' the login window, which must come up with no main window shown. Finally it logs in again.
    ''' </summary>
    <Fact>
    Public Sub LanguageChosenAtLoginSwitchesTextsAndLogOffReturnsToLogin()
        NewDataDir()
        Dim chinese = ""
        RunMain(60, Steps({
            Function()
                Dim login = Top(Of FrmLogin)()
                If login Is Nothing Then Return False
                ' The choice changes the login window's texts at once, so the button text read
                ' next is already in that language.
                Find(Of CtlComboBox)(login, "CCboLang").SelectedIndex = SysLang.ModLang.LangEnum.CN_S
                chinese = Find(Of Button)(login, "BtnConfirm").Text
                ' LogInAs returns a step; calling it here runs it in the same tick, after the
                ' language is chosen.
                Return LogInAs("dortelin", SUPER_PASSWORD)()
            End Function,
            OnMain(Sub(m)
                       ' Remember password was left unchecked, so no password is kept.
                       Assert.Equal("", G_Config.RememberPwd)
                       ' Click only posts the click, so the next step waits until the About page
                       ' is in TabMain.
                       Click(m.CtlMenus1.BtnAbout)
                   End Sub),
            Function()
                ' About shows its page; the status bar shows the date and the disk of the record folder.
                If Not G_FormMain.TabMain.TabPages.Contains(G_FormMain.TpAbout) Then Return False
                Assert.Equal("2.3.1.1", Find(Of Label)(G_FormMain.TpAbout, "LblVersion").Text)
                Dim bar = Find(Of CtlDateTimeCPU)(G_FormMain, "CtlDateTimeCPU1")
                ' Returns False until the status bar shows today's date in yyyy-MM-dd and a
                ' non-empty tooltip on the storage total label.
                Return bar.lblDate.Text = Format(Now, "yyyy-MM-dd") AndAlso bar.ttDateTimeCPU.GetToolTip(bar.LblSTOTotal) <> ""
            End Function,
            OnMain(Sub(m) Click(m.CtlMenus1.BtnLogOff)),
            Answer(True),
            Function() Top(Of FrmLogin)() IsNot Nothing AndAlso Top(Of FrmMain)() Is Nothing,
            LogInAs("dortelin", SUPER_PASSWORD),
            OnMain(Sub(m) Assert.True(m.Visible))}, CloseMain()))
        ' The confirm button's text as captured in CN_S at login.
        Assert.Equal("确定", chinese)
    End Sub
End Class
