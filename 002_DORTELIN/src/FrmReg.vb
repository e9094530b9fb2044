''' <summary>
''' Runs registration or password recovery around a user-info control, and its properties read and
''' write straight through to that control. The confirm button asks the control to check its input.
''' The control replies through ButtonConfirmEvent, and only an empty error message sets
''' DialogResult to OK, which ends a modal ShowDialog; otherwise the dialog stays open. SetLang
''' picks the title from the current display mode, so set the mode before calling it.
''' </summary>
Public Class FrmReg
    Public Property UserInfo As ClsDBUsers.DBUserInfo
        Get
            Return CtlUserInfo1.UserInfo
        End Get
        Set(value As ClsDBUsers.DBUserInfo)
            CtlUserInfo1.UserInfo = value
            ' Assigning any record always blanks the Password and Answer inputs, whatever the
            ' record holds.
            CtlUserInfo1.Password = ""
            CtlUserInfo1.Answer = ""
        End Set
    End Property
    Public Property UserInfoDisplayMode() As CtlUserInfo.UserInfoDisplayModeEnum
        Get
            Return CtlUserInfo1.UserInfoDisplayMode
        End Get
        Set(value As CtlUserInfo.UserInfoDisplayModeEnum)
            CtlUserInfo1.UserInfoDisplayMode = value
        End Set
    End Property
    Public Property Username As String
        Get
            Return CtlUserInfo1.Username
        End Get
        Set(value As String)
            CtlUserInfo1.Username = value
        End Set
    End Property
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub BtnConfirm_Click(sender As Object, e As EventArgs) Handles BtnConfirm.Click
        CtlUserInfo1.ConfirmClick()
    End Sub

    Private Sub CtlUserInfo1_ButtonConfirmEvent(userinfo As ClsDBUsers.DBUserInfo, errorMsg As String) Handles CtlUserInfo1.ButtonConfirmEvent
        If (String.IsNullOrEmpty(errorMsg)) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub

    Public Sub SetLang()
        ' Forgot mode gets the forgot title, and every other mode falls back to the register
        ' title.
        If CtlUserInfo1.UserInfoDisplayMode = CtlUserInfo.UserInfoDisplayModeEnum.Forgot Then
            Me.Text = "DORTELIN-" & G_LangWK.GetUnit("commons").GetUnit("forgot").GetText()
        Else
            Me.Text = "DORTELIN-" & G_LangWK.GetUnit("commons").GetUnit("register").GetText()
        End If

        CtlUserInfo1.SetLang()
        BtnConfirm.Text = G_LangWK.GetUnit("commons").GetUnit("confirm").GetText()
        BtnCancel.Text = G_LangWK.GetUnit("commons").GetUnit("cancel").GetText()
    End Sub
End Class
