Imports System.Collections.ObjectModel

Public Class ClsPresets
    Public Enum PresetDataColumnsEnum
        preset_id = 0
        preset_name = 1
        preset_value = 2
        preset_tooltip = 3
        preset_image = 4
        preset_order = 5
    End Enum

    ''' <summary>
    ''' Current presets, loaded in preset_order, keyed on preset_id. Removed rows stay here marked
    ''' Deleted until SavePresets.
    ''' </summary>
    Private m_PresetsDT As DataTable
    ''' <summary>
    ''' Same schema as m_PresetsDT (Clone copies structure and key, not rows). It holds copies of
    ''' removed rows so SavePresets can delete them through G_DBWorker.DeleteRow.
    ''' </summary>
    Private m_PresetsDTDelete As DataTable

    Public Sub New()
        Call Init()
    End Sub

    Private Sub Init()
        Call LoadPresets()
    End Sub

    Private Sub LoadPresets()
        Dim keys(0) As DataColumn

        ' Rows arrive sorted by preset_order, but rows added later are appended at the end. The
        ' Presets list follows table order, not preset_order.
        m_PresetsDT = G_DBWorker.GetDataSet("select * from dt_presets order by preset_order asc").Tables(0)
        ' This name becomes the backup file name, dt_Presets.json.
        m_PresetsDT.TableName = "dt_Presets"
        keys(0) = m_PresetsDT.Columns(PresetDataColumnsEnum.preset_id.ToString)
        m_PresetsDT.PrimaryKey = keys
        ' Reloading also rebuilds the delete list empty, which drops any removals not yet saved.
        m_PresetsDTDelete = m_PresetsDT.Clone()
    End Sub

    ''' <summary>
    ''' Returns fresh PresetInfo copies. Changing them does not touch the table; write back through
    ''' Presets(name) instead.
    ''' </summary>
    Public ReadOnly Property Presets() As Collection(Of PresetInfo)
        Get
            Dim ret As Collection(Of PresetInfo) = New Collection(Of PresetInfo)
            For Each dr As DataRow In m_PresetsDT.Rows
                ' Reading a column of a Deleted row throws, so rows removed by Remove but not yet
                ' saved are skipped.
                If dr.RowState = DataRowState.Deleted Then Continue For
                Dim preset_id As Integer = CType(dr.Item(PresetDataColumnsEnum.preset_id.ToString), Integer)
                Dim preset_name As String = CType(dr.Item(PresetDataColumnsEnum.preset_name.ToString), String)
                Dim preset_value As Integer = CType(dr.Item(PresetDataColumnsEnum.preset_value.ToString), Integer)
                Dim preset_tooltip As String = CType(dr.Item(PresetDataColumnsEnum.preset_tooltip.ToString), String)
                Dim preset_image As Integer = CType(dr.Item(PresetDataColumnsEnum.preset_image.ToString), Integer)
                Dim preset_order As Integer = CType(dr.Item(PresetDataColumnsEnum.preset_order.ToString), Integer)

                Dim pi As PresetInfo = New PresetInfo()
                pi.PresetID = preset_id
                pi.PresetName = preset_name
                pi.PresetValue = preset_value
                pi.PresetTooltip = preset_tooltip
                pi.PresetImage = preset_image
                pi.PresetOrder = preset_order
                ret.Add(pi)
            Next
            Return ret
        End Get
    End Property

    Public Property Presets(ByVal presetname As String) As PresetInfo
        Get
            Dim drs() As DataRow
            ' Single quotes are doubled for the Select filter. For example, O'Neil becomes
            ' preset_name='O''Neil'. Select without a row-state argument ignores Deleted rows, so
            ' a removed preset returns Nothing.
            drs = m_PresetsDT.Select("preset_name='" & Replace(presetname, "'", "''") & "'")
            If drs.Length > 0 Then
                Dim preset_id As Integer = CType(drs(0).Item(PresetDataColumnsEnum.preset_id.ToString), Integer)
                ' The name returned is the argument as passed, not the text stored in the row.
                Dim preset_name As String = presetname
                Dim preset_value As Integer = CType(drs(0).Item(PresetDataColumnsEnum.preset_value.ToString), Integer)
                Dim preset_tooltip As String = CType(drs(0).Item(PresetDataColumnsEnum.preset_tooltip.ToString), String)
                Dim preset_image As Integer = CType(drs(0).Item(PresetDataColumnsEnum.preset_image.ToString), Integer)
                Dim preset_order As Integer = CType(drs(0).Item(PresetDataColumnsEnum.preset_order.ToString), Integer)

                Dim pi As PresetInfo = New PresetInfo()
                pi.PresetID = preset_id
                pi.PresetName = preset_name
                pi.PresetValue = preset_value
                pi.PresetTooltip = preset_tooltip
                pi.PresetImage = preset_image
                pi.PresetOrder = preset_order

                Return pi
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal value As PresetInfo)
            Dim drs() As DataRow
            ' Only the first current row with that name is updated, and a missing name is silently
            ' ignored rather than added. Because PresetName is overwritten too, the preset is
            ' afterwards found under the new name.
            drs = m_PresetsDT.Select("preset_name='" & Replace(presetname, "'", "''") & "'")
            If drs.Length > 0 Then
                drs(0).Item(PresetDataColumnsEnum.preset_id.ToString) = value.PresetID
                drs(0).Item(PresetDataColumnsEnum.preset_name.ToString) = value.PresetName
                drs(0).Item(PresetDataColumnsEnum.preset_value.ToString) = value.PresetValue
                drs(0).Item(PresetDataColumnsEnum.preset_tooltip.ToString) = value.PresetTooltip
                drs(0).Item(PresetDataColumnsEnum.preset_image.ToString) = value.PresetImage
                drs(0).Item(PresetDataColumnsEnum.preset_order.ToString) = value.PresetOrder
            End If
        End Set
    End Property

    Public ReadOnly Property PresetName(presetid As Integer) As String
        Get
            Dim drs() As DataRow
            ' An id with no current row gives String.Empty rather than Nothing.
            drs = m_PresetsDT.Select("preset_id=" & presetid)
            If drs.Count > 0 Then
                Return CType(drs(0).Item(PresetDataColumnsEnum.preset_name.ToString), String)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Function ContainsPresetName(ByVal presetname As String) As Boolean
        Dim drs() As DataRow
        drs = m_PresetsDT.Select("preset_name='" & Replace(presetname, "'", "''") & "'")
        If drs.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsPresetID(ByVal presetid As Integer) As Boolean
        Dim drs() As DataRow
        drs = m_PresetsDT.Select("preset_id=" & presetid)
        If drs.Count > 0 Then
            Return True
        Else
            drs = m_PresetsDT.Select("preset_id=" & presetid)
            If drs.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' The duplicate check and all stored values come from the preset object. On an existing name
    ''' it returns False and changes nothing. A new row whose PresetID is already in the table is
    ''' rejected by the primary key with an exception.
    ''' </summary>
    Public Function Add(ByVal presetname As String, ByVal preset As PresetInfo) As Boolean
        If Not ContainsPresetName(preset.PresetName) Then
            Dim dr As DataRow = m_PresetsDT.NewRow()
            dr.Item(PresetDataColumnsEnum.preset_id.ToString) = preset.PresetID
            dr.Item(PresetDataColumnsEnum.preset_name.ToString) = preset.PresetName
            dr.Item(PresetDataColumnsEnum.preset_value.ToString) = preset.PresetValue
            dr.Item(PresetDataColumnsEnum.preset_tooltip.ToString) = preset.PresetTooltip
            dr.Item(PresetDataColumnsEnum.preset_image.ToString) = preset.PresetImage
            dr.Item(PresetDataColumnsEnum.preset_order.ToString) = preset.PresetOrder
            m_PresetsDT.Rows.Add(dr)
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Nothing happens for an unknown name. Otherwise a copy of the row goes to the delete list, at
    ''' most once per id, and the row is marked Deleted so later lookups skip it.
    ''' </summary>
    Public Sub Remove(ByVal presetname As String)
        If Presets(presetname) Is Nothing Then Exit Sub
        Dim pid As Integer = Presets(presetname).PresetID
        Dim drs() As DataRow
        drs = m_PresetsDT.Select("preset_id=" & pid)
        If drs.Count > 0 Then
            If m_PresetsDTDelete.Select("preset_id=" & pid).Count <= 0 Then
                ' The copy must be taken before Delete, because a Deleted row's values can no
                ' longer be read normally.
                m_PresetsDTDelete.Rows.Add(drs(0).ItemArray)
            End If
            drs(0).Delete()
        End If
    End Sub

    ''' <summary>
    ''' Removals run first, one DeleteRow per listed copy, and the list is cleared only after all
    ''' succeed. UpdateTable then pushes additions and edits. Any exception returns False; if it
    ''' stops partway, the delete list stays as it was.
    ''' </summary>
    Public Function SavePresets() As Boolean
        Try
            For Each dr As DataRow In m_PresetsDTDelete.Rows
                G_DBWorker.DeleteRow(dr)
            Next
            m_PresetsDTDelete.Rows.Clear()
            G_DBWorker.UpdateTable(m_PresetsDT)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function BackupPresets(ByVal backDir As String) As Boolean
        Dim ret As Boolean
        Dim json As String = SysDBLib.ModDBLib.DataTableToJson(m_PresetsDT.TableName, m_PresetsDT)
        ret = SysUtility.modUtility.WriteToFile(backDir & "\" & m_PresetsDT.TableName & ".json", json)

        Return ret
    End Function

    ''' <summary>
    ''' After the database insert succeeds, both tables are reloaded from the database rather than
    ''' taken from the JSON. Unsaved edits and pending removals are discarded.
    ''' </summary>
    Public Function RestorePresets(ByVal backFile As String) As Boolean
        Try
            Dim json As String = SysUtility.modUtility.ReadFromFile(backFile)
            Dim dt As DataTable = SysDBLib.ModDBLib.JsonToDataTable(json)
            If Not G_DBWorker.InsertTable(dt, True) Then
                Return False
            End If
            LoadPresets()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Plain data holder with public fields. Instances are detached copies of a table row.
    ''' </summary>
    Public Class PresetInfo
        Public PresetID As Integer
        Public PresetName As String
        Public PresetValue As Integer
        Public PresetTooltip As String
        Public PresetImage As Integer
        Public PresetOrder As Integer
        Public Sub New()

        End Sub
    End Class
End Class
