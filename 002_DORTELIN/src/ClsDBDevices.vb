Imports SysDBLib
Imports DORTELIN.ClsHCNetSDK
Imports SysONVIF
Imports SysUtility

''' <summary>
''' Keeps the device list in two forms. Callers use a dictionary of DBDeviceInfo keyed by device
''' name, while the dt_devices DataTable, keyed by device_id, is used for persistence. SaveDevices
''' copies the dictionary back into the table.
''' </summary>
Public Class ClsDBDevices

    ''' <summary>
    ''' Per-device record. Only the name, ids, address, port and credentials are loaded from or
    ''' saved to dt_devices; this class does not fill the other fields.
    ''' </summary>
    Public Class DBDeviceInfo
        Public nListNum As Integer
        Public LoginID As Integer
        Public DeviceID As Integer
        Public DeviceName As String
        Public DeviceIP As String
        Public DevicePort As Integer
        Public UserName As String
        Public Password As String

        Public TotalChannel As Integer
        Public SerialID As Byte
        Public ServerIP As String
        Public ServerPort As Integer
        Public SerialNumber As String
        Public PointID As Integer

        Public Channel As Integer
        Public DeviceInfoV40 As NET_DVR_DEVICEINFO_V40
        Public ChannelInfo As NET_DVR_IPCHANINFO
        Public ONVIF As ClsONVIF

        Public DisplayBufNum As Integer
    End Class

    ''' <summary>
    ''' Device objects keyed by DeviceName. SaveDevices rebuilds this dictionary from the current
    ''' names.
    ''' </summary>
    Private m_Devices As Dictionary(Of String, DBDeviceInfo)
    Private m_DevicesDT As DataTable
    ''' <summary>
    ''' Same-schema clone of m_DevicesDT holding copies of rows removed since the last save, so that
    ''' SaveDevices can delete them from the database.
    ''' </summary>
    Private m_DevicesDTDelete As DataTable
    Private Enum DeviceDataColumnsEnum
        device_name
        device_id
        point_id
        device_ip
        device_port
        username
        password
    End Enum

    ''' <summary>
    ''' Raised by Remove only after a matching row was found and marked deleted.
    ''' </summary>
    Public Event RemovedDeviceEvent(ByVal device As DBDeviceInfo)

    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        LoadDevices()
    End Sub

    ''' <summary>
    ''' Also called by RestoreDevices. It replaces the dictionary and the pending-delete table, so
    ''' any unsaved additions, edits and removals are dropped.
    ''' </summary>
    Private Sub LoadDevices()
        Dim ds As DataSet
        Dim PrimaryKeyColumns(0) As DataColumn
        Dim dr As DataRow

        ds = G_DBWorker.GetDataSet("select * from dt_devices")
        m_DevicesDT = ds.Tables(0)
        m_DevicesDT.TableName = "dt_devices"
        PrimaryKeyColumns(0) = m_DevicesDT.Columns(DeviceDataColumnsEnum.device_id.ToString)
        m_DevicesDT.PrimaryKey = PrimaryKeyColumns
        ' The clone is taken before any deletes, so it has the same columns and primary key but no
        ' rows.
        m_DevicesDTDelete = m_DevicesDT.Clone
        m_Devices = New Dictionary(Of String, DBDeviceInfo)
        If Not m_DevicesDT Is Nothing Then
            For Each dr In m_DevicesDT.Rows
                Dim sDeviceName As String
                Dim deviceid As String
                Dim pointid As String
                Dim deviceip As String
                Dim deviceport As String
                Dim username As String
                Dim password As String
                sDeviceName = dr(DeviceDataColumnsEnum.device_name.ToString)
                deviceid = dr(DeviceDataColumnsEnum.device_id.ToString)
                pointid = dr(DeviceDataColumnsEnum.point_id.ToString)
                deviceip = dr(DeviceDataColumnsEnum.device_ip.ToString)
                deviceport = dr(DeviceDataColumnsEnum.device_port.ToString)
                username = dr(DeviceDataColumnsEnum.username.ToString)
                password = dr(DeviceDataColumnsEnum.password.ToString)
                Dim m_DBDevice As New DBDeviceInfo
                m_DBDevice.DeviceName = sDeviceName
                m_DBDevice.DeviceID = CInt(deviceid)
                m_DBDevice.PointID = CInt(pointid)
                m_DBDevice.DeviceIP = deviceip
                m_DBDevice.DevicePort = CInt(deviceport)
                ' Credentials are kept as Base64 in the table and decoded here. Add and
                ' SaveDevices encode them again.
                m_DBDevice.UserName = clsUtility.Base64ToStr(username)
                m_DBDevice.Password = clsUtility.Base64ToStr(password)
                ' -1 marks a device that does not yet have a login or a channel.
                m_DBDevice.LoginID = -1
                m_DBDevice.Channel = -1
                ' Two rows with the same device_name make Dictionary.Add throw ArgumentException,
                ' which aborts the load.
                m_Devices.Add(sDeviceName, m_DBDevice)
            Next
        End If
    End Sub

    Public ReadOnly Property Devices() As Dictionary(Of String, DBDeviceInfo).ValueCollection
        Get
            Return m_Devices.Values
        End Get
    End Property

    ''' <summary>
    ''' Reading an unknown name throws KeyNotFoundException. Setting adds or replaces only the
    ''' dictionary entry, and the change reaches the table at the next SaveDevices.
    ''' </summary>
    Public Property Devices(ByVal devicename As String) As DBDeviceInfo
        Get
            Return m_Devices.Item(devicename)
        End Get
        Set(ByVal value As DBDeviceInfo)
            m_Devices.Item(devicename) = value
        End Set
    End Property

    ''' <summary>
    ''' Looks up the table rather than the dictionary. Select skips rows marked deleted, so a
    ''' removed device returns an empty string.
    ''' </summary>
    Public ReadOnly Property DeviceName(ByVal deviceid As Integer) As String
        Get
            Dim dr() As DataRow

            dr = m_DevicesDT.Select("device_id=" & deviceid)
            If dr.Count > 0 Then
                Return dr(0)(DeviceDataColumnsEnum.device_name.ToString)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Function Add(ByVal device As DBDeviceInfo) As Boolean
        Dim dr As DataRow

        ' Names must be unique in the dictionary. A duplicate returns False and changes nothing.
        If m_Devices.ContainsKey(device.DeviceName) Then
            Return False
        End If

        dr = m_DevicesDT.NewRow
        ' device_id is set before Rows.Add because it is the primary key. An id already present in
        ' the table makes Rows.Add throw a ConstraintException.
        dr(DeviceDataColumnsEnum.device_id.ToString) = device.DeviceID
        m_DevicesDT.Rows.Add(dr)
        dr(DeviceDataColumnsEnum.device_name.ToString) = device.DeviceName
        dr(DeviceDataColumnsEnum.point_id.ToString) = device.PointID
        dr(DeviceDataColumnsEnum.device_ip.ToString) = device.DeviceIP
        dr(DeviceDataColumnsEnum.device_port.ToString) = device.DevicePort
        dr(DeviceDataColumnsEnum.username.ToString) = clsUtility.StrToBase64Str(device.UserName)
        dr(DeviceDataColumnsEnum.password.ToString) = clsUtility.StrToBase64Str(device.Password)
        m_Devices.Add(device.DeviceName, device)
        Return True
    End Function

    Public Sub Remove(ByVal devicename As String)
        Dim deviceid As Integer
        Dim removedDevice As DBDeviceInfo
        Dim drs() As DataRow
        Dim drs_delete() As DataRow

        ' Throws KeyNotFoundException if the name is unknown.
        removedDevice = Devices(devicename)
        deviceid = removedDevice.DeviceID
        drs = m_DevicesDT.Select("device_id=" & deviceid)
        If drs.Count > 0 Then
            If m_Devices.ContainsKey(devicename) Then
                m_Devices.Remove(devicename)
            End If
            drs_delete = m_DevicesDTDelete.Select("device_id=" & deviceid)
            ' The row is copied into the pending-delete table at most once per id. The copy is
            ' made before Delete, while the row's values are still readable.
            If drs_delete.Count <= 0 Then
                m_DevicesDTDelete.Rows.Add(drs(0).ItemArray)
            End If
            ' Delete marks the row as deleted, or removes it outright if it was added since the
            ' last save.
            drs(0).Delete()
            RaiseEvent RemovedDeviceEvent(removedDevice)
        End If
    End Sub

    Public Function ContainsDeviceName(ByVal devicename As String) As Boolean
        Return m_Devices.ContainsKey(devicename)
    End Function

    ''' <summary>
    ''' Treats an id as used if it appears in a current row or is waiting in the pending-delete
    ''' table. An id that was removed but not yet saved therefore still reports True.
    ''' </summary>
    Public Function ContainsDeviceID(ByVal deviceid As Integer) As Boolean
        Dim drs() As DataRow
        Dim drs_delete() As DataRow
        drs = m_DevicesDT.Select("device_id=" & deviceid)
        If drs.Count > 0 Then
            Return True
        Else
            drs_delete = m_DevicesDTDelete.Select("device_id=" & deviceid)
            If drs_delete.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function SaveDevices() As Boolean
        Dim drs() As DataRow
        Dim dr As DataRow
        Dim dr_delete As DataRow

        ' Writes each device's current fields into the row found by DeviceID, adding a new row
        ' when none exists.
        For Each device As DBDeviceInfo In Devices
            drs = m_DevicesDT.Select("device_id=" & device.DeviceID)
            If drs.Count > 0 Then
                dr = drs(0)
            Else
                dr = m_DevicesDT.NewRow
                dr(DeviceDataColumnsEnum.device_id.ToString) = device.DeviceID
                m_DevicesDT.Rows.Add(dr)
            End If
            dr(DeviceDataColumnsEnum.device_name.ToString) = device.DeviceName
            dr(DeviceDataColumnsEnum.point_id.ToString) = device.PointID
            dr(DeviceDataColumnsEnum.device_ip.ToString) = device.DeviceIP
            dr(DeviceDataColumnsEnum.device_port.ToString) = device.DevicePort
            dr(DeviceDataColumnsEnum.username.ToString) = clsUtility.StrToBase64Str(device.UserName)
            dr(DeviceDataColumnsEnum.password.ToString) = clsUtility.StrToBase64Str(device.Password)
        Next
        ' A device renamed in the tree is keyed by its new name from here on.
        m_Devices = m_Devices.Values.ToDictionary(Function(d) d.DeviceName)
        ' Pending deletes are sent one at a time before UpdateTable runs. If any step throws, the
        ' method returns False, and m_DevicesDTDelete keeps its rows unless it had already been
        ' cleared.
        Try
            For Each dr_delete In m_DevicesDTDelete.Rows
                G_DBWorker.DeleteRow(dr_delete)
            Next
            m_DevicesDTDelete.Rows.Clear()
            G_DBWorker.UpdateTable(m_DevicesDT)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Serialises m_DevicesDT to a file named after the table, for example backDir\dt_devices.json.
    ''' </summary>
    Public Function BackupDevices(ByVal backDir As String) As Boolean
        Dim sJson As String
        sJson = DataTableToJson(m_DevicesDT.TableName, m_DevicesDT)
        Return WriteToFile(backDir & "\" & m_DevicesDT.TableName & ".json", sJson)
    End Function

    ''' <summary>
    ''' After a successful insert, LoadDevices rereads dt_devices from the database. The dictionary
    ''' and table then reflect the database rather than the file alone.
    ''' </summary>
    Public Function RestoreDevices(ByVal backFile As String) As Boolean
        Try
            Dim backDT As DataTable
            backDT = JsonToDataTable(ReadFromFile(backFile))
            If Not G_DBWorker.InsertTable(backDT, True) Then
                Return False
            End If
            LoadDevices()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
