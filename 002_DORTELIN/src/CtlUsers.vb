' A user-list control that shows the rows of G_Users.UsersDT in a grid, decoding the name and
' password columns from Base64. Later edits reach the grid through UpdateUser and DeleteUser
' without a reload. The add, update and delete labels and buttons just raise UserButtonClickEvent
' with the matching enum value, so the actual work is left to whoever handles that event.
' Selection is read and set by user ID, and SetLang fills the header and button texts from
' G_LangWK.
Imports SysUtility

Public Class CtlUsers
    Public Enum UserButtonClickEnum
        UserAdd
        UserUpdate
        UserDelete
    End Enum

    Public Event UserButtonClickEvent(ByVal button As UserButtonClickEnum)
    ''' <summary>
    ''' Reading returns the user ID cell of the first selected row, or -1 when nothing is selected.
    ''' Setting clears the selection and then selects the first row whose ID matches, leaving
    ''' nothing selected if no ID matches.
    ''' </summary>
    Public Property CurrentSelectedUserID As Integer
        Get
            If (CDgvUsers.SelectedRows.Count > 0) Then
                Return CDgvUsers.SelectedRows(0).Cells(ColUserID.Name).Value
            Else
                Return -1
            End If
        End Get
        Set(ByVal value As Integer)
            CDgvUsers.ClearSelection()
            For Each row As DataGridViewRow In CDgvUsers.Rows
                If (CInt(row.Cells(ColUserID.Name).Value) = value) Then
                    row.Selected = True
                    Exit Property
                End If
            Next
        End Set
    End Property
    Public ReadOnly Property CurrentSelectedUserInfo As ClsDBUsers.DBUserInfo
        Get
            If (CDgvUsers.SelectedRows.Count > 0) Then
                ' The lookup uses the name as shown in the grid, which LoadUsers has already
                ' decoded from Base64.
                Dim username As String = clsUtility.DBStr2Disp(CDgvUsers.SelectedRows(0).Cells(ColUsername.Name).Value)
                Return G_Users.GetUserInfo(username)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Sub LoadUsers()
        ' Clearing first keeps a repeat call from duplicating rows. Serial numbers follow the row
        ' index plus one, so index 0 shows "1".
        CDgvUsers.Rows.Clear()
        For Each row As DataRow In G_Users.UsersDT.Rows
            Dim ind As Integer = CDgvUsers.Rows.Add
            With CDgvUsers.Rows(ind)
                .Cells(ColSerialNumber.Name).Value = CStr(ind + 1)
                .Cells(ColUserID.Name).Value = clsUtility.DBStr2Disp(row.Item("user_id"))
                .Cells(ColUsername.Name).Value = clsUtility.Base64ToStr(clsUtility.DBStr2Disp(row.Item("user_name")))
                .Cells(ColPassword.Name).Value = clsUtility.Base64ToStr(clsUtility.DBStr2Disp(row.Item("user_pwd")))
            End With
        Next
    End Sub
    ''' <summary>
    ''' Edits the row with the same ID in place. If no row has that ID, the user is appended as a
    ''' new row with the next serial number, so this also covers a newly added user.
    ''' </summary>
    Public Sub UpdateUser(ByVal userinfo As ClsDBUsers.DBUserInfo)
        For Each dgvr As DataGridViewRow In CDgvUsers.Rows
            If (CInt(dgvr.Cells(ColUserID.Name).Value) = userinfo.UserID) Then
                dgvr.Cells(ColUsername.Name).Value = userinfo.Username
                dgvr.Cells(ColPassword.Name).Value = userinfo.Password
                Exit Sub
            End If
        Next
        Dim ind As Integer = CDgvUsers.Rows.Add
        With CDgvUsers.Rows(ind)
            .Cells(ColSerialNumber.Name).Value = CStr(ind + 1)
            .Cells(ColUserID.Name).Value = CStr(userinfo.UserID)
            .Cells(ColUsername.Name).Value = userinfo.Username
            .Cells(ColPassword.Name).Value = userinfo.Password
        End With
    End Sub
    Public Sub DeleteUser(ByVal userinfo As ClsDBUsers.DBUserInfo)
        For Each dgvr As DataGridViewRow In CDgvUsers.Rows
            If (CInt(dgvr.Cells(ColUserID.Name).Value) = userinfo.UserID) Then
                CDgvUsers.Rows.Remove(dgvr)
                ' Leaving at once stops the loop from going on over the row collection it has just
                ' changed.
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each handler is wired to both a label and a button, so clicking either one raises the same
    ''' event value.
    ''' </summary>
    Private Sub LblUserAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblUserAdd.Click, BtnUserAdd.Click
        RaiseEvent UserButtonClickEvent(UserButtonClickEnum.UserAdd)
    End Sub

    Private Sub LblUserUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblUserUpdate.Click, BtnUserUpdate.Click
        RaiseEvent UserButtonClickEvent(UserButtonClickEnum.UserUpdate)
    End Sub

    Private Sub LblUserDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblUserDelete.Click, BtnUserDelete.Click
        RaiseEvent UserButtonClickEvent(UserButtonClickEnum.UserDelete)
    End Sub
    Public Sub SetLang()
        ' Each text is taken from the "commons" unit of G_LangWK.
        ColSerialNumber.HeaderText = G_LangWK.GetUnit("commons").GetUnit("SerialNumber").GetText
        ColUsername.HeaderText = G_LangWK.GetUnit("commons").GetUnit("username").GetText

        BtnUserAdd.Text = G_LangWK.GetUnit("commons").GetUnit("add").GetText
        BtnUserUpdate.Text = G_LangWK.GetUnit("commons").GetUnit("update").GetText
        BtnUserDelete.Text = G_LangWK.GetUnit("commons").GetUnit("delete").GetText
    End Sub

End Class
