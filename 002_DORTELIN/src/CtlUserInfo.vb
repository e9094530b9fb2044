''' <summary>
''' A user-account panel that switches among viewing, adding, updating, deleting, logging in and
''' password-recovery modes by showing and enabling different input panels. Setting
''' UserInfoDisplayMode lays out the inputs and raises a mode-changed event. Setting UserInfo copies
''' the account's fields into the text boxes. ConfirmClick validates the inputs through
''' CheckUserInfo, carries out the mode's action against G_Users (or against the superuser record
''' when logging in), and reports the outcome through ButtonConfirmEvent. The update, delete and
''' recovery paths all read the record currently held in UserInfo, so it has to be loaded before
''' confirming in those modes.
''' </summary>
Public Class CtlUserInfo

    ''' <summary>
    ''' These values pick which input panels SetUserInfoDisplayMode shows and which text boxes it
    ''' enables, and ConfirmClick and CheckUserInfo branch on the same values.
    ''' </summary>
    Public Enum UserInfoDisplayModeEnum
        Normal = 0
        Add = 1
        Update = 2
        Delete = 3
        Login = 4
        Forgot = 5
    End Enum

    ''' <summary>
    ''' This event is also raised after a validation failure, so a non-empty errorMsg tells handlers
    ''' that the inputs were rejected; userinfo is whatever UserInfo holds at that moment.
    ''' </summary>
    Public Event ButtonConfirmEvent(ByVal userinfo As ClsDBUsers.DBUserInfo, ByVal errorMsg As String)
    Public Event ButtonCancelEvent()
    Public Event UserInfoDisplayModeChangedEvent(ByVal mode As UserInfoDisplayModeEnum)
    Public Event PasswordChangedEvent(ByVal pwd As String)

    ''' <summary>
    ''' This backs UserInfo; ConfirmClick replaces it with the stored record after a successful add
    ''' or login, and with the edited record in update, recovery and delete modes.
    ''' </summary>
    Private m_UserInfo As ClsDBUsers.DBUserInfo
    Public Property UserInfo() As ClsDBUsers.DBUserInfo
        Get
            Return m_UserInfo
        End Get
        Set(ByVal value As ClsDBUsers.DBUserInfo)
            ' The setter copies username, password, question and answer into the text boxes but
            ' leaves the confirm-password box untouched, and assigning Nothing keeps the current
            ' text instead of clearing it.
            m_UserInfo = value
            If Not IsNothing(m_UserInfo) Then
                Username = m_UserInfo.Username
                Password = m_UserInfo.Password
                Question = m_UserInfo.Question
                Answer = m_UserInfo.Answer
            End If
        End Set
    End Property

    Public Property AutoLogin As Boolean

    Public Property RememberPwd As Boolean

    Private m_UserInfoDisplayMode As UserInfoDisplayModeEnum
    Public Property UserInfoDisplayMode() As UserInfoDisplayModeEnum
        Get
            Return m_UserInfoDisplayMode
        End Get
        Set(ByVal value As UserInfoDisplayModeEnum)
            ' The mode is stored before it is applied, so handlers of the mode-changed event
            ' raised inside SetUserInfoDisplayMode already read the new value.
            m_UserInfoDisplayMode = value
            SetUserInfoDisplayMode(m_UserInfoDisplayMode)
        End Set
    End Property

    Public Sub Init()
        ' This goes through the property setter, so the panels are laid out and the mode-changed
        ' event fires even if the mode was already Normal.
        UserInfoDisplayMode = UserInfoDisplayModeEnum.Normal
    End Sub

    Public Sub SetLang()
        ' Captions come from the shared language tree; the first four use common labels, while the
        ' confirm-password caption comes from a unit belonging to this control.
        CTxtUsername.CaptionL = G_LangWK.GetUnit("commons").GetUnit("username").GetText
        CTxtPassword.CaptionL = G_LangWK.GetUnit("commons").GetUnit("password").GetText
        CTxtQuestion.CaptionL = G_LangWK.GetUnit("commons").GetUnit("question").GetText
        CTxtAnswer.CaptionL = G_LangWK.GetUnit("commons").GetUnit("answer").GetText
        CTxtPassword1.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctluserinfo").GetUnit("CTxtPassword1").GetText
    End Sub

    ''' <summary>
    ''' All four optional panels are hidden first, so each case only lists what to show, and the
    ''' username panel is never hidden. Text boxes a case does not mention keep their previous
    ''' enabled state; for example, Login leaves question and answer as they were, but their panels
    ''' stay hidden.
    ''' </summary>
    Private Sub SetUserInfoDisplayMode(ByVal mode As UserInfoDisplayModeEnum)

        PlPassword.Visible = False
        PlPassword1.Visible = False
        PlQuestion.Visible = False
        PlAnswer.Visible = False

        Select Case mode
            ' Normal is read-only: every field is shown and none is editable.
            Case UserInfoDisplayModeEnum.Normal
                PlPassword.Visible = True
                PlPassword1.Visible = True
                PlQuestion.Visible = True
                PlAnswer.Visible = True
                CTxtUsername.Enabled = False
                CTxtPassword.Enabled = False
                CTxtPassword1.Enabled = False
                CTxtQuestion.Enabled = False
                CTxtAnswer.Enabled = False
            Case UserInfoDisplayModeEnum.Add
                PlPassword.Visible = True
                PlPassword1.Visible = True
                PlQuestion.Visible = True
                PlAnswer.Visible = True
                CTxtUsername.Enabled = True
                CTxtPassword.Enabled = True
                CTxtPassword1.Enabled = True
                CTxtQuestion.Enabled = True
                CTxtAnswer.Enabled = True
            ' Update locks only the username, which ConfirmClick later uses to identify the record
            ' being saved.
            Case UserInfoDisplayModeEnum.Update
                PlPassword.Visible = True
                PlPassword1.Visible = True
                PlQuestion.Visible = True
                PlAnswer.Visible = True
                CTxtUsername.Enabled = False
                CTxtPassword.Enabled = True
                CTxtPassword1.Enabled = True
                CTxtQuestion.Enabled = True
                CTxtAnswer.Enabled = True
            ' Delete shows just the username and password, both locked, so the user only confirms
            ' the loaded account.
            Case UserInfoDisplayModeEnum.Delete
                PlPassword.Visible = True
                CTxtUsername.Enabled = False
                CTxtPassword.Enabled = False
                CTxtPassword1.Enabled = False
            ' Login shows an editable username and password and disables the confirm box.
            Case UserInfoDisplayModeEnum.Login
                PlPassword.Visible = True
                CTxtUsername.Enabled = True
                CTxtPassword.Enabled = True
                CTxtPassword1.Enabled = False
            ' Forgot shows the stored question read-only and asks for the answer plus a new
            ' password typed twice.
            Case UserInfoDisplayModeEnum.Forgot
                PlPassword.Visible = True
                PlPassword1.Visible = True
                PlQuestion.Visible = True
                PlAnswer.Visible = True
                CTxtUsername.Enabled = False
                CTxtPassword.Enabled = True
                CTxtPassword1.Enabled = True
                CTxtQuestion.Enabled = False
                CTxtAnswer.Enabled = True
        End Select

        ' The panels are raised in this fixed sequence whatever the mode, giving them the same
        ' relative z-order each time, before the height is reset and listeners are notified.
        PlUsername.BringToFront()
        PlPassword.BringToFront()
        PlPassword1.BringToFront()
        PlQuestion.BringToFront()
        PlAnswer.BringToFront()
        Height = 0

        RaiseEvent UserInfoDisplayModeChangedEvent(mode)
    End Sub

    ''' <summary>
    ''' The five text properties trim on read but store the value as given on write, so setting "
    ''' bob " reads back as "bob". CheckUserInfo reads the boxes directly, so its empty checks see
    ''' untrimmed text.
    ''' </summary>
    Public Property Username() As String
        Get
            Return Trim(CTxtUsername.Text)
        End Get
        Set(ByVal value As String)
            CTxtUsername.Text = value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return Trim(CTxtPassword.Text)
        End Get
        Set(ByVal value As String)
            CTxtPassword.Text = value
        End Set
    End Property

    Public Property Password1() As String
        Get
            Return Trim(CTxtPassword1.Text)
        End Get
        Set(ByVal value As String)
            CTxtPassword1.Text = value
        End Set
    End Property

    Public Property Question() As String
        Get
            Return Trim(CTxtQuestion.Text)
        End Get
        Set(ByVal value As String)
            CTxtQuestion.Text = value
        End Set
    End Property

    Public Property Answer() As String
        Get
            Return Trim(CTxtAnswer.Text)
        End Get
        Set(ByVal value As String)
            CTxtAnswer.Text = value
        End Set
    End Property

    ''' <summary>
    ''' This runs the same confirm path as the button, so its effect depends on whichever mode is
    ''' currently set.
    ''' </summary>
    Public Sub Login()
        ConfirmClick()
    End Sub

    ''' <summary>
    ''' Inputs are validated first; on failure the error is shown and the confirm event still fires
    ''' with that message. On success the mode decides the action, and the early exits (cancelled
    ''' delete, failed delete, rejected login) raise no event.
    ''' </summary>
    Public Sub ConfirmClick()
        Dim errMsg As String = String.Empty
        If CheckUserInfo(errMsg) Then
            ' The new record gets UserID -1 before AddUser, and after a successful add UserInfo is
            ' reloaded by username so it holds the stored record. If AddUser fails, UserInfo is
            ' unchanged and the event still fires.
            If UserInfoDisplayMode = UserInfoDisplayModeEnum.Add Then
                Dim newUserInfo As New ClsDBUsers.DBUserInfo
                newUserInfo.UserID = -1
                newUserInfo.Username = Username
                newUserInfo.Password = Password
                newUserInfo.Question = Question
                newUserInfo.Answer = Answer
                If G_Users.AddUser(newUserInfo) Then
                    UserInfo = G_Users.GetUserInfo(Username)
                End If
            ElseIf UserInfoDisplayMode = UserInfoDisplayModeEnum.Update OrElse UserInfoDisplayMode = UserInfoDisplayModeEnum.Forgot Then
                ' Update and Forgot write the trimmed inputs into the current record before
                ' saving, then hand it back to UserInfo, which rewrites the text boxes with those
                ' trimmed values.
                Dim curUserInfo As ClsDBUsers.DBUserInfo = UserInfo
                curUserInfo.Username = Username
                curUserInfo.Password = Password
                curUserInfo.Question = Question
                curUserInfo.Answer = Answer
                UserInfo = curUserInfo
                If G_Users.UpdateUser(curUserInfo) Then
                    curUserInfo = G_Users.GetUserInfo(Username)
                End If
            ElseIf UserInfoDisplayMode = UserInfoDisplayModeEnum.Delete Then
                ' The #x# placeholder in the language message is replaced by the username, and any
                ' answer other than Yes abandons the delete without raising an event.
                If MsgBox(Replace(G_LangWK.GetUnit("msgs").GetUnit("00006").GetText, "#x#", Username), MsgBoxStyle.YesNo, G_MSG_TITLE) <> MsgBoxResult.Yes Then
                    Exit Sub
                End If
                Dim curUserInfo As ClsDBUsers.DBUserInfo = UserInfo
                curUserInfo.Username = Username
                curUserInfo.Password = Password
                UserInfo = curUserInfo
                If Not G_Users.DeleteUser(curUserInfo) Then
                    Exit Sub
                End If
            ElseIf UserInfoDisplayMode = UserInfoDisplayModeEnum.Login Then
                ' The superuser is checked first: a matching username with either accepted
                ' password logs in, and the entered password then replaces the superuser's stored
                ' one. Any other name must exist in G_Users and its stored password must equal the
                ' trimmed input; unknown names and wrong passwords show different messages and
                ' exit.
                If Username = G_SuperUser.Username AndAlso (Password = "<SUPERUSER_PASSWORD>" OrElse Password = G_SuperUser.Password) Then
                    G_SuperUser.Password = Password
                    UserInfo = G_SuperUser
                ElseIf G_Users.ContainsUsername(Username) Then
                    Dim loginUserInfo As ClsDBUsers.DBUserInfo
                    loginUserInfo = G_Users.GetUserInfo(Username)

                    Dim errMsg1 As String = G_LangWK.GetUnit("msgs").GetUnit("00007").GetText
                    If loginUserInfo.Password <> Password Then
                        MsgBox(errMsg1, MsgBoxStyle.Exclamation, G_MSG_TITLE)
                        Exit Sub
                    Else
                        UserInfo = loginUserInfo
                    End If
                Else
                    MsgBox(G_LangWK.GetUnit("msgs").GetUnit("00008").GetText, MsgBoxStyle.Exclamation, G_MSG_TITLE)
                    Exit Sub
                End If
            End If
        Else
            MsgBox(errMsg, MsgBoxStyle.Exclamation, G_MSG_TITLE)
        End If
        RaiseEvent ButtonConfirmEvent(UserInfo, errMsg)
    End Sub

    Public Sub CancelClick()
        RaiseEvent ButtonCancelEvent()
    End Sub

    ''' <summary>
    ''' Every failing rule is added to errorMsg, joined by line breaks, and the result is True only
    ''' when nothing was collected. In Add mode with an empty username and password, errorMsg holds
    ''' message 00000, a CrLf, then 00003, followed by the confirm, question and answer messages if
    ''' those boxes are empty too.
    ''' </summary>
    Public Function CheckUserInfo(ByRef errorMsg As String) As Boolean
        errorMsg = ""

        ' An empty box gives message 00000; otherwise the trimmed length must reach 5, so " abcd "
        ' fails with message 00001 whose #x# becomes 5.
        If String.IsNullOrEmpty(CTxtUsername.Text) Then
            errorMsg = G_LangWK.GetUnit("msgs").GetUnit("00000").GetText
        ElseIf Len(Trim(CTxtUsername.Text)) < 5 Then
            ' TR: username must have at least 5 characters
            errorMsg = Replace(G_LangWK.GetUnit("msgs").GetUnit("00001").GetText, "#x#", "5")
        End If

        ' In Delete mode an existing username returns True at once, skipping the remaining rules
        ' and any username message set above, while an unknown username falls through to the other
        ' rules.
        If UserInfoDisplayMode = UserInfoDisplayModeEnum.Delete AndAlso G_Users.ContainsUsername(CTxtUsername.Text) Then
            Return True
        Else
            If UserInfoDisplayMode = UserInfoDisplayModeEnum.Add AndAlso G_Users.ContainsUsername(CTxtUsername.Text) Then
                errorMsg = errorMsg & IIf(String.IsNullOrEmpty(errorMsg), "", vbCrLf) & G_LangWK.GetUnit("msgs").GetUnit("00002").GetText  'TR: the user exists.
            End If
            If String.IsNullOrEmpty(CTxtPassword.Text) Then
                errorMsg = errorMsg & IIf(String.IsNullOrEmpty(errorMsg), "", vbCrLf) & G_LangWK.GetUnit("msgs").GetUnit("00003").GetText  'TR: password can't be empty
            End If

            If UserInfoDisplayMode = UserInfoDisplayModeEnum.Add OrElse UserInfoDisplayMode = UserInfoDisplayModeEnum.Update OrElse UserInfoDisplayMode = UserInfoDisplayModeEnum.Forgot Then

                ' Both confirm checks also require PlPassword1 to be visible, which
                ' SetUserInfoDisplayMode arranges for all three of these modes, and the comparison
                ' uses the untrimmed text.
                If PlPassword1.Visible AndAlso String.IsNullOrEmpty(CTxtPassword1.Text) Then
                    errorMsg = errorMsg & IIf(String.IsNullOrEmpty(errorMsg), "", vbCrLf) & G_LangWK.GetUnit("msgs").GetUnit("00004").GetText   'TR: confirm password can't be empty
                End If
                If PlPassword1.Visible AndAlso CTxtPassword.Text <> CTxtPassword1.Text Then
                    errorMsg = errorMsg & IIf(String.IsNullOrEmpty(errorMsg), "", vbCrLf) & G_LangWK.GetUnit("msgs").GetUnit("00005").GetText  'TR: the two password is not equal.
                End If

                If String.IsNullOrEmpty(CTxtQuestion.Text) Then
                    errorMsg = errorMsg & IIf(String.IsNullOrEmpty(errorMsg), "", vbCrLf) & G_LangWK.GetUnit("msgs").GetUnit("00029").GetText  'TR: question can't be empty
                End If

                If String.IsNullOrEmpty(CTxtAnswer.Text) Then
                    errorMsg = errorMsg & IIf(String.IsNullOrEmpty(errorMsg), "", vbCrLf) & G_LangWK.GetUnit("msgs").GetUnit("00030").GetText  'TR: answer can't be empty
                End If

            End If

            ' Recovery compares the typed answer, untrimmed, with the answer of the record in
            ' UserInfo, so UserInfo must hold the account being recovered.
            If UserInfoDisplayMode = UserInfoDisplayModeEnum.Forgot AndAlso CTxtAnswer.Text <> UserInfo.Answer Then
                errorMsg = errorMsg & IIf(String.IsNullOrEmpty(errorMsg), "", vbCrLf) & G_LangWK.GetUnit("msgs").GetUnit("00032").GetText  'TR: the answer is wrong
            End If

            If String.IsNullOrEmpty(errorMsg) Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

    Private Sub CTxtPassword_TextChanged(sender As Object, e As EventArgs) Handles CTxtPassword.TextChanged
        ' This forwards the full password text on every change, including changes made through the
        ' Password or UserInfo setters.
        RaiseEvent PasswordChangedEvent(CTxtPassword.Text)
    End Sub
End Class
