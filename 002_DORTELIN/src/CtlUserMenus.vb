' Turns left clicks on four picture buttons into one event that names the chosen user action, and
' sets the first button's caption from the language units.
Imports SysAppCtl.CtlPicButton

Public Class CtlUserMenus
    Public Enum UserMenusClickEnum
        UserList
        UserAdd
        UserUpdate
        UserDelete
    End Enum

    Public Event UserMenuClickedEvent(ByVal menu As UserMenusClickEnum)

    Private Sub CtlPicButton1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CtlPicButton4.MouseClick, CtlPicButton3.MouseClick, CtlPicButton2.MouseClick, CtlPicButton1.MouseClick
		' Only left clicks raise the event; other mouse buttons are ignored.
		If e.Button <> MouseButtons.Left Then Return

		Dim userMenusClick As UserMenusClickEnum
		If sender Is CtlPicButton1 Then
			userMenusClick = UserMenusClickEnum.UserList
		ElseIf sender Is CtlPicButton2 Then
			userMenusClick = UserMenusClickEnum.UserAdd
		ElseIf sender Is CtlPicButton3 Then
			userMenusClick = UserMenusClickEnum.UserUpdate
		ElseIf sender Is CtlPicButton4 Then
			userMenusClick = UserMenusClickEnum.UserDelete
		End If
		' A sender matching none of the four buttons leaves the enum at its default value,
		' UserList.
		RaiseEvent UserMenuClickedEvent(userMenusClick)
    End Sub

    Public Sub SetLang()
		' Only the first button's caption is set here.
		CtlPicButton1.Caption = G_LangWK.GetUnit("controls").GetUnit("ctlusermenus").GetUnit("ctlpicbutton1").GetText()
	End Sub

End Class
