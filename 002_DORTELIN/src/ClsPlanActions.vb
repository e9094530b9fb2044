' Keeps an in-memory copy of the dt_plan_acts table, keyed by plan date id, action type and start
' time, so callers can read, add, change and remove plan actions before writing them back to the
' database. Reads go through GetActionRows, which builds a DataTable.Select filter that returns
' only current rows sorted by start time, and the PlanActions properties copy those rows into
' PlanActionInfo objects. UpdateAction and RemoveAction mark rows deleted and copy their old
' values into a second table with the same schema. SavePlanActions deletes those rows from the
' database before sending the main table to UpdateTable. The constructor loads the table, and
' RestorePlanActions reloads it, which drops unsaved edits and the pending delete list.
Imports System.Collections.ObjectModel
Imports SysDBLib.ModDBLib
Imports SysUtility.modUtility

Public Class ClsPlanActions
    ''' <summary>
    ''' Working copy of dt_plan_acts. Added, changed and deleted rows keep their row state here
    ''' until SavePlanActions runs.
    ''' </summary>
    Private m_PlanActionsDT As DataTable
    ''' <summary>
    ''' Old values of rows removed through UpdateAction or RemoveAction. SavePlanActions deletes
    ''' each of these rows from the database and then empties this table.
    ''' </summary>
    Private m_PlanActionsDTDelete As DataTable

    ''' <summary>
    ''' Building an instance queries the database straight away through LoadPlanActions.
    ''' </summary>
    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        LoadPlanActions()
    End Sub

    Private Sub LoadPlanActions()
        ' A VB array bound of 2 gives the three key columns.
        Dim colPK(2) As DataColumn
        Dim strSQL As String

        strSQL = "select * from dt_plan_acts order by plan_date_id asc,act_start_time asc,act_type asc"
        m_PlanActionsDT = G_DBWorker.GetDataSet(strSQL).Tables(0)
        m_PlanActionsDT.TableName = "dt_plan_acts"
        colPK(0) = m_PlanActionsDT.Columns(PlanActionColumnsEnum.plan_date_id.ToString)
        colPK(1) = m_PlanActionsDT.Columns(PlanActionColumnsEnum.act_type.ToString)
        colPK(2) = m_PlanActionsDT.Columns(PlanActionColumnsEnum.act_start_time.ToString)
        ' With this key, adding a second row with the same date id, type and start time throws a
        ' ConstraintException, so AddAction checks for a match before it adds.
        m_PlanActionsDT.PrimaryKey = colPK

        ' Clone copies only the schema, including the primary key, so the delete list starts empty
        ' and also refuses duplicate keys.
        m_PlanActionsDTDelete = m_PlanActionsDT.Clone

    End Sub

    Public ReadOnly Property PlanActions As Collection(Of PlanActionInfo)
        Get
            Dim actInfo As PlanActionInfo
            Dim actInfolst As Collection(Of PlanActionInfo)

            If Not m_PlanActionsDT Is Nothing Then

                actInfolst = New Collection(Of PlanActionInfo)
                For Each r As DataRow In m_PlanActionsDT.Rows
                    ' Reading a column of a Deleted row throws, so rows removed since the last
                    ' load are skipped.
                    If r.RowState <> DataRowState.Deleted Then
                        actInfo = New PlanActionInfo
                        actInfo.PlanDateID = r(PlanActionColumnsEnum.plan_date_id.ToString) '--计划时间ID
                        actInfo.ActionType = r(PlanActionColumnsEnum.act_type.ToString) '--动作类型
                        actInfo.ActionStartTime = r(PlanActionColumnsEnum.act_start_time.ToString) '--开始时间
                        actInfo.ActionEndTime = r(PlanActionColumnsEnum.act_end_time.ToString) '--结束时间
                        actInfo.ActionInterval = r(PlanActionColumnsEnum.act_interval.ToString) '--动作间隔
                        actInfo.ActionOrder = r(PlanActionColumnsEnum.act_order.ToString) '--动作序列
                        actInfolst.Add(actInfo)
                    End If
                Next
                Return actInfolst
            Else
                Return Nothing
            End If

        End Get
    End Property

    ''' <summary>
    ''' The getter returns a new object, so changing it does not touch the table until it is
    ''' assigned back. The setter writes only end time, interval and order; key columns never change
    ''' here, and a key with no current row is ignored silently. Use UpdateAction to move an action
    ''' to a new key.
    ''' </summary>
    Public Property PlanActions(plan_date_id As Integer, act_type As Integer, act_start_time As String) As PlanActionInfo
        Get
            Dim drs As DataRow()
            drs = GetActionRows(plan_date_id, act_type, act_start_time)
            If drs.Length > 0 Then
                Dim act_end_time As String = drs(0)(PlanActionColumnsEnum.act_end_time.ToString) '--结束时间
                Dim act_interval As Integer = drs(0)(PlanActionColumnsEnum.act_interval.ToString) '--动作间隔
                Dim act_order As String = drs(0)(PlanActionColumnsEnum.act_order.ToString) '--动作序列
                Dim tmpAction = New PlanActionInfo With {.PlanDateID = plan_date_id, .ActionType = act_type,
                    .ActionStartTime = act_start_time, .ActionEndTime = act_end_time,
                    .ActionInterval = act_interval, .ActionOrder = act_order}
                Return tmpAction
            Else
                Return Nothing
            End If
        End Get
        Set(value As PlanActionInfo)
            Dim drs As DataRow()
            drs = GetActionRows(plan_date_id, act_type, act_start_time)
            If drs.Length > 0 Then
                drs(0)(PlanActionColumnsEnum.act_end_time.ToString) = value.ActionEndTime '--结束时间
                drs(0)(PlanActionColumnsEnum.act_interval.ToString) = value.ActionInterval '--动作间隔
                drs(0)(PlanActionColumnsEnum.act_order.ToString) = value.ActionOrder '--动作序列
            End If
        End Set
    End Property

    ''' <summary>
    ''' 返回一个计划中所有的动作
    ''' </summary>
    ''' <param name="plandateid"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PlanActions(plandateid As Integer) As Collection(Of PlanActionInfo)
        Get
            ' Returns an empty collection, not Nothing, when the plan has no actions. Rows arrive
            ' sorted by act_start_time from GetActionRows.
            Dim rs As DataRow()
            rs = GetActionRows(plandateid)
            Dim acts As Collection(Of PlanActionInfo) = New Collection(Of PlanActionInfo)
            For Each r As DataRow In rs
                Dim act_type As Integer = r(PlanActionColumnsEnum.act_type.ToString) '--动作类型
                Dim act_start_time As String = r(PlanActionColumnsEnum.act_start_time.ToString) '--开始时间
                Dim act_end_time As String = r(PlanActionColumnsEnum.act_end_time.ToString) '--结束时间
                Dim act_interval As Integer = r(PlanActionColumnsEnum.act_interval.ToString) '--动作间隔
                Dim act_order As String = r(PlanActionColumnsEnum.act_order.ToString) '--动作序列
                Dim act As PlanActionInfo = New PlanActionInfo With {.PlanDateID = plandateid, .ActionType = act_type,
                            .ActionStartTime = act_start_time, .ActionEndTime = act_end_time,
                            .ActionInterval = act_interval, .ActionOrder = act_order}
                acts.Add(act)
            Next
            Return acts
        End Get
    End Property

    Public ReadOnly Property PlanActions(plan_date_id As Integer, act_type As Integer) As Collection(Of PlanActionInfo)
        Get
            Dim rs As DataRow()
            rs = GetActionRows(plan_date_id, act_type)
            Dim acts As Collection(Of PlanActionInfo) = New Collection(Of PlanActionInfo)
            For Each r As DataRow In rs
                Dim act_start_time As String = r(PlanActionColumnsEnum.act_start_time.ToString) '--开始时间
                Dim act_end_time As String = r(PlanActionColumnsEnum.act_end_time.ToString) '--结束时间
                Dim act_interval As Integer = r(PlanActionColumnsEnum.act_interval.ToString) '--动作间隔
                Dim act_order As String = r(PlanActionColumnsEnum.act_order.ToString) '--动作序列
                Dim act As PlanActionInfo = New PlanActionInfo With {.PlanDateID = plan_date_id, .ActionType = act_type,
                            .ActionStartTime = act_start_time, .ActionEndTime = act_end_time,
                            .ActionInterval = act_interval, .ActionOrder = act_order}
                acts.Add(act)
            Next
            Return acts
        End Get
    End Property

    ''' <summary>
    ''' An act_type of -1 or an empty act_start_time leaves that column out of the filter. For
    ''' example, (5, -1, "") gives "plan_date_id=5", and (5, 2, "0800") gives "plan_date_id=5 and
    ''' act_type=2 and act_start_time='0800'".
    ''' </summary>
    Private Function GetActionRows(plan_date_id As Integer, Optional act_type As Integer = -1, Optional act_start_time As String = "") As DataRow()
        Dim strFilter, strSort As String

        strSort = "act_start_time asc"
        strFilter = "plan_date_id=" & plan_date_id
        If act_type <> -1 Then
            strFilter = strFilter & " and act_type=" & act_type
        End If
        If act_start_time <> "" Then
            strFilter = strFilter & " and act_start_time='" & act_start_time & "'"
        End If
        ' Select with a filter and sort returns current rows only, so rows marked Deleted never
        ' match.
        Return m_PlanActionsDT.Select(strFilter, strSort)

    End Function

    ''' <summary>
    ''' 添加一个计划动作：时间段的定义在系统中是固定的，开始时间全局唯一
    ''' 第一步：查找：plan_date_id，act_type，act_start_time
    ''' 第二步：添加
    ''' </summary>
    ''' <param name="act"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddAction(act As PlanActionInfo) As Boolean
        Dim drs As DataRow()
        Dim dr As DataRow

        '--第一步：查找：plan_date_id，act_type，act_start_time
        drs = GetActionRows(act.PlanDateID, act.ActionType, act.ActionStartTime)
        ' An existing current row with the same key makes the add fail without changing anything.
        If drs.Length > 0 Then
            Return False
        End If

        '--第二步：添加
        dr = m_PlanActionsDT.NewRow
        dr(PlanActionColumnsEnum.plan_date_id.ToString) = act.PlanDateID
        dr(PlanActionColumnsEnum.act_type.ToString) = act.ActionType
        dr(PlanActionColumnsEnum.act_start_time.ToString) = act.ActionStartTime
        ' The key columns are set before the row joins the table, and the primary key is checked
        ' at that point. The other columns are filled afterwards on the already added row.
        m_PlanActionsDT.Rows.Add(dr)
        dr(PlanActionColumnsEnum.act_end_time.ToString) = act.ActionEndTime
        dr(PlanActionColumnsEnum.act_interval.ToString) = act.ActionInterval
        dr(PlanActionColumnsEnum.act_order.ToString) = act.ActionOrder
        Return True
    End Function

    ''' <summary>
    ''' 更新一个计划动作：时间段的定义在系统中是固定的，所以更新动作实际就是修改动作，即：先删除，再添加
    ''' 第一步：查找：plan_date_id，act_type，act_start_time
    ''' 第二步：删除
    ''' 第三步：添加
    ''' </summary>
    ''' <param name="act"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateAction(plan_date_id As Integer, act_type As Integer, act_start_time As String, act As PlanActionInfo) As Boolean
        Dim drs As DataRow()

        '--第一步：查找：plan_date_id，act_type，act_start_time
        drs = GetActionRows(plan_date_id, act_type, act_start_time)
        If drs.Count > 0 Then
            ' If the key changes and the new key is already taken, nothing is deleted. This keeps
            ' the later AddAction from failing after the old row is gone.
            If (act.PlanDateID <> plan_date_id OrElse act.ActionType <> act_type OrElse act.ActionStartTime <> act_start_time) AndAlso ContainsPlanAction(act.PlanDateID, act.ActionType, act.ActionStartTime) Then
                Return False
            End If
            '--第二步：删除
            If m_PlanActionsDTDelete.Select("plan_date_id=" & plan_date_id & " and act_type=" & act_type & " and act_start_time='" & act_start_time & "'").Count <= 0 Then
                ' ItemArray holds the row's current values, so later edits made through the
                ' PlanActions setter are recorded too.
                m_PlanActionsDTDelete.Rows.Add(drs(0).ItemArray)
            End If
            drs(0).Delete()

            '--第三步：添加
            AddAction(act)
            Return True
        End If
        Return False

    End Function

    Public Sub RemoveAction(plan_date_id As Integer, act_type As Integer, act_start_time As String)
        Dim ds As DataRow()

        ds = GetActionRows(plan_date_id, act_type, act_start_time)
        ' An unknown key does nothing.
        If ds.Count > 0 Then
            If m_PlanActionsDTDelete.Select("plan_date_id=" & plan_date_id & " and act_type=" & act_type & " and act_start_time='" & act_start_time & "'").Count <= 0 Then
                m_PlanActionsDTDelete.Rows.Add(ds(0).ItemArray)
            End If
            ds(0).Delete()
        End If

    End Sub

    Public Function ContainsPlanAction(plan_date_id As Integer, act_type As Integer, act_start_time As String) As Boolean

        If GetActionRows(plan_date_id, act_type, act_start_time).Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Looks for another action of the same plan and type whose time range overlaps [new start, new
    ''' end). A non-empty act_start_time leaves out the row being edited, and an empty one checks
    ''' every row. Times are compared as integers, and CLng throws on non-numeric input.
    ''' </summary>
    Public Function ContainsPlanAction(plan_date_id As Integer, act_type As Integer, act_start_time As String, new_act_start_time As String, new_act_end_time As String) As Boolean
        Dim strFilter As String

        strFilter = "plan_date_id=" & plan_date_id
        strFilter = strFilter & " and act_type=" & act_type
        If act_start_time <> "" Then
            strFilter = strFilter & " and act_start_time<>'" & act_start_time & "'"
        End If
        ' "1=2" is always false, so each overlap test below can start with " or".
        strFilter = strFilter & " and (1=2"
        ' For example, existing 800-1000 against new 900-1100 matches here, since 800<=900 and
        ' 1000>900. Existing 800-900 against new 900-1000 fails all four tests, so ranges that
        ' only touch do not count as overlapping.
        strFilter = strFilter & " or (convert(act_start_time,System.Int32)<=" & CLng(new_act_start_time) & " and convert(act_end_time,System.Int32)>" & CLng(new_act_start_time) & ")"
        strFilter = strFilter & " or (convert(act_start_time,System.Int32)<" & CLng(new_act_end_time) & " and convert(act_end_time,System.Int32)>=" & CLng(new_act_end_time) & ")"
        strFilter = strFilter & " or (convert(act_start_time,System.Int32)>=" & CLng(new_act_start_time) & " and convert(act_start_time,System.Int32)<" & CLng(new_act_end_time) & ")"
        strFilter = strFilter & " or (convert(act_end_time,System.Int32)>" & CLng(new_act_start_time) & " and convert(act_end_time,System.Int32)<=" & CLng(new_act_end_time) & ")"
        strFilter = strFilter & " )"

        If m_PlanActionsDT.Select(strFilter).Length > 0 Then
            Return True
        End If
        Return False

    End Function

    Public Function SavePlanActions() As Boolean

        Dim drs As DataRow()
        Dim dr As DataRow

        ' PlanActions lists current rows of this same table, so each lookup normally finds the row
        ' it came from and writes its own values back. A new row is created only when no current
        ' row matches.
        For Each act In PlanActions
            drs = m_PlanActionsDT.Select("plan_date_id=" & act.PlanDateID & " and act_type=" & act.ActionType & " and act_start_time='" & act.ActionStartTime & "'")
            If drs.Count > 0 Then
                dr = drs(0)
            Else
                dr = m_PlanActionsDT.NewRow
                dr(PlanActionColumnsEnum.plan_date_id.ToString) = act.PlanDateID
                dr(PlanActionColumnsEnum.act_type.ToString) = act.ActionType
                dr(PlanActionColumnsEnum.act_start_time.ToString) = act.ActionStartTime
                m_PlanActionsDT.Rows.Add(dr)
            End If

            dr(PlanActionColumnsEnum.act_end_time.ToString) = act.ActionEndTime '--结束时间
            dr(PlanActionColumnsEnum.act_interval.ToString) = act.ActionInterval '--动作间隔
            dr(PlanActionColumnsEnum.act_order.ToString) = act.ActionOrder '--动作序列
        Next

        '--删除被修改了的行,删除掉已经被修改了的时间段（新记录已经在dt_plan_acts中增添）
        Try
            For Each r As DataRow In m_PlanActionsDTDelete.Rows
                ' Deletes are sent before UpdateTable, so when UpdateAction kept the same key, the
                ' old database row is removed before the new one is written.
                G_DBWorker.DeleteRow(r) '--老的纪录
            Next
            ' The list is only cleared after every delete succeeds, so if a delete throws, its
            ' rows stay for the next save. If UpdateTable fails, the deletes are already done and
            ' the list is already empty.
            m_PlanActionsDTDelete.Rows.Clear()

            '--保存
            If Not G_DBWorker.UpdateTable(m_PlanActionsDT) Then Return False
            Return True
        Catch ex As Exception
            ' Any exception during the deletes or the update is reported only as False.
            Return False
        End Try

    End Function

    Public Function BackupPlanActions(backDir As String) As Boolean
        Dim strJson As String

        ' The whole in-memory table is serialized under the name dt_plan_acts, including edits
        ' that have not been saved yet.
        strJson = DataTableToJson(m_PlanActionsDT.TableName, m_PlanActionsDT)
        ' The file is backDir\dt_plan_acts.json.
        Return WriteToFile(backDir & "\" & m_PlanActionsDT.TableName & ".json", strJson)

    End Function

    ''' <summary>
    ''' Returns False when reading, converting or inserting fails. The in-memory table is then left
    ''' as it was.
    ''' </summary>
    Public Function RestorePlanActions(backFile As String) As Boolean
        Dim tb As DataTable

        Try
            tb = JsonToDataTable(ReadFromFile(backFile))
            If Not G_DBWorker.InsertTable(tb, True) Then
                Return False
            End If
            ' The in-memory table is reloaded only after truncate and insert both succeed.
            LoadPlanActions()
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Member names are used through ToString as the column names, so renaming a member breaks
    ''' every column lookup in this class.
    ''' </summary>
    Private Enum PlanActionColumnsEnum
        plan_date_id
        act_type
        act_start_time
        act_end_time
        act_interval
        act_order
    End Enum

    ''' <summary>
    ''' Plain value holder copied out of and into table rows. The first three properties form the
    ''' key that every lookup uses.
    ''' </summary>
    Public Class PlanActionInfo
        Public Property PlanDateID As Integer '--计划时间ID
        Public Property ActionType As Integer '--动作类型
        Public Property ActionStartTime As String '--开始时间
        Public Property ActionEndTime As String '--结束时间
        Public Property ActionInterval As Integer '--动作间隔
        Public Property ActionOrder As String '--动作序列
        Public Property ActionLastTime As Date '--最近一次执行时间
    End Class

End Class
