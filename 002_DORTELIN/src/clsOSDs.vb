' Keeps the dt_osds table in memory as a DataTable keyed by device id and OSD token, and maps its
' rows to and from ClsOSD.OSDStructure values. Construction loads the table. The read-only OSDs
' properties and ContainsOSD query it, while Add and Remove change it only in memory. Removed rows
' are copied into a second table with the same schema, so SaveOSDs can delete them from the
' database before writing the remaining changes. BackupOSDs and RestoreOSDs move the whole table
' through a JSON file, and a restore reloads the in-memory tables afterwards.
Imports SysUtility.modUtility
Imports System.Collections.ObjectModel
Imports SysDBLib
Imports SysONVIF.MediaConf

Public Class ClsOSDs

    ''' <summary>
    ''' Working copy of dt_osds: Add and Remove change it, SaveOSDs pushes it to the database, and
    ''' LoadOSDs replaces it.
    ''' </summary>
    Private m_OSDsDT As DataTable
    ''' <summary>
    ''' Holds value copies of removed rows until SaveOSDs deletes them; it shares the main table's
    ''' schema and primary key, so each key can appear in it only once.
    ''' </summary>
    Private m_OSDsDTDelete As DataTable

    Public Sub New()
        Init()

    End Sub

    Private Sub Init()
        LoadOSDs()
    End Sub

    ''' <summary>
    ''' Replaces both tables with fresh ones from the database, so any Add or Remove not yet saved
    ''' is discarded, including when RestoreOSDs calls it.
    ''' </summary>
    Private Sub LoadOSDs()
        Dim cols(1) As DataColumn
        m_OSDsDT = G_DBWorker.GetDataSet("select * from dt_osds").Tables(0)
        ' BackupOSDs builds both the JSON name and the file name from this, e.g.
        ' backDir\dt_osds.json.
        m_OSDsDT.TableName = "dt_osds"
        cols(0) = m_OSDsDT.Columns(OSDDataColumnsEnum.device_id.ToString)
        cols(1) = m_OSDsDT.Columns(OSDDataColumnsEnum.osd_token.ToString)
        ' Composite key of device_id and osd_token: the same token may exist on several devices
        ' but only once per device.
        m_OSDsDT.PrimaryKey = cols
        ' Clone copies the structure and constraints, including the primary key, but no rows.
        m_OSDsDTDelete = m_OSDsDT.Clone()
    End Sub

    ''' <summary>
    ''' Builds a new collection of new structures on every read, so editing what is returned does
    ''' not touch the table; only Add and Remove do that.
    ''' </summary>
    Public ReadOnly Property OSDs As Collection(Of ClsOSD.OSDStructure)
        Get
            Dim osdlist As Collection(Of ClsOSD.OSDStructure) = New Collection(Of ClsOSD.OSDStructure)

            For Each osdRow As DataRow In m_OSDsDT.Rows
                ' Rows removed by Remove stay in Rows in the Deleted state until the table is
                ' reloaded, and reading their fields would throw, so they are skipped here.
                If osdRow.RowState = DataRowState.Deleted Then Continue For
                ' Each column is converted implicitly to the local variable's type, so a null
                ' value in a column makes the read fail.
                Dim deviceId As Integer = osdRow(OSDDataColumnsEnum.device_id.ToString)
                Dim osdToken As String = osdRow(OSDDataColumnsEnum.osd_token.ToString)
                Dim osdType As String = osdRow(OSDDataColumnsEnum.osd_type.ToString)

                Dim osdPosType As String = osdRow(OSDDataColumnsEnum.osd_pos_type.ToString)
                Dim osdPosX As Decimal = osdRow(OSDDataColumnsEnum.osd_pos_x.ToString)
                Dim osdPosY As Decimal = osdRow(OSDDataColumnsEnum.osd_pos_y.ToString)

                Dim osdTxtType As String = osdRow(OSDDataColumnsEnum.osd_txt_type.ToString)
                Dim osdTxtFontSize As Integer = osdRow(OSDDataColumnsEnum.osd_txt_fsize.ToString)
                Dim osdTxtFontColorX As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString)
                Dim osdTxtFontColorY As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString)
                Dim osdTxtFontColorZ As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString)

                Dim osdTxtBGColorX As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString)
                Dim osdTxtBGColorY As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString)
                Dim osdTxtBGColorZ As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString)
                Dim osdTxtPlainTxt As String = osdRow(OSDDataColumnsEnum.osd_txt_plain.ToString)

                Dim osdTxtExChannel As Integer = osdRow(OSDDataColumnsEnum.osd_txt_ex_channel.ToString)
                Dim osdImgPath As String = osdRow(OSDDataColumnsEnum.osd_img_path.ToString)

                Dim osd As New ClsOSD.OSDStructure
                osd.Token = osdToken
                osd.Type = osdType

                osd.Position.Type = osdPosType
                ' Positions and colours are held as Decimal in the table and converted to Double
                ' for the structure; Add writes the Double back and the column converts it again.
                osd.Position.Pos.x = Convert.ToDouble(osdPosX)
                osd.Position.Pos.y = Convert.ToDouble(osdPosY)

                osd.TextString.Type = osdTxtType
                osd.TextString.FontSize = osdTxtFontSize
                osd.TextString.FontColor.X = Convert.ToDouble(osdTxtFontColorX)
                osd.TextString.FontColor.Y = Convert.ToDouble(osdTxtFontColorY)
                osd.TextString.FontColor.Z = Convert.ToDouble(osdTxtFontColorZ)

                osd.TextString.BackgroundColor.X = Convert.ToDouble(osdTxtBGColorX)
                osd.TextString.BackgroundColor.Y = Convert.ToDouble(osdTxtBGColorY)
                osd.TextString.BackgroundColor.Z = Convert.ToDouble(osdTxtBGColorZ)

                osd.TextString.PlainText = osdTxtPlainTxt
                ' The stored integer flag becomes a Boolean: any non-zero value gives True and 0
                ' gives False, matching the 1 or 0 that Add stores.
                osd.TextString.Extension.ChannelName = IIf(osdTxtExChannel, True, False)
                osdlist.Add(osd)
            Next

            Return osdlist
        End Get
    End Property

    Public ReadOnly Property OSDs(deviceid As Integer) As Collection(Of ClsOSD.OSDStructure)
        Get
            Dim osdlist As Collection(Of ClsOSD.OSDStructure) = New Collection(Of ClsOSD.OSDStructure)
            ' Select returns only current rows by default, so removed rows are left out here
            ' without an explicit state check.
            Dim osdRows As DataRow() = m_OSDsDT.Select("device_id=" & deviceid)

            For Each osdRow As DataRow In osdRows
                Dim osdDeviceId As Integer = osdRow(OSDDataColumnsEnum.device_id.ToString)
                Dim osdToken As String = osdRow(OSDDataColumnsEnum.osd_token.ToString)
                Dim osdType As String = osdRow(OSDDataColumnsEnum.osd_type.ToString)

                Dim osdPosType As String = osdRow(OSDDataColumnsEnum.osd_pos_type.ToString)
                Dim osdPosX As Decimal = osdRow(OSDDataColumnsEnum.osd_pos_x.ToString)
                Dim osdPosY As Decimal = osdRow(OSDDataColumnsEnum.osd_pos_y.ToString)

                Dim osdTxtType As String = osdRow(OSDDataColumnsEnum.osd_txt_type.ToString)
                Dim osdTxtFontSize As Integer = osdRow(OSDDataColumnsEnum.osd_txt_fsize.ToString)
                Dim osdTxtFontColorX As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString)
                Dim osdTxtFontColorY As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString)
                Dim osdTxtFontColorZ As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString)

                Dim osdTxtBGColorX As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString)
                Dim osdTxtBGColorY As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString)
                Dim osdTxtBGColorZ As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString)
                Dim osdTxtPlainTxt As String = osdRow(OSDDataColumnsEnum.osd_txt_plain.ToString)

                Dim osdTxtExChannel As Integer = osdRow(OSDDataColumnsEnum.osd_txt_ex_channel.ToString)
                Dim osdImgPath As String = osdRow(OSDDataColumnsEnum.osd_img_path.ToString)

                Dim osd As New ClsOSD.OSDStructure
                osd.Token = osdToken
                osd.Type = osdType

                osd.Position.Type = osdPosType
                osd.Position.Pos.x = Convert.ToDouble(osdPosX)
                osd.Position.Pos.y = Convert.ToDouble(osdPosY)

                osd.TextString.Type = osdTxtType
                osd.TextString.FontSize = osdTxtFontSize
                osd.TextString.FontColor.X = Convert.ToDouble(osdTxtFontColorX)
                osd.TextString.FontColor.Y = Convert.ToDouble(osdTxtFontColorY)
                osd.TextString.FontColor.Z = Convert.ToDouble(osdTxtFontColorZ)

                osd.TextString.BackgroundColor.X = Convert.ToDouble(osdTxtBGColorX)
                osd.TextString.BackgroundColor.Y = Convert.ToDouble(osdTxtBGColorY)
                osd.TextString.BackgroundColor.Z = Convert.ToDouble(osdTxtBGColorZ)

                osd.TextString.PlainText = osdTxtPlainTxt
                osd.TextString.Extension.ChannelName = IIf(osdTxtExChannel, True, False)
                osdlist.Add(osd)
            Next

            Return osdlist
        End Get
    End Property

    Public ReadOnly Property OSDs(deviceid As Integer, osdToken As String) As ClsOSD.OSDStructure
        Get
            ' Filters on both key columns; because they form the primary key, at most one current
            ' row can match, so taking the first one is enough.
            Dim osdRows As DataRow() = m_OSDsDT.Select("device_id=" & deviceid & " and osd_token='" & osdToken & "'")

            If osdRows.Length > 0 Then
                Dim osdRow As DataRow = osdRows(0)

                Dim osdDeviceId As Integer = osdRow(OSDDataColumnsEnum.device_id.ToString)
                Dim osdToken_ As String = osdRow(OSDDataColumnsEnum.osd_token.ToString)
                Dim osdType As String = osdRow(OSDDataColumnsEnum.osd_type.ToString)

                Dim osdPosType As String = osdRow(OSDDataColumnsEnum.osd_pos_type.ToString)
                Dim osdPosX As Decimal = osdRow(OSDDataColumnsEnum.osd_pos_x.ToString)
                Dim osdPosY As Decimal = osdRow(OSDDataColumnsEnum.osd_pos_y.ToString)

                Dim osdTxtType As String = osdRow(OSDDataColumnsEnum.osd_txt_type.ToString)
                Dim osdTxtFontSize As Integer = osdRow(OSDDataColumnsEnum.osd_txt_fsize.ToString)
                Dim osdTxtFontColorX As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString)
                Dim osdTxtFontColorY As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString)
                Dim osdTxtFontColorZ As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString)

                Dim osdTxtBGColorX As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString)
                Dim osdTxtBGColorY As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString)
                Dim osdTxtBGColorZ As Decimal = osdRow(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString)
                Dim osdTxtPlainTxt As String = osdRow(OSDDataColumnsEnum.osd_txt_plain.ToString)

                Dim osdTxtExChannel As Integer = osdRow(OSDDataColumnsEnum.osd_txt_ex_channel.ToString)
                Dim osdImgPath As String = osdRow(OSDDataColumnsEnum.osd_img_path.ToString)

                Dim osd As New ClsOSD.OSDStructure
                osd.Token = osdToken_
                osd.Type = osdType

                osd.Position.Type = osdPosType
                osd.Position.Pos.x = Convert.ToDouble(osdPosX)
                osd.Position.Pos.y = Convert.ToDouble(osdPosY)

                osd.TextString.Type = osdTxtType
                osd.TextString.FontSize = osdTxtFontSize
                osd.TextString.FontColor.X = Convert.ToDouble(osdTxtFontColorX)
                osd.TextString.FontColor.Y = Convert.ToDouble(osdTxtFontColorY)
                osd.TextString.FontColor.Z = Convert.ToDouble(osdTxtFontColorZ)

                osd.TextString.BackgroundColor.X = Convert.ToDouble(osdTxtBGColorX)
                osd.TextString.BackgroundColor.Y = Convert.ToDouble(osdTxtBGColorY)
                osd.TextString.BackgroundColor.Z = Convert.ToDouble(osdTxtBGColorZ)

                osd.TextString.PlainText = osdTxtPlainTxt

                osd.TextString.Extension.ChannelName = IIf(osdTxtExChannel, True, False)

                Return osd
            End If

            ' No matching row, including one already removed but not yet saved, gives Nothing, so
            ' callers must check the result before using it.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Uses the same filter as the single-OSD lookup, so a removed but unsaved row counts as
    ''' absent.
    ''' </summary>
    Public Function ContainsOSD(deviceid As Integer, osdToken As String) As Boolean
        Dim osds As DataRow() = m_OSDsDT.Select("device_id=" & deviceid & " and osd_token='" & osdToken & "'")

        If osds.Length > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns False and changes nothing when the device already has an OSD with this token,
    ''' instead of letting the primary key throw on Rows.Add.
    ''' </summary>
    Public Function Add(deviceid As Integer, osd As ClsOSD.OSDStructure) As Boolean
        If ContainsOSD(deviceid, osd.Token) Then
            Return False
        End If

        Dim osdRow As DataRow = m_OSDsDT.NewRow()

        osdRow(OSDDataColumnsEnum.device_id.ToString) = deviceid
        osdRow(OSDDataColumnsEnum.osd_token.ToString) = osd.Token
        osdRow(OSDDataColumnsEnum.osd_type.ToString) = osd.Type

        osdRow(OSDDataColumnsEnum.osd_pos_type.ToString) = osd.Position.Type
        osdRow(OSDDataColumnsEnum.osd_pos_x.ToString) = osd.Position.Pos.x
        osdRow(OSDDataColumnsEnum.osd_pos_y.ToString) = osd.Position.Pos.y

        osdRow(OSDDataColumnsEnum.osd_txt_type.ToString) = osd.TextString.Type
        osdRow(OSDDataColumnsEnum.osd_txt_fsize.ToString) = osd.TextString.FontSize
        osdRow(OSDDataColumnsEnum.osd_txt_fcolor_x.ToString) = osd.TextString.FontColor.X
        osdRow(OSDDataColumnsEnum.osd_txt_fcolor_y.ToString) = osd.TextString.FontColor.Y
        osdRow(OSDDataColumnsEnum.osd_txt_fcolor_z.ToString) = osd.TextString.FontColor.Z

        osdRow(OSDDataColumnsEnum.osd_txt_bcolor_x.ToString) = osd.TextString.BackgroundColor.X
        osdRow(OSDDataColumnsEnum.osd_txt_bcolor_y.ToString) = osd.TextString.BackgroundColor.Y
        osdRow(OSDDataColumnsEnum.osd_txt_bcolor_z.ToString) = osd.TextString.BackgroundColor.Z
        osdRow(OSDDataColumnsEnum.osd_txt_plain.ToString) = osd.TextString.PlainText

        osdRow(OSDDataColumnsEnum.osd_txt_ex_channel.ToString) = IIf(osd.TextString.Extension.ChannelName, 1, 0)
        ' The image path is always stored empty; nothing from the structure is written to it.
        osdRow(OSDDataColumnsEnum.osd_img_path.ToString) = ""

        ' The row enters the Added state and reaches the database only when SaveOSDs runs.
        m_OSDsDT.Rows.Add(osdRow)

        Return True
    End Function

    ''' <summary>
    ''' Removing a device and token pair that is not present does nothing.
    ''' </summary>
    Public Sub Remove(deviceid As Integer, osd As ClsOSD.OSDStructure)
        Dim osds As DataRow() = m_OSDsDT.Select("device_id=" & deviceid & " and osd_token='" & osd.Token & "'")

        If osds.Count > 0 Then
            ' Skips a second copy of the same key, which the cloned primary key would reject; e.g.
            ' removing, adding again and removing again before a save leaves one copy.
            If m_OSDsDTDelete.Select("device_id=" & deviceid & " and osd_token='" & osd.Token & "'").Count <= 0 Then
                ' The values are copied before Delete, because a row's current values can no
                ' longer be read once it is deleted.
                m_OSDsDTDelete.Rows.Add(osds(0).ItemArray)
            End If

            ' From here on the OSDs properties and ContainsOSD no longer see this row.
            osds(0).Delete()
        End If
    End Sub

    ''' <summary>
    ''' Any exception is turned into a False result instead of being thrown.
    ''' </summary>
    Public Function SaveOSDs() As Boolean
        Try
            ' Deletes run first, one database call for each copied row.
            For Each dr As DataRow In m_OSDsDTDelete.Rows
                G_DBWorker.DeleteRow(dr)
            Next

            ' Reached only when every delete succeeded; if one throws, the copies are kept and the
            ' next save tries all of them again.
            m_OSDsDTDelete.Rows.Clear()

            ' Hands the main table to the database worker, which writes its pending changes.
            Dim savedRows = G_DBWorker.UpdateTable(m_OSDsDT)
            Return True
        Catch exp As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Member names equal the column names, and columns are indexed by each member's ToString, so
    ''' renaming a member breaks every lookup of that column.
    ''' </summary>
    Enum OSDDataColumnsEnum
        device_id
        osd_token
        osd_type

        osd_pos_type
        osd_pos_x
        osd_pos_y

        osd_txt_type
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
    ''' Serialises the in-memory table, not the database, and writes it as &lt;table name&gt;.json
    ''' under backDir; there is no Try block here, so failures propagate to the caller.
    ''' </summary>
    Public Function BackupOSDs(ByVal backDir As String) As Boolean
        Dim strJson As String = ModDBLib.DataTableToJson(m_OSDsDT.TableName, m_OSDsDT)
        Return WriteToFile(backDir & "\" & m_OSDsDT.TableName & ".json", strJson)
    End Function

    ''' <summary>
    ''' Any exception while reading the file, parsing the JSON or inserting the rows gives False.
    ''' </summary>
    Public Function RestoreOSDs(ByVal backFile As String) As Boolean
        Try
            Dim strJson As String = ReadFromFile(backFile)
            Dim targetDT As DataTable = ModDBLib.JsonToDataTable(strJson)
            If Not G_DBWorker.InsertTable(targetDT, True) Then
                Return False
            End If
            ' The in-memory table is reloaded only after both database calls have succeeded; otherwise
            ' it is left as it was.
            LoadOSDs()
            Return True
        Catch exp As System.Exception
            Return False
        End Try
    End Function
End Class
