Public Class CtlDeviceConfig
    Private m_LoginID As Integer
    Public Property LoginID() As Integer
        Get
            Return m_LoginID
        End Get
        Set(ByVal value As Integer)
            m_LoginID = value
            ' A negative value is still stored but leaves every tab unchanged; only this path
            ' gives the XML tab its login.
            If m_LoginID >= 0 Then
                Me.CtlDeviceInfo1.LoadDeviceConfig(m_LoginID)
                Me.CtlDeviceNetwork1.LoadDeviceNetwork(m_LoginID)
                Me.CtlDeviceDateTime1.LoadDeviceTime(m_LoginID)
                Me.CtlDeviceXML1.LoginID = m_LoginID
            End If
        End Set
    End Property
    Private m_DeviceID As Integer
    Public Property DeviceID() As Integer
        Get
            Return m_DeviceID
        End Get
        Set(ByVal value As Integer)
            m_DeviceID = value
        End Set
    End Property

    Private m_Device As ClsDBDevices.DBDeviceInfo
    Public Property Device() As ClsDBDevices.DBDeviceInfo
        Get
            Return m_Device
        End Get
        Set(ByVal value As ClsDBDevices.DBDeviceInfo)
            m_Device = value
            ' A stored record fills three tabs; the XML tab keeps whatever login it had before.
            If m_Device.DeviceID >= 0 Then
                Me.CtlDeviceInfo1.LoadDeviceInfo(m_Device)
                Me.CtlDeviceNetwork1.LoadDeviceNetwork(m_Device)
                Me.CtlDeviceDateTime1.LoadDeviceTime(m_Device)
            End If
        End Set
    End Property


    Public Sub Init()
        Me.CtlDeviceInfo1.Init()
        Me.CtlDeviceNetwork1.Init()
    End Sub

    Private Sub BtnApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnApply.Click
        ' Only the info and network tabs are saved; the other tabs do nothing here. Both save
        ' through m_LoginID.
        If Me.TabDeviceConfig.SelectedTab Is Me.TpDeviceInfo Then
            Me.CtlDeviceInfo1.ApplyDeviceInfo(m_LoginID)
        ElseIf Me.TabDeviceConfig.SelectedTab Is Me.TpDeviceNetwork Then
            Me.CtlDeviceNetwork1.ApplyDeviceNetwork(m_LoginID)
        End If
    End Sub
End Class
