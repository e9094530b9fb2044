''' <summary>
''' Turns left clicks on five picture buttons into one event carrying which menu was chosen, so the
''' host reacts to a menu value rather than to the buttons. SetLang fills button captions from the
''' language tree and can be rerun to refresh them.
''' </summary>
Public Class CtlSystemMenus

#Region "声明"
    ''' <summary>
    ''' Members map in order to CtlPicButton1 through CtlPicButton5.
    ''' </summary>
    Public Enum SystemMenusClickEnum
        MonitorPoints
        ClientConfig
        DeviceConfig
        DeviceSearch
        StoragePlan
    End Enum
#End Region

#Region "委托和事件"

    Public Delegate Sub SystemMenuClickedEventEventHandler(ByVal menu As SystemMenusClickEnum)

    ''' <summary>
    ''' Subscribers receive only the menu value, not the sender or mouse details.
    ''' </summary>
    Public Event SystemMenuClickedEvent As SystemMenuClickedEventEventHandler

#End Region

#Region "事件处理"

    ''' <summary>
    ''' One handler serves all five buttons; comparing sender by reference picks the menu value.
    ''' </summary>
    Private Sub CtlPicButton1_MouseClick(sender As Object, e As MouseEventArgs) Handles CtlPicButton1.MouseClick, CtlPicButton2.MouseClick, CtlPicButton3.MouseClick, CtlPicButton4.MouseClick, CtlPicButton5.MouseClick

        Dim menu As SystemMenusClickEnum

        ' Right or middle clicks return early, so no event is raised.
        If e.Button <> MouseButtons.Left Then
            Exit Sub
        End If

        If sender Is CtlPicButton1 Then
            menu = SystemMenusClickEnum.MonitorPoints
        ElseIf sender Is CtlPicButton2 Then
            menu = SystemMenusClickEnum.ClientConfig
        ElseIf sender Is CtlPicButton3 Then
            menu = SystemMenusClickEnum.DeviceConfig
        ElseIf sender Is CtlPicButton4 Then
            menu = SystemMenusClickEnum.DeviceSearch
        ElseIf sender Is CtlPicButton5 Then
            menu = SystemMenusClickEnum.StoragePlan
        End If

        RaiseEvent SystemMenuClickedEvent(menu)

    End Sub
#End Region

#Region "方法"

    ''' <summary>
    ''' Each caption is looked up under controls, then ctlsystemmenus, then the button's name; only
    ''' buttons 1, 2 and 5 are set, so 3 and 4 keep their existing captions.
    ''' </summary>
    Public Sub SetLang()
        Me.CtlPicButton1.Caption = G_LangWK.GetUnit("controls").GetUnit("ctlsystemmenus").GetUnit("CtlPicButton1").GetText
        Me.CtlPicButton2.Caption = G_LangWK.GetUnit("controls").GetUnit("ctlsystemmenus").GetUnit("CtlPicButton2").GetText
        Me.CtlPicButton5.Caption = G_LangWK.GetUnit("controls").GetUnit("ctlsystemmenus").GetUnit("CtlPicButton5").GetText
    End Sub

#End Region

End Class
