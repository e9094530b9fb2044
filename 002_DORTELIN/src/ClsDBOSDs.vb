' Keeps an in-memory copy of the dt_osds table and converts its rows to and from
' MediaConf.ClsOSD.OSDStructure values, keyed by device id and OSD token. LoadOSDs runs once from
' the constructor: it reads the table through G_DBWorker and sets the two-column primary key that
' the lookups, Add and Remove rely on. Add and Remove change only the in-memory table, and Remove
' also keeps a copy of each removed row in a second table. SaveOSDs sends those deletions and then
' the remaining changes to the database. BackupOSDs writes the cached table to a JSON file, and
' RestoreOSDs loads such a file into both the database and the cache.
Imports SysONVIF
Imports SysONVIF.MediaConf
Imports SysDBLib.ModDBLib
Imports SysUtility.modUtility
Imports SysUtility.clsUtility

''' <summary>
''' Each instance loads its own copy of dt_osds when it is built and never reloads it, so changes
''' other code makes to the database do not show up in an existing instance.
''' </summary>
Public Class ClsDBOSDs

    ''' <summary>
    ''' Every lookup turns a member into a column name with ToString, so each member must be spelled
    ''' exactly like its column in dt_osds, and renaming a member changes which column is read.
    ''' </summary>
    Enum OSDDataColumnsEnum
        device_id
        osd_token
        osd_type
        osd_pos_type
        osd_pos_x
        osd_pos_y
        osd_txt_type
        osd_txt_date_fmt
        osd_txt_time_fmt
        osd_txt_fsize
        osd_txt_fcolor_x
        osd_txt_fcolor_y
        osd_txt_fcolor_z
        osd_txt_bcolor_x
        osd_txt_bcolor_y
        osd_txt_bcolor_z
        osd_txt_plain
        osd_txt_ex_channel
        osd_img_path
    End Enum

    ''' <summary>
    ''' The rows keep their DataRowState, so added, edited and deleted rows stay pending here until
    ''' SaveOSDs sends them.
    ''' </summary>
    Private m_OSDsDT As DataTable
    ''' <summary>
    ''' Has the same schema as m_OSDsDT and holds copies of the rows removed by Remove, so SaveOSDs
    ''' can delete them from the database; it is emptied after each save and after a successful
    ''' restore.
    ''' </summary>
    Private m_OSDsDTDelete As DataTable

    Sub New()
        Init()
    End Sub

    Private Sub Init()
        LoadOSDs()
    End Sub

    Private Sub LoadOSDs()

        ' An array declared with upper bound 1 has two slots, one for each key column.
        Dim ocPrimaryKey(1) As DataColumn
        m_OSDsDT = G_DBWorker.GetDataSet("select * from dt_osds").Tables(0)
        ' The table name is set here because BackupOSDs uses TableName to name the backup file.
        m_OSDsDT.TableName = "dt_osds"
        ocPrimaryKey(0) = m_OSDsDT.Columns(OSDDataColumnsEnum.device_id.ToString)
        ocPrimaryKey(1) = m_OSDsDT.Columns(OSDDataColumnsEnum.osd_token.ToString)
        ' With this key, Select finds at most one current row for each device_id and osd_token
        ' pair, and the table refuses a second row with the same pair.
        m_OSDsDT.PrimaryKey = ocPrimaryKey

        ' Clone copies the columns and constraints but no rows, so the delete list starts empty
        ' with the same layout.
        m_OSDsDTDelete = m_OSDsDT.Clone

    End Sub

    ''' <summary>
    ''' Builds a new collection from every current row for all devices on each call; the values are
    ''' copied out, so changing the returned structures does not change the table.
    ''' </summary>
    ReadOnly Property OSDs As ObjectModel.Collection(Of MediaConf.ClsOSD.OSDStructure)
        Get
            Dim clList As New ObjectModel.Collection(Of MediaConf.ClsOSD.OSDStructure)
            For Each drRow As DataRow In m_OSDsDT.Rows
                ' Reading a field of a Deleted row throws, so rows removed by Remove but not yet
                ' saved are skipped here.
                If drRow.RowState = DataRowState.Deleted Then Continue For
                ' These implicit conversions expect non-null values; a DBNull in a numeric column
                ' makes the conversion throw.
                Dim deviceID As Integer = drRow(OSDDataColumnsEnum.device_id.ToString)
                Dim osdToken As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_token.ToString))
                Dim osdType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_type.ToString))
                Dim osdPosType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_pos_type.ToString))
                Dim osdPosX As Decimal = drRow(OSDDataColumnsEnum.osd_pos_x.ToString)
                Dim osdPosY As Decimal = drRow(OSDDataColumnsEnum.osd_pos_y.ToString)
                Dim osdTxtType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_type.ToString))
                Dim osdTxtDateFmt As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_date_fmt.ToString))
                Dim osdTxtTimeFmt As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_time_fmt.ToString))
                Dim osdTxtFontSize As Integer = drRow(OSDDataColumnsEnum.osd_txt_fsize.ToString)
                Dim osdTxtFcolorX As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString)
                Dim osdTxtFcolorY As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString)
                Dim osdTxtFcolorZ As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString)
                Dim osdTxtBcolorX As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString)
                Dim osdTxtBcolorY As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString)
                Dim osdTxtBcolorZ As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString)
                Dim osdTxtPlain As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_plain.ToString))
                Dim osdTxtExChannel As Integer = drRow(OSDDataColumnsEnum.osd_txt_ex_channel.ToString)
                Dim osdImgPath As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_img_path.ToString))

                Dim clOSD As New MediaConf.ClsOSD.OSDStructure

                clOSD.Token = osdToken
                clOSD.Type = osdType
                clOSD.Position.Type = osdPosType
                clOSD.Position.Pos.x = osdPosX
                clOSD.Position.Pos.y = osdPosY
                clOSD.TextString.Type = osdTxtType
                clOSD.TextString.DateFormat = osdTxtDateFmt
                clOSD.TextString.TimeFormat = osdTxtTimeFmt
                clOSD.TextString.FontSize = osdTxtFontSize
                clOSD.TextString.FontColor.X = osdTxtFcolorX
                clOSD.TextString.FontColor.Y = osdTxtFcolorY
                clOSD.TextString.FontColor.Z = osdTxtFcolorZ
                clOSD.TextString.BackgroundColor.X = osdTxtBcolorX
                clOSD.TextString.BackgroundColor.Y = osdTxtBcolorY
                clOSD.TextString.BackgroundColor.Z = osdTxtBcolorZ
                clOSD.TextString.PlainText = osdTxtPlain
                ' Any nonzero stored value becomes True: 1 or 2 gives True and 0 gives False. Add
                ' writes back only 1 or 0.
                clOSD.TextString.Extension.ChannelName = IIf(osdTxtExChannel <> 0, True, False)

                clList.Add(clOSD)
            Next
            Return clList
        End Get
    End Property

    ''' <summary>
    ''' Uses the same mapping as the parameterless OSDs but for one device only. Select with just a
    ''' filter returns current rows, so deleted rows are left out without a RowState check.
    ''' </summary>
    ReadOnly Property OSDs(deviceid As Integer) As ObjectModel.Collection(Of MediaConf.ClsOSD.OSDStructure)
        Get
            Dim clList As New ObjectModel.Collection(Of MediaConf.ClsOSD.OSDStructure)
            ' deviceid is an Integer, so the filter is a plain number comparison such as
            ' device_id=5.
            For Each drRow As DataRow In m_OSDsDT.Select("device_id=" & deviceid)
                Dim rowDeviceID As Integer = drRow(OSDDataColumnsEnum.device_id.ToString)
                Dim osdToken As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_token.ToString))
                Dim osdType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_type.ToString))
                Dim osdPosType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_pos_type.ToString))
                Dim osdPosX As Decimal = drRow(OSDDataColumnsEnum.osd_pos_x.ToString)
                Dim osdPosY As Decimal = drRow(OSDDataColumnsEnum.osd_pos_y.ToString)
                Dim osdTxtType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_type.ToString))
                Dim osdTxtDateFmt As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_date_fmt.ToString))
                Dim osdTxtTimeFmt As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_time_fmt.ToString))
                Dim osdTxtFontSize As Integer = drRow(OSDDataColumnsEnum.osd_txt_fsize.ToString)
                Dim osdTxtFcolorX As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString)
                Dim osdTxtFcolorY As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString)
                Dim osdTxtFcolorZ As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString)
                Dim osdTxtBcolorX As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString)
                Dim osdTxtBcolorY As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString)
                Dim osdTxtBcolorZ As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString)
                Dim osdTxtPlain As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_plain.ToString))
                Dim osdTxtExChannel As Integer = drRow(OSDDataColumnsEnum.osd_txt_ex_channel.ToString)
                Dim osdImgPath As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_img_path.ToString))

                Dim clOSD As New MediaConf.ClsOSD.OSDStructure

                clOSD.Token = osdToken
                clOSD.Type = osdType
                clOSD.Position.Type = osdPosType
                clOSD.Position.Pos.x = osdPosX
                clOSD.Position.Pos.y = osdPosY
                clOSD.TextString.Type = osdTxtType
                clOSD.TextString.DateFormat = osdTxtDateFmt
                clOSD.TextString.TimeFormat = osdTxtTimeFmt
                clOSD.TextString.FontSize = osdTxtFontSize
                clOSD.TextString.FontColor.X = osdTxtFcolorX
                clOSD.TextString.FontColor.Y = osdTxtFcolorY
                clOSD.TextString.FontColor.Z = osdTxtFcolorZ
                clOSD.TextString.BackgroundColor.X = osdTxtBcolorX
                clOSD.TextString.BackgroundColor.Y = osdTxtBcolorY
                clOSD.TextString.BackgroundColor.Z = osdTxtBcolorZ
                clOSD.TextString.PlainText = osdTxtPlain
                clOSD.TextString.Extension.ChannelName = IIf(osdTxtExChannel <> 0, True, False)

                clList.Add(clOSD)
            Next
            Return clList
        End Get
    End Property

    ''' <summary>
    ''' Returns the OSD for the device and token pair, or Nothing when no current row matches.
    ''' </summary>
    ReadOnly Property OSDs(deviceid As Integer, osdToken As String) As ClsOSD.OSDStructure
        Get
            ' Single quotes in the token are doubled so the filter keeps one string literal; the
            ' token ab'c becomes osd_token='ab''c'.
            Dim drList() As DataRow = m_OSDsDT.Select("device_id=" & deviceid & " and osd_token='" & Replace(osdToken, "'", "''") & "'")

            If drList.Length > 0 Then
                ' The primary key allows at most one current row per pair, so the first match is
                ' the only one.
                Dim drRow As DataRow = drList(0)

                Dim rowDeviceID As Integer = drRow(OSDDataColumnsEnum.device_id.ToString)
                Dim rowOSDToken As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_token.ToString))
                Dim osdType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_type.ToString))
                Dim osdPosType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_pos_type.ToString))
                Dim osdPosX As Decimal = drRow(OSDDataColumnsEnum.osd_pos_x.ToString)
                Dim osdPosY As Decimal = drRow(OSDDataColumnsEnum.osd_pos_y.ToString)
                Dim osdTxtType As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_type.ToString))
                Dim osdTxtDateFmt As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_date_fmt.ToString))
                Dim osdTxtTimeFmt As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_time_fmt.ToString))
                Dim osdTxtFontSize As Integer = drRow(OSDDataColumnsEnum.osd_txt_fsize.ToString)
                Dim osdTxtFcolorX As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString)
                Dim osdTxtFcolorY As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString)
                Dim osdTxtFcolorZ As Decimal = drRow(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString)
                Dim osdTxtBcolorX As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString)
                Dim osdTxtBcolorY As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString)
                Dim osdTxtBcolorZ As Decimal = drRow(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString)
                Dim osdTxtPlain As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_txt_plain.ToString))
                Dim osdTxtExChannel As Integer = drRow(OSDDataColumnsEnum.osd_txt_ex_channel.ToString)
                Dim osdImgPath As String = DBStr2Disp(drRow(OSDDataColumnsEnum.osd_img_path.ToString))

                Dim clOSD As New MediaConf.ClsOSD.OSDStructure

                clOSD.Token = rowOSDToken
                clOSD.Type = osdType
                clOSD.Position.Type = osdPosType
                clOSD.Position.Pos.x = osdPosX
                clOSD.Position.Pos.y = osdPosY
                clOSD.TextString.Type = osdTxtType
                clOSD.TextString.DateFormat = osdTxtDateFmt
                clOSD.TextString.TimeFormat = osdTxtTimeFmt
                clOSD.TextString.FontSize = osdTxtFontSize
                clOSD.TextString.FontColor.X = osdTxtFcolorX
                clOSD.TextString.FontColor.Y = osdTxtFcolorY
                clOSD.TextString.FontColor.Z = osdTxtFcolorZ
                clOSD.TextString.BackgroundColor.X = osdTxtBcolorX
                clOSD.TextString.BackgroundColor.Y = osdTxtBcolorY
                clOSD.TextString.BackgroundColor.Z = osdTxtBcolorZ
                clOSD.TextString.PlainText = osdTxtPlain
                clOSD.TextString.Extension.ChannelName = IIf(osdTxtExChannel <> 0, True, False)

                Return clOSD
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns True only when a current row has this device id and token. A row that was removed
    ''' but not yet saved does not count.
    ''' </summary>
    Public Function ContainsOSD(deviceid As Integer, osdToken As String) As Boolean
        Dim drResult() As DataRow = m_OSDsDT.Select("device_id=" & deviceid & " and osd_token='" & Replace(osdToken, "'", "''") & "'")

        If drResult.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns False and changes nothing when the pair already exists. Otherwise it adds a row in
    ''' the Added state, which SaveOSDs writes later.
    ''' </summary>
    Public Function Add(deviceid As Integer, osd As ClsOSD.OSDStructure) As Boolean
        If Not ContainsOSD(deviceid, osd.Token) Then
            Dim drNew As DataRow = m_OSDsDT.NewRow
            drNew.Item(OSDDataColumnsEnum.device_id.ToString) = deviceid
            drNew.Item(OSDDataColumnsEnum.osd_token.ToString) = osd.Token
            drNew.Item(OSDDataColumnsEnum.osd_type.ToString) = osd.Type
            drNew.Item(OSDDataColumnsEnum.osd_pos_type.ToString) = osd.Position.Type
            drNew.Item(OSDDataColumnsEnum.osd_pos_x.ToString) = osd.Position.Pos.x
            drNew.Item(OSDDataColumnsEnum.osd_pos_y.ToString) = osd.Position.Pos.y
            drNew.Item(OSDDataColumnsEnum.osd_txt_type.ToString) = osd.TextString.Type
            drNew.Item(OSDDataColumnsEnum.osd_txt_date_fmt.ToString) = osd.TextString.DateFormat
            drNew.Item(OSDDataColumnsEnum.osd_txt_time_fmt.ToString) = osd.TextString.TimeFormat
            drNew.Item(OSDDataColumnsEnum.osd_txt_fsize.ToString) = osd.TextString.FontSize
            drNew.Item(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString) = osd.TextString.FontColor.X
            drNew.Item(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString) = osd.TextString.FontColor.Y
            drNew.Item(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString) = osd.TextString.FontColor.Z
            drNew.Item(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString) = osd.TextString.BackgroundColor.X
            drNew.Item(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString) = osd.TextString.BackgroundColor.Y
            drNew.Item(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString) = osd.TextString.BackgroundColor.Z
            drNew.Item(OSDDataColumnsEnum.osd_txt_plain.ToString) = osd.TextString.PlainText
            ' Stored as 1 or 0 so the getters read it back as True or False.
            drNew.Item(OSDDataColumnsEnum.osd_txt_ex_channel.ToString) = IIf(osd.TextString.Extension.ChannelName, 1, 0)
            ' The structure mapping carries no image path, so every row added here gets an empty
            ' one.
            drNew.Item(OSDDataColumnsEnum.osd_img_path.ToString) = ""
            m_OSDsDT.Rows.Add(drNew)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Does nothing when no current row matches the device and token.
    ''' </summary>
    Public Sub Remove(deviceid As Integer, osd As ClsOSD.OSDStructure)
        Dim drList As DataRow() = m_OSDsDT.Select("device_id=" & deviceid & " and osd_token='" & Replace(osd.Token, "'", "''") & "'")
        If drList.Count > 0 Then
            ' Only one copy is recorded per key, so removing the same pair again after adding it
            ' back does not add a second delete entry.
            If m_OSDsDTDelete.Select("device_id=" & deviceid & " and osd_token='" & Replace(osd.Token, "'", "''") & "'").Count <= 0 Then
                ' ItemArray copies the field values out, so the copy can still be read after the
                ' original row is marked deleted.
                m_OSDsDTDelete.Rows.Add(drList(0).ItemArray)
            End If
            ' Delete marks a saved row Deleted, which hides it from Select and the getters. A row
            ' added since the last save is removed from the table at once.
            drList(0).Delete()
        End If
    End Sub

    ''' <summary>
    ''' Returns False if any database call throws. The delete list is cleared only after every
    ''' recorded row has gone through DeleteRow, so if that fails the list is kept for the next
    ''' attempt.
    ''' </summary>
    Function SaveOSDs() As Boolean
        Try

            For Each drRow As DataRow In m_OSDsDTDelete.Rows
                G_DBWorker.DeleteRow(drRow)
            Next
            m_OSDsDTDelete.Rows.Clear()

            ' After the deletions, the other pending changes in m_OSDsDT, such as added and edited
            ' rows, are passed to G_DBWorker.
            G_DBWorker.UpdateTable(m_OSDsDT)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the in-memory table, not the database, to backDir\TableName.json, for example
    ''' C:\bak\dt_osds.json, and returns what WriteToFile reports.
    ''' </summary>
    Public Function BackupOSDs(backDir As String) As Boolean
        Dim strJson As String = DataTableToJson(m_OSDsDT.TableName, m_OSDsDT)
        Return WriteToFile(backDir & "\" & m_OSDsDT.TableName & (".json"), strJson)
    End Function

    ''' <summary>
    ''' Any exception returns False and leaves the cache as it was.
    ''' </summary>
    Public Function RestoreOSDs(backFile As String) As Boolean
        Try
            Dim dtFromjson As DataTable = JsonToDataTable(ReadFromFile(backFile))
            ' Sets the same two-column key as LoadOSDs so the lookups work the same way once this
            ' table becomes the cache.
            dtFromjson.PrimaryKey = New DataColumn() {dtFromjson.Columns(OSDDataColumnsEnum.device_id.ToString), dtFromjson.Columns(OSDDataColumnsEnum.osd_token.ToString)}
            If Not G_DBWorker.InsertTable(dtFromjson, True) Then
                Return False
            End If
            ' The cache and the delete list change only after the database insert succeeds. The
            ' restored rows replace everything, so removals still pending from before the restore
            ' are dropped.
            m_OSDsDT = dtFromjson
            m_OSDsDTDelete.Rows.Clear()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
