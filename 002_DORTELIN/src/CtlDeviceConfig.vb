''' <summary>
''' A user control that groups the device info, network, date/time and XML panels and passes each of
''' them the current login or device record. Setting LoginID loads every panel from the live device,
''' while setting Device fills the info, network and date/time panels from a stored record instead.
''' Apply writes back only the panel on the selected tab. The shared helpers copy a structure into
''' unmanaged memory, call the SDK's get or set config, copy the result back on success, and show
''' the SDK's error text on failure.
''' </summary>
Public Class CtlDeviceConfig
    Private m_LoginID As Integer
    Public Property LoginID() As Integer
        Get
            Return m_LoginID
        End Get
        Set(ByVal value As Integer)
            m_LoginID = value
            ' The ID is stored even when negative, but only a non-negative ID loads the panels, so
            ' -1 leaves them showing their previous data. Only this path passes the login to the
            ' XML panel.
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
            ' A record whose DeviceID is below zero is stored without loading any panel.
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
        ' Only the info and network tabs have an apply action, so pressing Apply on any other tab
        ' does nothing.
        If Me.TabDeviceConfig.SelectedTab Is Me.TpDeviceInfo Then
            Me.CtlDeviceInfo1.ApplyDeviceInfo(m_LoginID)
        ElseIf Me.TabDeviceConfig.SelectedTab Is Me.TpDeviceNetwork Then
            Me.CtlDeviceNetwork1.ApplyDeviceNetwork(m_LoginID)
        End If
    End Sub
    ''' <summary>
    ''' Reads a parameter structure of a logged-in device through the SDK (the caller sets its dwSize);
    ''' the SDK's message is shown when it fails. Shared by the info and network tabs.
    ''' </summary>
    Friend Shared Function GetDVRConfig(Of T As Structure)(loginID As Integer, command As UInteger, ByRef cfg As T) As Boolean
        Dim dwReturn As UInteger = 0
        ' The same size goes to the SDK as the buffer length, and StructureToPtr copies the
        ' caller's fields, such as dwSize, into the buffer first.
        Dim dwSize As Integer = Runtime.InteropServices.Marshal.SizeOf(cfg)
        Dim ptrCfg As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(dwSize)
        Runtime.InteropServices.Marshal.StructureToPtr(cfg, ptrCfg, False)
        Dim res As Boolean = ClsHCNetSDK.NET_DVR_GetDVRConfig(loginID, command, -1, ptrCfg, CUInt(dwSize), dwReturn)
        If res Then
            ' cfg is overwritten only on success, so after a failure the caller keeps its original
            ' structure.
            cfg = CType(Runtime.InteropServices.Marshal.PtrToStructure(ptrCfg, GetType(T)), T)
        Else
            ShowLastError()
        End If
        Runtime.InteropServices.Marshal.FreeHGlobal(ptrCfg)
        Return res
    End Function

    ''' <summary>
    ''' Writes a parameter structure back to a logged-in device; the SDK's message is shown when it fails.
    ''' </summary>
    Friend Shared Function SetDVRConfig(Of T As Structure)(loginID As Integer, command As UInteger, cfg As T) As Boolean
        Dim dwSize As Integer = Runtime.InteropServices.Marshal.SizeOf(cfg)
        Dim ptrCfg As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(dwSize)
        Runtime.InteropServices.Marshal.StructureToPtr(cfg, ptrCfg, False)
        Dim res As Boolean = ClsHCNetSDK.NET_DVR_SetDVRConfig(loginID, command, -1, ptrCfg, CUInt(dwSize))
        If Not res Then ShowLastError()
        Runtime.InteropServices.Marshal.FreeHGlobal(ptrCfg)
        Return res
    End Function

    Private Shared Sub ShowLastError()
        ' The SDK's last error code is turned into its message text, which is read as an ANSI
        ' string.
        Dim iErr As Integer = CInt(ClsHCNetSDK.NET_DVR_GetLastError())
        MessageBox.Show(Runtime.InteropServices.Marshal.PtrToStringAnsi(ClsHCNetSDK.NET_DVR_GetErrorMsg(iErr)))
    End Sub
End Class
