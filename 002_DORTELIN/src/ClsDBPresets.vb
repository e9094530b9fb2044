' Keeps an in-memory copy of the dt_presets table and lets callers read, add, rename and remove
' presets by name or id, then write the changes back through G_DBWorker. LoadPresets fills
' m_PresetsDT once at construction, and every other member works on that table rather than on the
' database. Removed rows are copied into m_PresetsDTDelete so that SavePresets can issue the
' deletes first and then push the remaining changes with UpdateTable. BackupPresets and
' RestorePresets move the whole table to and from a JSON file.
Imports System.Collections.ObjectModel
Imports SysDBLib
Imports SysUtility

Public Class ClsDBPresets
    Public Enum PresetDataColumnsEnum As Integer
        preset_id = 0
        preset_name = 1
        preset_value = 2
        preset_tooltip = 3
        preset_image = 4
        preset_order = 5
    End Enum

    ''' <summary>
    ''' Plain value holder; instances returned by the properties are built fresh from the row, so
    ''' changing one does not change the table until it is passed back through the Presets(name)
    ''' setter.
    ''' </summary>
    Public Class DBPresetInfo
        Public PresetID As Integer
        Public PresetName As String
        Public PresetValue As Integer
        Public PresetTooltip As String
        Public PresetImage As Integer
        Public PresetOrder As Integer
    End Class

#Region "Members"

    'Holds the presets DataTable
    Private m_PresetsDT As DataTable

    'Holds the deleted presets DataTable
    Private m_PresetsDTDelete As DataTable

#End Region

#Region "Constructor"
    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        LoadPresets()
    End Sub

    Private Sub LoadPresets()
        Dim primary(0) As DataColumn

        ' Rows arrive sorted by preset_order, which sets the order returned by the Presets
        ' collection property.
        m_PresetsDT = G_DBWorker.GetDataSet("select * from dt_presets order by preset_order asc").Tables(0)     'Load all presets
        m_PresetsDT.TableName = "dt_Presets"
        'Set the primary key to speedup searching
        primary(0) = m_PresetsDT.Columns(PresetDataColumnsEnum.preset_id.ToString)
        m_PresetsDT.PrimaryKey = primary

        'Need to clone the datatable
        m_PresetsDTDelete = m_PresetsDT.Clone
    End Sub
#End Region

#Region "Properties"
    Public ReadOnly Property Presets As Collection(Of DBPresetInfo)
        Get
            Dim presetcol As New Collection(Of DBPresetInfo)
            Dim r As DataRow
            Dim presetid As Integer
            Dim presetname As String
            Dim presetvalue As Integer
            Dim presettooltip As String
            Dim presetimage As Integer
            Dim presetorder As Integer

            For Each r In m_PresetsDT.Rows
                ' Reading Item on a Deleted row throws, so rows removed by Remove are skipped here
                ' until SavePresets runs.
                If r.RowState = DataRowState.Deleted Then Continue For
                presetid = CType(r.Item(PresetDataColumnsEnum.preset_id.ToString), Integer)
                presetname = CType(r.Item(PresetDataColumnsEnum.preset_name.ToString), String)
                presetvalue = CType(r.Item(PresetDataColumnsEnum.preset_value.ToString), Integer)
                presettooltip = CType(r.Item(PresetDataColumnsEnum.preset_tooltip.ToString), String)
                presetimage = CType(r.Item(PresetDataColumnsEnum.preset_image.ToString), Integer)
                presetorder = CType(r.Item(PresetDataColumnsEnum.preset_order.ToString), Integer)
                Dim presetinfo As New DBPresetInfo With {.PresetID = presetid, .PresetName = presetname, .PresetValue = presetvalue, .PresetTooltip = presettooltip, .PresetImage = presetimage, .PresetOrder = presetorder}
                presetcol.Add(presetinfo)
            Next
            Return presetcol
        End Get
    End Property

    Public Property Presets(presetname As String) As DBPresetInfo
        Get
            Dim presetdrs() As DataRow
            Dim presetid As Integer
            Dim presetvalue As Integer
            Dim presettooltip As String
            Dim presetimage As Integer
            Dim presetorder As Integer

            ' Single quotes are doubled for the Select expression, so the name O'Brien becomes
            ' preset_name='O''Brien'. Select with only a filter returns current rows, so deleted
            ' presets are not found.
            presetdrs = m_PresetsDT.Select("preset_name='" & Replace(presetname, "'", "''") & "'")
            If presetdrs.Length > 0 Then
                presetid = CType(presetdrs(0).Item(PresetDataColumnsEnum.preset_id.ToString), Integer)
                presetvalue = CType(presetdrs(0).Item(PresetDataColumnsEnum.preset_value.ToString), Integer)
                presettooltip = CType(presetdrs(0).Item(PresetDataColumnsEnum.preset_tooltip.ToString), String)
                presetimage = CType(presetdrs(0).Item(PresetDataColumnsEnum.preset_image.ToString), Integer)
                presetorder = CType(presetdrs(0).Item(PresetDataColumnsEnum.preset_order.ToString), Integer)
                ' PresetName is taken from the argument, not the row, so it has the casing that
                ' Select matched against.
                Return New DBPresetInfo With {.PresetID = presetid, .PresetName = presetname, .PresetValue = presetvalue, .PresetTooltip = presettooltip, .PresetImage = presetimage, .PresetOrder = presetorder}
            Else
                Return Nothing
            End If
        End Get
        Set(Value As DBPresetInfo)
            Dim presetdrs() As DataRow

            ' If the name is not found, the assignment does nothing. Because preset_name is
            ' written from Value, the setter can also rename a preset. Writing an id that another
            ' row already holds breaks the primary key.
            presetdrs = m_PresetsDT.Select("preset_name='" & Replace(presetname, "'", "''") & "'")
            If presetdrs.Length > 0 Then
                presetdrs(0).Item(PresetDataColumnsEnum.preset_id.ToString) = Value.PresetID
                presetdrs(0).Item(PresetDataColumnsEnum.preset_name.ToString) = Value.PresetName
                presetdrs(0).Item(PresetDataColumnsEnum.preset_value.ToString) = Value.PresetValue
                presetdrs(0).Item(PresetDataColumnsEnum.preset_tooltip.ToString) = Value.PresetTooltip
                presetdrs(0).Item(PresetDataColumnsEnum.preset_image.ToString) = Value.PresetImage
                presetdrs(0).Item(PresetDataColumnsEnum.preset_order.ToString) = Value.PresetOrder
            End If
        End Set
    End Property

    ReadOnly Property PresetName(presetid As Integer) As String
        Get
            Dim presetdrs() As DataRow

            presetdrs = m_PresetsDT.Select("preset_id=" & presetid)
            If presetdrs.Count > 0 Then
                Return CType(presetdrs(0).Item(PresetDataColumnsEnum.preset_name.ToString), String)
            Else
                ' An unknown id gives an empty string, not Nothing.
                Return String.Empty
            End If

        End Get
    End Property

#End Region

#Region "Public functions"
    Public Function ContainsPresetName(presetname As String) As Boolean
        Dim presetdrs() As DataRow

        presetdrs = m_PresetsDT.Select("preset_name='" & Replace(presetname, "'", "''") & "'")
        If presetdrs.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when a current (not deleted) row has the given id.
    ''' </summary>
    Public Function ContainsPresetID(presetid As Integer) As Boolean
        Dim presetdrs() As DataRow

        presetdrs = m_PresetsDT.Select("preset_id=" & presetid)
        If presetdrs.Count() > 0 Then
            Return True
        End If

        presetdrs = m_PresetsDT.Select("preset_id=" & presetid)
        If presetdrs.Count() > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Only the name is checked for duplicates. A duplicate PresetID is rejected by the primary key
    ''' when Rows.Add runs, which raises an exception instead of returning False.
    ''' </summary>
    Public Function Add(preset As DBPresetInfo) As Boolean
        Dim r As DataRow

        If ContainsPresetName(preset.PresetName) Then		'Presetname already exists
            Return False
        End If

        r = m_PresetsDT.NewRow
        r.Item(PresetDataColumnsEnum.preset_id.ToString()) = preset.PresetID
        r.Item(PresetDataColumnsEnum.preset_name.ToString()) = preset.PresetName
        r.Item(PresetDataColumnsEnum.preset_value.ToString()) = preset.PresetValue
        r.Item(PresetDataColumnsEnum.preset_tooltip.ToString()) = preset.PresetTooltip
        r.Item(PresetDataColumnsEnum.preset_image.ToString()) = preset.PresetImage
        r.Item(PresetDataColumnsEnum.preset_order.ToString()) = preset.PresetOrder
        m_PresetsDT.Rows.Add(r)

        Return True
    End Function

    ''' <summary>
    ''' Remove a preset from the datatable
    ''' </summary>
    Public Sub Remove(presetname As String)
        Dim pinfo As DBPresetInfo
        Dim presetid As Integer
        Dim presetdrs() As DataRow

        ' For an unknown name Presets returns Nothing and nothing is removed.
        pinfo = Me.Presets(presetname)
        If pinfo Is Nothing Then Exit Sub
        presetid = pinfo.PresetID
        ' The id lookup gets the live row, which is needed for Delete below.
        presetdrs = m_PresetsDT.Select("preset_id=" & presetid)
        If presetdrs.Count() > 0 Then
            ' m_PresetsDTDelete shares the preset_id primary key, so this check stops a second
            ' copy of the same id from violating it.
            If m_PresetsDTDelete.Select("preset_id=" & presetid).Count() <= 0 Then			'Save the info of the deleted presetvalue
                ' The values are copied before Delete because Delete on a newly added row discards
                ' it outright, while on a loaded row it leaves only a Deleted marker whose values
                ' can no longer be read normally.
                m_PresetsDTDelete.Rows.Add(presetdrs(0).ItemArray)
            End If
            presetdrs(0).Delete()
        End If
    End Sub

    'Save the presets to the database
    Public Function SavePresets() As Boolean
        Dim r As DataRow

        Try
            'Delete the presets marked for delete
            For Each r In m_PresetsDTDelete.Rows
                G_DBWorker.DeleteRow(r)
            Next
            m_PresetsDTDelete.Rows.Clear()

            'Save the presets to the database
            G_DBWorker.UpdateTable(m_PresetsDT)
            Return True
        Catch ex As Exception
            ' Any exception gives False. Deletes that were already sent are not undone, and an
            ' error before the Clear leaves the delete list in place.
            Return False
        End Try
    End Function

    Public Function BackupPresets(backDir As String) As Boolean
        Dim strPresets As String
        strPresets = ModDBLib.DataTableToJson(m_PresetsDT.TableName, m_PresetsDT)
        ' The file is named after the table, so a backDir of C:\bak produces
        ' C:\bak\dt_Presets.json. This method has no Try, so file or conversion errors reach the
        ' caller.
        Return WriteToFile(backDir & "\" & m_PresetsDT.TableName & ".json", strPresets)
    End Function

    Public Function RestorePresets(backFile As String) As Boolean
        Dim strPresets As String
        Dim backDT As DataTable
        Try
            strPresets = ReadFromFile(backFile)
            backDT = ModDBLib.JsonToDataTable(strPresets)
            ' The primary key is set again because the JSON round trip does not carry it, and
            ' Select and Add rely on preset_id being the key.
            backDT.PrimaryKey = New DataColumn() {backDT.Columns(PresetDataColumnsEnum.preset_id.ToString)}

            'Insert the data
            If Not G_DBWorker.InsertTable(backDT, True) Then
                Return False
            End If
            ' The in-memory table is replaced only after InsertTable reports success, so a failed
            ' restore leaves the current presets untouched. Pending deletes are dropped because
            ' they refer to the old table.
            m_PresetsDT = backDT
            m_PresetsDTDelete.Rows.Clear()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

End Class
