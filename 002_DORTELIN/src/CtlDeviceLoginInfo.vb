''' <summary>
''' Collects a device's name, address, port and login credentials, either for adding a new device or
''' for changing a loaded one, and reports the result to its host through events. The host calls
''' SetLang, then sets Action and, for edits, calls LoadDeviceInfo. OK checks the fields, rejects a
''' name already held by G_Devices, and tries a real login with HCLoginDevice. Only a successful
''' login raises DeviceAdded or DeviceModify with the entered values, while Cancel just raises
''' CancelButtonClicked and leaves closing the control to the host.
''' </summary>
Public Class CtlDeviceLoginInfo
    Public Event DeviceAdded(devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event DeviceModify(devInfo As ClsDBDevices.DBDeviceInfo)
    Public Event CancelButtonClicked()

    ''' <summary>
    ''' Button caption for adding. SetLang fills it and the Action setter applies it.
    ''' </summary>
    Private m_StrLangAdd As String

    Private m_StrLangModify As String

    ''' <summary>
    ''' Trimmed name from LoadDeviceInfo. btnOK_Click compares against it so that an edited device
    ''' may keep its own name without failing the duplicate check.
    ''' </summary>
    Private m_LoadedDevName As String = ""

    Private m_Action As ActionEnum
    Public Enum ActionEnum
        AddNew = 0
        Modify = 1
    End Enum

    ''' <summary>
    ''' The setter reads captions that SetLang loads. SetLang also overwrites btnOK.Text, so Action
    ''' must be set after SetLang or the add/modify caption is lost.
    ''' </summary>
    Public Property Action As ActionEnum
        Set(value As ActionEnum)
            m_Action = value
            If m_Action = ActionEnum.AddNew Then
                btnOK.Text = m_StrLangAdd
            ElseIf m_Action = ActionEnum.Modify Then
                btnOK.Text = m_StrLangModify
            End If
        End Set
        Get
            Return m_Action
        End Get
    End Property

    Public Sub LoadDeviceInfo(pointname As String,
                              devicename As String,
                              ip As String, port As Integer, username As String, password As String)
        ' Appends the point name to the localized caption, replacing whatever SetLang put there.
        TpIP.Text = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("tpIP").GetText & pointname
        CTxtDevName.Text = devicename
        ' The If turns a Nothing name into an empty string before Trim is called. The name is
        ' stored trimmed because btnOK_Click compares it with trimmed text.
        m_LoadedDevName = If(devicename, "").Trim
        CTxtIP.Text = ip
        CTxtPort.Text = CStr(port)
        CTxtUsername.Text = username
        CTxtPassword.Text = password
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        If CTxtDevName.Text.Trim = "" Then
            MsgBox(CTxtDevName.CaptionL & G_LangWK.GetUnit("msgs").GetUnit("00023").GetText, vbOKOnly, G_MSG_TITLE)
            CTxtDevName.Focus()
            Exit Sub
        End If

        ' A new device must have an unused name; a modified device may keep its own name.
        If m_Action = ActionEnum.AddNew OrElse CTxtDevName.Text.Trim <> m_LoadedDevName Then
            ' For example, an edit loaded as "Gate1" that still reads "Gate1 " skips this lookup,
            ' because the trimmed texts match. Changing it to "Gate2" is looked up, and it is
            ' refused if another device already has that name.
            If G_Devices.ContainsDeviceName(CTxtDevName.Text.Trim) Then
                MsgBox(G_LangWK.GetUnit("msgs").GetUnit("00024").GetText, vbOKOnly, G_MSG_TITLE)
                CTxtDevName.Focus()
                CTxtDevName.SelectAll()
                Exit Sub
            End If
        End If

        If CTxtIP.Text.Trim = "" Then
            MsgBox(CTxtIP.CaptionL & G_LangWK.GetUnit("msgs").GetUnit("00023").GetText, vbOKOnly, G_MSG_TITLE)
            CTxtIP.Focus()
            Exit Sub
        End If

        ' The parsed value is reused for the login attempt and for the saved DevicePort, so the
        ' text is parsed only once.
        Dim portValue As Integer
        If CTxtPort.Text.Trim = "" OrElse Not Integer.TryParse(CTxtPort.Text.Trim, portValue) Then
            MsgBox(CTxtPort.CaptionL & G_LangWK.GetUnit("msgs").GetUnit("00023").GetText, vbOKOnly, G_MSG_TITLE)
            CTxtPort.Focus()
            Exit Sub
        End If

        ' Username is the last field checked, so an empty password is accepted.
        If CTxtUsername.Text.Trim = "" Then
            MsgBox(CTxtUsername.CaptionL & G_LangWK.GetUnit("msgs").GetUnit("00023").GetText, vbOKOnly, G_MSG_TITLE)
            CTxtUsername.Focus()
            Exit Sub
        End If

        '权限
        Dim rightValid As Integer = -1
        '错误信息
        Dim errmsg As String = ""

        ' At first this holds only the ID returned by the test login. The other fields are filled
        ' in only after that login succeeds.
        Dim devInfo As New ClsDBDevices.DBDeviceInfo
        With devInfo
            ' The port text was parsed into portValue above.
            ' Empty or non-numeric text is rejected there.
            .LoginID = HCLoginDevice(CTxtIP.Text.Trim,
                                     CStr(portValue),
                                     CTxtUsername.Text,
                                     CTxtPassword.Text,
                                     Nothing,
                                     errmsg
                                     )
        End With

        ' A non-negative ID means the login succeeded. The session is logged out at once, and
        ' LoginID is reset to -1, so the event carries the settings and no live connection.
        If devInfo.LoginID >= 0 Then
            If rightValid < 0 Then
                ClsHCNetSDK.NET_DVR_Logout_V30(devInfo.LoginID)

                devInfo.DeviceName = CTxtDevName.Text
                devInfo.DevicePort = portValue
                devInfo.DeviceIP = CTxtIP.Text.Trim
                devInfo.UserName = CTxtUsername.Text
                devInfo.Password = CTxtPassword.Text
                devInfo.LoginID = -1

                If Me.Action = ActionEnum.AddNew Then
                    RaiseEvent DeviceAdded(devInfo)
                ElseIf Me.Action = ActionEnum.Modify Then
                    RaiseEvent DeviceModify(devInfo)
                End If
            End If
        Else
            ' On a failed login, the text that HCLoginDevice wrote into errmsg is shown, no event
            ' is raised, and the entered values stay for correction.
            MessageBox.Show(errmsg, ModMain.G_MSG_TITLE)
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        RaiseEvent CancelButtonClicked()
    End Sub

    ''' <summary>
    ''' Fills the add/modify captions that the Action setter depends on, so it has to run before
    ''' Action is assigned.
    ''' </summary>
    Public Sub SetLang()
        m_StrLangAdd = G_LangWK.GetUnit("commons").GetUnit("add").GetText
        m_StrLangModify = G_LangWK.GetUnit("commons").GetUnit("modify").GetText
        CTxtDevName.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("ctxtDevName").GetText
        CTxtIP.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("ctxtIP").GetText
        CTxtPort.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("ctxtPort").GetText
        CTxtUsername.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("ctxtUsername").GetText
        CTxtPassword.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("ctxtPassword").GetText
        ChkTLS.Text = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("ChkTLS").GetText
        btnOK.Text = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("btnOK").GetText
        btnCancel.Text = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("btnCancel").GetText
        TpIP.Text = G_LangWK.GetUnit("controls").GetUnit("CtlDeviceLoginInfo").GetUnit("tpIP").GetText
    End Sub
End Class
