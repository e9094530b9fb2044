Imports System.Collections.Generic
Imports System.Data
Imports SysONVIF
Imports SysUtility.clsUtility
Imports SysUtility.modUtility
Imports SysDBLib.ModDBLib

Public Class ClsDevices

#Region " Types and  structures "

#Region " Class  ClsDevices.DeviceInfo "
    ''' <summary> Device info class </summary>
    Public Class DeviceInfo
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
        ''' <summary>The index of point it related to.</summary>
        Public PointID As Integer
        'Channel that connect by this device
        Public Channel As Integer
        Public ChannelNum(95) As Integer
        Public DeviceInfoV40 As ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
        Public ChannelInfo As ClsHCNetSDK.NET_DVR_IPCHANINFO

        Public ONVIF As ClsONVIF
    End Class
#End Region

    Private Enum DeviceDataColumnsEnum
        device_name
        device_id
        point_id
        device_ip
        device_port
        username
        password
    End Enum

#End Region

#Region "Declare"
    ''' <summary>
    ''' Keyed by device name, so names must be unique. The values are the same objects that the
    ''' Devices property hands out, and any change made to them reaches the table only when
    ''' SaveDevices runs.
    ''' </summary>
    Private m_Devices As Dictionary(Of String, DeviceInfo)

    ''' <summary>
    ''' In-memory copy of dt_devices with device_id as primary key. Add, Remove and SaveDevices edit
    ''' it, and UpdateTable writes it back to the database.
    ''' </summary>
    Private m_DevicesDT As DataTable
    ''' <summary>
    ''' Has the same schema as m_DevicesDT and holds copies of rows removed since the last save.
    ''' SaveDevices deletes those rows from the database, and ContainsDeviceID still treats their
    ''' IDs as taken.
    ''' </summary>
    Private m_DevicesDTDelete As DataTable

    ''' <summary> Device Delete Post </summary>
    Public Event RemovedDeviceEvent(ByVal device As DeviceInfo)

#End Region

#Region  " Construction and initialization "
    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        LoadDevices()
    End Sub

    ''' <summary>
    ''' Rebuilds both the table and the dictionary from the database, which discards any unsaved
    ''' additions, edits and pending deletions. A device_name that appears on two rows makes
    ''' Dictionary.Add throw.
    ''' </summary>
    Private Sub LoadDevices()
        Dim arrKeys(0) As DataColumn
        m_DevicesDT = G_DBWorker.GetDataSet("select * from dt_devices").Tables(0)
        m_DevicesDT.TableName = "dt_devices"
        arrKeys(0) = m_DevicesDT.Columns(DeviceDataColumnsEnum.device_id.ToString)
        m_DevicesDT.PrimaryKey = arrKeys
        ' Clone copies only the schema and primary key, so the pending-delete table starts empty
        ' after every load.
        m_DevicesDTDelete = m_DevicesDT.Clone()

        m_Devices = New Dictionary(Of String, DeviceInfo)
        Dim vDCRow As DataRow
        Dim vDevName As String
        Dim vDevID As String
        Dim vPointID As String
        Dim vDevIP As String
        Dim vDevPort As String
        Dim vUsername As String
        Dim vPassword As String
        Dim vdevice As DeviceInfo
        If m_DevicesDT IsNot Nothing Then
            For Each vDCRow In m_DevicesDT.Rows
                vDevName = vDCRow.Item(DeviceDataColumnsEnum.device_name.ToString)
                ' Columns are read into String variables and converted back to Integer when
                ' assigned to the DeviceInfo fields; for example a device_port of 8000 becomes
                ' "8000" and then 8000.
                vDevID = vDCRow.Item(DeviceDataColumnsEnum.device_id.ToString)
                vPointID = vDCRow.Item(DeviceDataColumnsEnum.point_id.ToString)
                vDevIP = vDCRow.Item(DeviceDataColumnsEnum.device_ip.ToString)
                vDevPort = vDCRow.Item(DeviceDataColumnsEnum.device_port.ToString)
                vUsername = vDCRow.Item(DeviceDataColumnsEnum.username.ToString)
                vPassword = vDCRow.Item(DeviceDataColumnsEnum.password.ToString)
                vdevice = New DeviceInfo

                With vdevice
                    .DeviceName = vDevName
                    .DeviceID = vDevID
                    .PointID = vPointID
                    .DeviceIP = vDevIP
                    .DevicePort = vDevPort
                    ' Credentials are kept Base64-encoded in the table and decoded here. Add and
                    ' SaveDevices encode them again with StrToBase64Str.
                    .UserName = Base64ToStr(vUsername)
                    .Password = Base64ToStr(vPassword)
                    ' Every loaded device starts with LoginID and Channel at -1.
                    .LoginID = -1
                    .Channel = -1
                End With

                m_Devices.Add(vDevName, vdevice)
            Next

        End If
    End Sub
#End Region


    ''' <summary>
    ''' Live view of the dictionary values, so it reflects later Add and Remove calls.
    ''' </summary>
    Public ReadOnly Property Devices As Dictionary(Of String, DeviceInfo).ValueCollection
        Get
            Return m_Devices.Values
        End Get
    End Property

    ''' <summary>
    ''' The getter throws KeyNotFoundException for an unknown name. The setter adds or replaces the
    ''' dictionary entry only; the table row is updated by DeviceID at the next SaveDevices.
    ''' </summary>
    Public Property Devices(devicename As String) As DeviceInfo
        Get
            Return m_Devices(devicename)
        End Get
        Set(value As DeviceInfo)
            m_Devices(devicename) = value
        End Set
    End Property

    Public ReadOnly Property DeviceName(deviceid As Integer) As String
        Get
            ' DataTable.Select skips rows marked Deleted, so a device that was removed but not yet
            ' saved returns String.Empty.
            Dim frs As DataRow() = m_DevicesDT.Select("device_id=" & deviceid)
            If frs.Count > 0 Then
                Dim dr As DataRow = frs(0)
                Return dr.Item(DeviceDataColumnsEnum.device_name.ToString)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns False, changing nothing, when the name already exists. Otherwise the row is built in
    ''' memory only, and nothing reaches the database until SaveDevices runs.
    ''' </summary>
    Public Function Add(device As DeviceInfo) As Boolean
        'Device name is primary key,so can find in the dictionary
        If m_Devices.ContainsKey(device.DeviceName) Then
            Return False
        End If

        Dim dr As DataRow = m_DevicesDT.NewRow
        ' device_id is set before Rows.Add so the primary-key check runs on it. An ID already in
        ' the table throws ConstraintException before the dictionary is touched.
        dr.Item(DeviceDataColumnsEnum.device_id.ToString) = device.DeviceID
        m_DevicesDT.Rows.Add(dr)
        dr.Item(DeviceDataColumnsEnum.device_name.ToString) = device.DeviceName
        dr.Item(DeviceDataColumnsEnum.point_id.ToString) = device.PointID
        dr.Item(DeviceDataColumnsEnum.device_ip.ToString) = device.DeviceIP
        dr.Item(DeviceDataColumnsEnum.device_port.ToString) = device.DevicePort
        dr.Item(DeviceDataColumnsEnum.username.ToString) = StrToBase64Str(device.UserName)
        dr.Item(DeviceDataColumnsEnum.password.ToString) = StrToBase64Str(device.Password)
        m_Devices.Add(device.DeviceName, device)
        Return True
    End Function

    Public Sub Remove(devicename As String)

        ' devicename must be a key in m_Devices, because the indexer throws otherwise.
        Dim deviceid As Integer = m_Devices(devicename).DeviceID
        Dim frs As DataRow() = m_DevicesDT.Select("device_id=" & deviceid)
        If frs.Count > 0 Then
            Dim removedDevice As DeviceInfo = m_Devices(devicename)
            If m_Devices.ContainsKey(devicename) Then
                m_Devices.Remove(devicename)
            End If
            ' Only one copy per ID is queued, so removing the same ID again before a save does not
            ' add a second delete.
            If m_DevicesDTDelete.Select("device_id=" & deviceid).Count <= 0 Then
                m_DevicesDTDelete.Rows.Add(frs(0).ItemArray)
            End If

            ' Delete marks a loaded row as Deleted, which hides it from Select; a row added since
            ' the last load is dropped outright. The copy in m_DevicesDTDelete is what SaveDevices
            ' deletes in the database.
            frs(0).Delete()
            ' Raised only when a table row was found, and after the device has left both the
            ' dictionary and the table.
            RaiseEvent RemovedDeviceEvent(removedDevice)
        End If
    End Sub

    Public Function ContainsDeviceName(devicename As String) As Boolean
        Return m_Devices.ContainsKey(devicename)
    End Function

    ''' <summary>
    ''' Checks both the live table and the pending deletes, so an ID removed but not yet saved still
    ''' counts as in use. For example, after removing device 7, ID 7 is still reported as taken.
    ''' </summary>
    Public Function ContainsDeviceID(deviceid As Integer) As Boolean
        Dim frs As DataRow() = m_DevicesDT.Select("device_id=" & deviceid)
        If frs.Count > 0 Then
            Return True
        End If
        frs = m_DevicesDTDelete.Select("device_id=" & deviceid)
        If frs.Count > 0 Then
            Return True
        End If

        Return False
    End Function

#Region  " MODEL - VIEW "
    ''' <summary>
    ''' Copies each DeviceInfo back into its row by DeviceID, adding a row when none matches, then
    ''' runs the pending deletes and writes the table. Only the database step is inside Try, so an
    ''' error while copying rows propagates to the caller.
    ''' </summary>
    Public Function SaveDevices() As Boolean
        'Insert to table
        'Delete from table
        '`device_id`, `point_id`, `device_ip`, `device_port`,  `username`, `password`
        Dim frs As DataRow()
        Dim dr As DataRow
        For Each dev As DeviceInfo In Devices
            frs = m_DevicesDT.Select("device_id=" & dev.DeviceID)
            If frs.Count > 0 Then
                dr = frs(0)
            Else
                dr = m_DevicesDT.NewRow
                dr.Item(DeviceDataColumnsEnum.device_id.ToString) = dev.DeviceID
                m_DevicesDT.Rows.Add(dr)
            End If
            dr.Item(DeviceDataColumnsEnum.device_name.ToString) = dev.DeviceName
            dr.Item(DeviceDataColumnsEnum.point_id.ToString) = dev.PointID
            dr.Item(DeviceDataColumnsEnum.device_ip.ToString) = dev.DeviceIP
            dr.Item(DeviceDataColumnsEnum.device_port.ToString) = dev.DevicePort
            dr.Item(DeviceDataColumnsEnum.username.ToString) = StrToBase64Str(dev.UserName)
            dr.Item(DeviceDataColumnsEnum.password.ToString) = StrToBase64Str(dev.Password)
        Next
        Try
            For Each drDelete As DataRow In m_DevicesDTDelete.Rows
                G_DBWorker.DeleteRow(drDelete)
            Next
            ' Pending deletes are cleared before UpdateTable runs. If UpdateTable then throws,
            ' those deletes are already gone and the method returns False.
            m_DevicesDTDelete.Rows.Clear()
            G_DBWorker.UpdateTable(m_DevicesDT)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes dt_devices.json into backDir; for example, backDir "D:\bak" gives
    ''' "D:\bak\dt_devices.json". Credentials are written in their encoded table form.
    ''' </summary>
    Public Function BackupDevices(backDir As String) As Boolean
        Dim vOutput As String = DataTableToJson(m_DevicesDT.TableName, m_DevicesDT)
        Return WriteToFile(backDir & "\" & m_DevicesDT.TableName & ".json", vOutput)
    End Function

    Public Function RestoreDevices(backFile As String) As Boolean
        Try
            Dim vInput As String = ReadFromFile(backFile)
            Dim vDT As DataTable = JsonToDataTable(vInput)
            ' Returns False when the insert fails, leaving the in-memory table and dictionary
            ' unchanged.
            If Not G_DBWorker.InsertTable(vDT, True) Then
                Return False
            End If
            ' Reloads from the database so the lists reflect the restored rows. This also drops
            ' any unsaved changes and pending deletes.
            LoadDevices()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function
#End Region

End Class
