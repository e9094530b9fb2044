' Keeps the plan-date table in memory and exposes its rows as PlanDateInfo copies, with lookups,
' add, update and remove. Edits touch only the in-memory table until SavePlanDates writes them to
' the database. Removed rows are parked in a second table so they can be deleted on save. Each
' plan date's actions live in a shared ClsPlanActions, which is cleared of that date's actions on
' remove and saved first on save.
Imports System.Collections.ObjectModel

Public Class ClsPlanDates
    ''' <summary>
    ''' Holds plain copies of one row's values, so changing a field does not change the table until
    ''' UpdatePlanDateInfo or AddPlanDateInfo is called. Its action methods go through the shared
    ''' m_PlanActions, keyed by PlanDateID.
    ''' </summary>
    Public Class PlanDateInfo
        Public PlanDateID As Integer
        Public PlanID As Integer
        Public PlanDate As String
        Public PlanDateStatus As Integer

        Public Function PlanActions() As Collection(Of ClsPlanActions.PlanActionInfo)
            Return m_PlanActions.PlanActions(PlanDateID)
        End Function

        Public Function PlanActions(acttype As Integer) As Collection(Of ClsPlanActions.PlanActionInfo)
            Return m_PlanActions.PlanActions(PlanDateID, acttype)
        End Function

        Public Function ContainsPlanAction(act_type As Integer, act_start_time As String, new_act_start_time As String, new_act_end_time As String) As Boolean
            Return m_PlanActions.ContainsPlanAction(PlanDateID, act_type, act_start_time, new_act_start_time, new_act_end_time)
        End Function
    End Class

    ''' <summary>
    ''' ToString on a member gives the column name used to index rows; the numeric values are not
    ''' used here.
    ''' </summary>
    Public Enum PDDataColumnsEnum
        plan_date_id = 0
        plan_id
        plan_date
        plan_date_status
    End Enum

    Dim m_PlanDatesDT As DataTable
    ''' <summary>
    ''' Rows removed from m_PlanDatesDT wait here until SavePlanDates deletes them from the
    ''' database.
    ''' </summary>
    Dim m_PlanDatesDTDelete As DataTable
    ''' <summary>
    ''' Shared, so constructing another ClsPlanDates replaces the actions object seen by every
    ''' instance and every PlanDateInfo.
    ''' </summary>
    Private Shared m_PlanActions As ClsPlanActions

    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        ' The actions object is created before the dates are loaded; RemovePlanDateInfo and
        ' SavePlanDates both rely on it.
        m_PlanActions = New ClsPlanActions
        LoadPlans()
    End Sub

    Private Sub LoadPlans()
        Dim col As DataColumn()
        ReDim col(0)
        m_PlanDatesDT = G_DBWorker.GetDataSet("select * from dt_plan_dates").Tables(0)
        m_PlanDatesDT.TableName = "dt_plan_dates"
        ' plan_date_id is made the primary key, so adding a second row with the same ID would
        ' raise a constraint error.
        col(0) = m_PlanDatesDT.Columns(PDDataColumnsEnum.plan_date_id.ToString)
        m_PlanDatesDT.PrimaryKey = col
        ' Clone copies only the schema, so the delete table starts empty with the same columns and
        ' key.
        m_PlanDatesDTDelete = m_PlanDatesDT.Clone
    End Sub

    Public ReadOnly Property PlanDates As Collection(Of PlanDateInfo)
        Get
            Dim rt As New Collection(Of PlanDateInfo)

            For Each dr As DataRow In m_PlanDatesDT.Rows
                ' Cells are converted implicitly, so each column must hold a value that converts
                ' to the field's type.
                Dim planid As Integer = dr(PDDataColumnsEnum.plan_id.ToString)
                Dim plandate As String = dr(PDDataColumnsEnum.plan_date.ToString)
                Dim plandateid As Integer = dr(PDDataColumnsEnum.plan_date_id.ToString)
                Dim planstatus As Integer = dr(PDDataColumnsEnum.plan_date_status.ToString)

                Dim pd As New PlanDateInfo
                pd.PlanID = planid
                pd.PlanDate = plandate
                pd.PlanDateID = plandateid
                pd.PlanDateStatus = planstatus

                rt.Add(pd)
            Next

            Return rt
        End Get
    End Property

    Public ReadOnly Property PlanDates(planid As Integer) As Collection(Of PlanDateInfo)
        Get
            ' Only the given plan's rows are returned, ordered by the plan_date column ascending;
            ' an unknown plan gives an empty collection.
            Dim drs() As DataRow = m_PlanDatesDT.Select("plan_id=" & planid, "plan_date asc")
            Dim rt As New Collection(Of PlanDateInfo)

            For Each dr As DataRow In drs
                Dim plandate As String = dr(PDDataColumnsEnum.plan_date.ToString)
                Dim plandateid As Integer = dr(PDDataColumnsEnum.plan_date_id.ToString)
                Dim planstatus As Integer = dr(PDDataColumnsEnum.plan_date_status.ToString)

                Dim pd As New PlanDateInfo
                pd.PlanDateID = plandateid
                pd.PlanID = planid
                pd.PlanDate = plandate
                pd.PlanDateStatus = planstatus

                rt.Add(pd)
            Next

            Return rt
        End Get
    End Property

    Public ReadOnly Property Actions As ClsPlanActions
        Get
            Return m_PlanActions
        End Get
    End Property

    Public ReadOnly Property PlanActions(plan_date_id As Integer) As Collection(Of ClsPlanActions.PlanActionInfo)
        Get
            Return Actions.PlanActions(plan_date_id)
        End Get
    End Property

    Public ReadOnly Property PlanActions(plan_date_id As Integer, action_type As Integer) As Collection(Of ClsPlanActions.PlanActionInfo)
        Get
            Return Actions.PlanActions(plan_date_id, action_type)
        End Get
    End Property

    ''' <summary>
    ''' Returns Nothing when no row has the ID, so callers must check before using the result.
    ''' </summary>
    Public Function GetPlanDateInfo(plandateid As Integer) As PlanDateInfo
        Dim drs() As DataRow = m_PlanDatesDT.Select("plan_date_id=" & plandateid)
        If drs.Length > 0 Then
            Dim planid As Integer = drs(0)(PDDataColumnsEnum.plan_id.ToString)
            Dim plandate As String = drs(0)(PDDataColumnsEnum.plan_date.ToString)
            Dim planstatus As Integer = drs(0)(PDDataColumnsEnum.plan_date_status.ToString)

            Return New PlanDateInfo With {.PlanID = planid, .PlanDate = plandate, .PlanDateID = plandateid,
                .PlanDateStatus = planstatus}
        Else
            Return Nothing
        End If
    End Function

    Public Function GetPlanDateInfo(planid As Integer, plandate As String) As PlanDateInfo
        Dim drs() As DataRow = m_PlanDatesDT.Select("plan_id=" & planid & " and plan_date='" & plandate & "'")
        If drs.Length > 0 Then
            Dim plandateid As Integer = drs(0)(PDDataColumnsEnum.plan_date_id.ToString)
            Dim planstatus As Integer = drs(0)(PDDataColumnsEnum.plan_date_status.ToString)

            Return New PlanDateInfo With {.PlanID = planid, .PlanDate = plandate, .PlanDateID = plandateid,
                .PlanDateStatus = planstatus}
        Else
            Return Nothing
        End If
    End Function

    Public Function ContainsPlanDate(planid As Integer, plandate As String) As Boolean
        If m_PlanDatesDT.Select("plan_id=" & planid & " and plan_date='" & plandate & "'").Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Excludes the row being edited. For example, if plan 5 has ID 1 on date X, checking ID 1 with
    ''' date X finds only itself and returns False.
    ''' </summary>
    Public Function ContainsOtherPlanDate(planid As Integer, plandateid As Integer, plandate As String) As Boolean
        If m_PlanDatesDT.Select("plan_id=" & planid & " and plan_date_id<>" & plandateid & " and plan_date='" & plandate & "'").Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsPlanDateID(plandateid As Integer) As Boolean
        If m_PlanDatesDT.Select("plan_date_id=" & plandateid).Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns the smallest non-negative ID not in the table. With IDs 0, 1 and 3 present, the loop
    ''' tests 0, 1 and 2 and returns 2.
    ''' </summary>
    Public Function GetNewPlanDateID() As Integer
        Dim i As Integer = 0

        While (ContainsPlanDateID(i))
            i += 1
        End While

        Return i
    End Function

    Public Function AddPlanDateInfo(pd As PlanDateInfo) As Boolean

        ' The check returns False instead of letting Rows.Add fail on the primary key.
        If ContainsPlanDateID(pd.PlanDateID) Then
            Return False
        End If

        Dim dr As DataRow = m_PlanDatesDT.NewRow
        dr(PDDataColumnsEnum.plan_date_id.ToString) = pd.PlanDateID
        ' The row is added with only its key set; the remaining cells are filled in afterwards.
        m_PlanDatesDT.Rows.Add(dr)

        dr(PDDataColumnsEnum.plan_id.ToString) = pd.PlanID
        dr(PDDataColumnsEnum.plan_date.ToString) = pd.PlanDate
        dr(PDDataColumnsEnum.plan_date_status.ToString) = pd.PlanDateStatus

        Return True
    End Function

    Public Function UpdatePlanDateInfo(pd As PlanDateInfo) As Boolean

        ' Only the date and status are written; PlanID is left as stored. An unknown ID returns
        ' False and changes nothing.
        If ContainsPlanDateID(pd.PlanDateID) Then
            Dim dr() As DataRow = m_PlanDatesDT.Select("plan_date_id=" & pd.PlanDateID)
            dr(0)(PDDataColumnsEnum.plan_date.ToString) = pd.PlanDate
            dr(0)(PDDataColumnsEnum.plan_date_status.ToString) = pd.PlanDateStatus
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The ID arrives as a string and is converted implicitly when passed to the action methods.
    ''' </summary>
    Public Sub RemovePlanDateInfo(plandateid As String)
        Dim drs() As DataRow = m_PlanDatesDT.Select("plan_date_id=" & plandateid)
        If drs.Count > 0 Then
            ' The date's actions are removed first, so none remain tied to a date that no longer
            ' exists.
            Dim pas As Collection(Of ClsPlanActions.PlanActionInfo) = m_PlanActions.PlanActions(plandateid)

            For Each pa As ClsPlanActions.PlanActionInfo In pas
                m_PlanActions.RemoveAction(plandateid, pa.ActionType, pa.ActionStartTime)
            Next

            ' The values are copied through ItemArray because a row cannot belong to two tables.
            ' The check keeps the same ID from being queued twice.
            If m_PlanDatesDTDelete.Select("plan_date_id=" & plandateid).Count <= 0 Then
                m_PlanDatesDTDelete.Rows.Add(drs(0).ItemArray)
            End If

            ' Rows.Remove detaches the row instead of marking it deleted, so UpdateTable never
            ' sees it. The delete table is the only record of the removal.
            m_PlanDatesDT.Rows.Remove(drs(0))
        End If
    End Sub

    Public Function SavePlanDates() As Boolean
        ' A failed step or an exception returns False, and the steps done before it stay done.
        Try
            ' Actions are saved before any date rows are deleted or updated.
            If Not m_PlanActions.SavePlanActions() Then Return False

            For Each dr As DataRow In m_PlanDatesDTDelete.Rows
                G_DBWorker.DeleteRow(dr)
            Next

            ' The queue is cleared before UpdateTable runs, so if that call fails the deletes
            ' already made are not repeated.
            m_PlanDatesDTDelete.Rows.Clear()

            If Not G_DBWorker.UpdateTable(m_PlanDatesDT) Then Return False

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function BackupPlanDates(backDir As String) As Boolean
        Dim val As String = SysDBLib.ModDBLib.DataTableToJson(m_PlanDatesDT.TableName, m_PlanDatesDT)
        ' The file is named after the table inside backDir. For example, backDir "bk" gives
        ' "bk\dt_plan_dates.json".
        Return SysUtility.modUtility.WriteToFile(backDir & "\" & m_PlanDatesDT.TableName & ".json", val)
    End Function

    Public Function RestorePlanDates(backFile As String) As Boolean
        Try
            ' The JSON is turned back into a DataTable and inserted into the database before the
            ' in-memory table is touched.
            Dim dt As DataTable = SysDBLib.ModDBLib.JsonToDataTable(SysUtility.modUtility.ReadFromFile(backFile))
            If Not G_DBWorker.InsertTable(dt, True) Then
                Return False
            End If
            ' The table in memory is reloaded only after both database calls succeed. Otherwise it
            ' keeps its old contents.
            LoadPlans()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
