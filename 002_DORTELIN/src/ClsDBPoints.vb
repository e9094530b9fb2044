' Keeps the point table in memory in two forms: a DataTable that mirrors the database rows, and a
' dictionary of DBPointInfo objects keyed by point name. Callers change the dictionary through
' Add, Remove and the indexed Points property. SavePoints then copies those changes into the
' table, sends queued deletions and updates the database. Removed rows wait in a separate table
' until that save, so that their IDs still count as taken. BackupPoints and RestorePoints move the
' whole table to and from a JSON file.
Imports SysDBLib
Imports SysUtility

Public Class ClsDBPoints
    Public Class DBPointInfo
        ''' <summary>
        ''' ParentPointID holds the PointID of another point, which is how points form a tree.
        ''' </summary>
        Public PointID As Integer
        Public PointName As String
        Public ParentPointID As Integer
    End Class
#Region "定义点位数据表列索引"
    ''' <summary>
    ''' Each member is used through ToString as a column name, so the names must match the database
    ''' columns; the numeric values are not used.
    ''' </summary>
    Enum PointDataColumnsEnum
        point_id = 0
        point_name = 1
        parent_point_id = 2
    End Enum
#End Region
#Region "定义内部成员变量"
    ''' <summary>
    ''' Keyed by point name, so two points cannot share a name.
    ''' </summary>
    Private m_Points As Dictionary(Of String, DBPointInfo)
    Private m_PointsDT As DataTable
    ''' <summary>
    ''' Holds copies of rows removed since the last save; Rows.Remove detaches a row instead of
    ''' marking it Deleted, so UpdateTable alone would never delete it in the database.
    ''' </summary>
    Private m_PointsDTDelete As DataTable
#End Region
    Public Sub New()
        Init()
    End Sub
    Private Sub Init()
        '初始化点位数据
        LoadPoints()
    End Sub
    Private Sub LoadPoints()
        Dim PKey(0) As DataColumn
        '加载所有点位
        m_PointsDT = G_DBWorker.GetDataSet("select * from dt_points").Tables(0)

        m_PointsDT.TableName = "dt_points"
        ' With point_id as primary key, adding a row with an existing ID throws.
        PKey(0) = m_PointsDT.Columns(PointDataColumnsEnum.point_id.ToString)
        m_PointsDT.PrimaryKey = PKey
        ' Clone copies only the schema, so the deletion table starts empty but matches column for
        ' column.
        m_PointsDTDelete = m_PointsDT.Clone

        m_Points = New Dictionary(Of String, DBPointInfo)
        If m_PointsDT IsNot Nothing Then
            ' Every row needs non-null id, name and parent id, and names must be unique, or CStr
            ' or Dictionary.Add throws.
            For Each R As DataRow In m_PointsDT.Rows
                Dim pointid As String = CStr(R(PointDataColumnsEnum.point_id.ToString))
                Dim pointname As String = CStr(R(PointDataColumnsEnum.point_name.ToString))
                Dim par_pointid As String = CStr(R(PointDataColumnsEnum.parent_point_id.ToString))

                Dim P As New DBPointInfo()
                P.PointID = CInt(pointid)
                P.PointName = pointname
                P.ParentPointID = CInt(par_pointid)
                m_Points.Add(pointname, P)
            Next
        End If
    End Sub
    Public ReadOnly Property Points() As Dictionary(Of String, DBPointInfo).ValueCollection
        Get
            Return m_Points.Values
        End Get
    End Property
    ''' <summary>
    ''' The setter changes only the dictionary; the table picks up the change at SavePoints.
    ''' </summary>
    Public Property Points(ByVal pointname As String) As DBPointInfo
        Get
            Return m_Points(pointname)
        End Get
        Set(ByVal value As ClsDBPoints.DBPointInfo)
            m_Points(pointname) = value
        End Set
    End Property
    Public ReadOnly Property PointName(ByVal pointid As Integer) As String
        Get
            ' For pointid 7 the filter is "point_id=7"; an unknown ID yields String.Empty instead
            ' of an error.
            Dim DR() As DataRow = m_PointsDT.Select("point_id=" & pointid)
            If DR.Count > 0 Then
                Return CStr(DR(0)(PointDataColumnsEnum.point_name.ToString))
            Else
                Return String.Empty
            End If
        End Get
    End Property
    Public Function ContainsPointName(ByVal pointname As String) As Boolean
        Return m_Points.ContainsKey(pointname)
    End Function

    Public Function ContainsPointID(pointid As Integer) As Boolean
        If m_PointsDT.Select("point_id=" & pointid).Count > 0 Then
            Return True
        ElseIf m_PointsDTDelete.Select("point_id=" & pointid).Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function Add(ByVal pointname As String, ByVal point As DBPointInfo) As Boolean
        If m_Points.ContainsKey(pointname) Then
            Return False
        Else
            ' The dictionary key is the pointname argument, while the row stores point.PointName;
            ' the two are not checked against each other.
            Dim NewRow As DataRow = m_PointsDT.NewRow()
            NewRow(PointDataColumnsEnum.point_id.ToString) = point.PointID
            m_PointsDT.Rows.Add(NewRow)

            NewRow(PointDataColumnsEnum.point_name.ToString) = point.PointName
            NewRow(PointDataColumnsEnum.parent_point_id.ToString) = point.ParentPointID

            m_Points.Add(pointname, point)
            Return True
        End If
    End Function

    Public Sub Remove(pointname As String)
        If Not m_Points.ContainsKey(pointname) Then
            Return
        End If
        Dim pointid As Integer = Me.Points(pointname).PointID

        Dim R() As DataRow = m_PointsDT.Select("point_id=" & pointid)

        If R.Count > 0 Then
            If m_Points.ContainsKey(pointname) Then
                m_Points.Remove(pointname)
            End If

            If m_PointsDTDelete.Select("point_id=" & pointid).Count <= 0 Then
                ' ItemArray copies the values into a new row, because R(0) is about to leave
                ' m_PointsDT.
                m_PointsDTDelete.Rows.Add(R(0).ItemArray)
            End If

            m_PointsDT.Rows.Remove(R(0))
        End If

    End Sub
    Public Function SavePoints() As Boolean
        Try
            ' Rows are matched by ID, so a point whose name changed updates its existing row, and
            ' an unmatched ID gets a new row.
            For Each P As DBPointInfo In Me.Points
                Dim R() As DataRow = m_PointsDT.Select("point_id=" & P.PointID)
                Dim NewRow As DataRow
                If R.Count > 0 Then
                    NewRow = R(0)
                Else
                    NewRow = m_PointsDT.NewRow()
                    NewRow(PointDataColumnsEnum.point_id.ToString) = P.PointID
                    m_PointsDT.Rows.Add(NewRow)
                End If
                NewRow(PointDataColumnsEnum.point_name.ToString) = P.PointName
                NewRow(PointDataColumnsEnum.parent_point_id.ToString) = P.ParentPointID

            Next
            ' A point renamed in the tree is keyed by its new name from here on.
            m_Points = m_Points.Values.ToDictionary(Function(p) p.PointName)

            '删除数据库中的数据
            For Each R As DataRow In m_PointsDTDelete.Rows
                ' Deletions are sent before UpdateTable writes the remaining rows.
                G_DBWorker.DeleteRow(R)
            Next
            ' Clearing keeps a later save from sending the same deletes again.
            m_PointsDTDelete.Rows.Clear()

            '保存数据数据库中
            G_DBWorker.UpdateTable(m_PointsDT)

            Return True

        Catch ex As Exception
            ' Any failure returns False; changes already copied into the table stay in memory.
            Return False
        End Try
    End Function
    Public Function BackupPoints(ByVal backDir As String) As Boolean
        Dim jStr = SysDBLib.ModDBLib.DataTableToJson(m_PointsDT.TableName, m_PointsDT)
        ' With backDir "backup" the file is "backup\dt_points.json".
        Return SysUtility.modUtility.WriteToFile(backDir + "\" + m_PointsDT.TableName + ".json", jStr)
    End Function
    Public Function RestorePoints(ByVal backFile As String) As Boolean
        Try
            Dim DT As DataTable = SysDBLib.ModDBLib.JsonToDataTable(SysUtility.modUtility.ReadFromFile(backFile))

            If Not G_DBWorker.InsertTable(DT, True) Then
                Return False
            End If
            m_PointsDT = DT
            ' Reloads from the database, so the table, the dictionary and the deletion table
            ' reflect the restored rows.
            LoadPoints()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
