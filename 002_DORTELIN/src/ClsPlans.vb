' Keeps an in-memory copy of the dt_plans table, keyed by plan_id, and lets callers read plans as
' PlanInfo snapshots, add, update and remove rows, and write the changes back through G_DBWorker.
' Removed rows are detached from the live table and parked in an empty copy of its schema until
' SavePlans deletes them. Plan dates are delegated to a ClsPlanDates instance held in a Shared
' field. Edits reach the database only when SavePlans is called. RestorePlans reloads the table
' from the database, dropping unsaved edits, and together with BackupPlans moves the table to and
' from a JSON file.
Imports System.Collections.ObjectModel

Public Class ClsPlans

    Public Enum PlanDataColumnEnum
        plan_id
        plan_name
        plan_type
        plan_enabled
        device_id
    End Enum

    Public Enum PlanTypeEnum
        [Day] '0
        [Week] '1
        [Other] '2
    End Enum

    Private m_PlansDT As DataTable
    Private m_PlansDTDelete As DataTable
    ''' <summary>
    ''' Shared by every ClsPlans, and each constructor replaces it, so PlanInfo objects, which hold
    ''' no ClsPlans reference, read dates from the store of the most recently constructed instance.
    ''' </summary>
    Private Shared m_PlanDates As ClsPlanDates

    Public Sub New()
        Call Init()
    End Sub

    Private Sub Init()
        m_PlanDates = New ClsPlanDates
        Call LoadPlans()
    End Sub

    Private Sub LoadPlans()
        Dim pks(0) As DataColumn
        ' Every plan row is loaded at once, and all later lookups run against this cache rather
        ' than the database.
        m_PlansDT = G_DBWorker.GetDataSet("select * from dt_plans").Tables(0)
        ' TableName also names the backup file, dt_plans.json.
        m_PlansDT.TableName = "dt_plans"
        pks(0) = m_PlansDT.Columns(PlanDataColumnEnum.plan_id.ToString)
        ' The primary key makes Rows.Add reject a second row with the same plan_id.
        m_PlansDT.PrimaryKey = pks
        ' Clone copies the columns and key but no rows, giving an empty table that collects
        ' removed rows until SavePlans.
        m_PlansDTDelete = m_PlansDT.Clone

    End Sub

    ''' <summary>
    ''' A detached snapshot of one row: setting its properties changes nothing in the table until it
    ''' is passed to UpdatePlan or AddPlan.
    ''' </summary>
    Public Class PlanInfo
        Public Property PlanID As Integer
        Public Property PlanName As String
        Public Property PlanType As ClsPlans.PlanTypeEnum
        Public Property PlanEnabled As Integer
        Public Property DeviceID As Integer

        Public ReadOnly Property PlanDates As Collection(Of ClsPlanDates.PlanDateInfo)
            Get
                ' Reads the Shared date store, so the result depends on which ClsPlans constructor
                ' ran last.
                Return m_PlanDates.PlanDates(Me.PlanID)
            End Get
        End Property

        ''' <summary>
        ''' Groups by the numeric PlanDate: Day is 0, Week is 1 to 7, Other is 8 and above. CLng
        ''' throws if PlanDate is not numeric.
        ''' </summary>
        Public ReadOnly Property PlanDates(plantype As ClsPlans.PlanTypeEnum) As Collection(Of ClsPlanDates.PlanDateInfo)
            Get
                Dim plans As New Collection(Of ClsPlanDates.PlanDateInfo)
                ' Example: dates with PlanDate 0, 3 and 9 give 0 for Day, 3 for Week and 9 for
                ' Other. The full list is fetched again on every call.
                For Each plandate In Me.PlanDates
                    Select Case plantype
                        Case ClsPlans.PlanTypeEnum.Other
                            If CLng(plandate.PlanDate) > 7 Then
                                plans.Add(plandate)
                            End If
                        Case ClsPlans.PlanTypeEnum.Day
                            If CLng(plandate.PlanDate) = 0 Then
                                plans.Add(plandate)
                            End If
                        Case ClsPlans.PlanTypeEnum.Week
                            If CLng(plandate.PlanDate) > 0 AndAlso CLng(plandate.PlanDate) <= 7 Then
                                plans.Add(plandate)
                            End If
                    End Select

                Next
                Return plans
            End Get
        End Property

        Public Function GetPlanDateInfo(plandateid As Integer) As ClsPlanDates.PlanDateInfo
            Return m_PlanDates.GetPlanDateInfo(plandateid)
        End Function


    End Class

    Public ReadOnly Property Plans As Collection(Of PlanInfo)
        Get
            Dim colplans As New Collection(Of PlanInfo)
            ' Each call builds new PlanInfo objects from the rows in table order.
            For Each dr As DataRow In m_PlansDT.Rows
                Dim planid As Integer = CInt(dr.Item(PlanDataColumnEnum.plan_id.ToString))
                Dim planname As String = dr.Item(PlanDataColumnEnum.plan_name.ToString)
                Dim plantype As PlanTypeEnum = dr.Item(PlanDataColumnEnum.plan_type.ToString)
                Dim planenabled As Integer = dr.Item(PlanDataColumnEnum.plan_enabled.ToString)
                Dim deviceid As Integer = dr.Item(PlanDataColumnEnum.device_id.ToString)
                Dim plani As New PlanInfo With {.PlanID = planid, .PlanName = planname, .PlanType = plantype, .PlanEnabled = planenabled, .DeviceID = deviceid}
                colplans.Add(plani)
            Next
            Return colplans
        End Get
    End Property

    Public ReadOnly Property Plans(deviceid As Integer) As Collection(Of PlanInfo)
        Get
            ' The filter is a DataTable expression such as device_id=5. DeviceID is filled from
            ' the argument rather than read from the row.
            Dim drs() As DataRow = m_PlansDT.Select("device_id=" & deviceid)
            Dim colplans As New Collection(Of PlanInfo)
            For Each dr As DataRow In drs
                Dim planid As Integer = CInt(dr.Item(PlanDataColumnEnum.plan_id.ToString))
                Dim planname As String = dr.Item(PlanDataColumnEnum.plan_name.ToString)
                Dim plantype As PlanTypeEnum = dr.Item(PlanDataColumnEnum.plan_type.ToString)
                Dim planenabled As Integer = dr.Item(PlanDataColumnEnum.plan_enabled.ToString)
                Dim plani As New PlanInfo With {.PlanID = planid, .PlanName = planname, .PlanType = plantype, .PlanEnabled = planenabled, .DeviceID = deviceid}
                colplans.Add(plani)
            Next
            Return colplans
        End Get
    End Property

    Public ReadOnly Property PlanDates As ClsPlanDates
        Get
            Return m_PlanDates
        End Get
    End Property

    Public ReadOnly Property PlanDates(planid As Integer) As Collection(Of ClsPlanDates.PlanDateInfo)
        Get
            Return m_PlanDates.PlanDates(planid)
        End Get
    End Property

    Public Function GetPlanName(planid As Integer) As String
        Dim drs_planinfo() As DataRow = m_PlansDT.Select("plan_id=" & planid)
        ' An unknown ID gives String.Empty, not Nothing.
        If drs_planinfo.Count > 0 Then
            Return drs_planinfo(0).Item(PlanDataColumnEnum.plan_name.ToString)
        Else
            Return String.Empty
        End If
    End Function

    Public Function GetPlanInfo(planid As Integer) As PlanInfo
        Dim drs_planinfo() As DataRow = m_PlansDT.Select("plan_id=" & planid)
        If drs_planinfo.Length > 0 Then
            Dim planname As String = drs_planinfo(0).Item(PlanDataColumnEnum.plan_name.ToString)
            Dim plantype As PlanTypeEnum = drs_planinfo(0).Item(PlanDataColumnEnum.plan_type.ToString)
            Dim planenabled As Integer = drs_planinfo(0).Item(PlanDataColumnEnum.plan_enabled.ToString)
            Dim deviceid As Integer = drs_planinfo(0).Item(PlanDataColumnEnum.device_id.ToString)
            Return New PlanInfo With {.PlanID = planid, .PlanName = planname, .PlanType = plantype, .PlanEnabled = planenabled, .DeviceID = deviceid}
        Else
            ' Nothing is returned when no live row has this ID, including a plan that was removed
            ' but not yet saved.
            Return Nothing
        End If
    End Function

    Public Function GetPlanInfo(deviceid As Integer, enabled As Boolean) As PlanInfo
        ' enabled maps to 1 or 0, so (5, True) filters device_id=5 and plan_enabled=1. When
        ' several rows match, only the first is returned.
        Dim drs_planinfo() As DataRow = m_PlansDT.Select("device_id=" & deviceid & " and plan_enabled=" & IIf(enabled, 1, 0))
        If drs_planinfo.Length > 0 Then
            Dim planid As Integer = drs_planinfo(0).Item(PlanDataColumnEnum.plan_id.ToString)
            Dim planname As String = drs_planinfo(0).Item(PlanDataColumnEnum.plan_name.ToString)
            Dim plantype As PlanTypeEnum = drs_planinfo(0).Item(PlanDataColumnEnum.plan_type.ToString)
            Dim planenabled As Integer = drs_planinfo(0).Item(PlanDataColumnEnum.plan_enabled.ToString)
            Return New PlanInfo With {.PlanID = planid, .PlanName = planname, .PlanType = plantype, .PlanEnabled = planenabled, .DeviceID = deviceid}
        Else
            Return Nothing
        End If
    End Function

    Public Function ContainsPlanName(deviceid As Integer, planname As String) As Boolean
        ' Single quotes are doubled for the filter syntax, so a'b becomes 'a''b'.
        If m_PlansDT.Select("device_id=" & deviceid & " and plan_name='" & Replace(planname, "'", "''") & "'").Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsPlanName(deviceid As Integer, planname As String, planid As Integer) As Boolean
        ' Excluding planid lets a rename check skip the plan being edited, so keeping its own name
        ' is not reported as a clash.
        If m_PlansDT.Select("device_id=" & deviceid & " and plan_name='" & Replace(planname, "'", "''") & "' and plan_id<>" & planid).Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Function ContainsPlanID(planid As Integer) As Boolean
        If m_PlansDT.Select("plan_id=" & planid).Count > 0 Then
            ' IDs waiting in the delete list still count as taken, so a new plan cannot reuse one
            ' before its old row is deleted from the database.
            Return True
        ElseIf m_PlansDTDelete.Select("plan_id=" & planid).Count > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function GetNewPlanID() As Integer
        Dim planid As Integer = 0
        ' Finds the lowest free ID starting at 0. With live IDs 0, 1 and 3 and ID 2 pending
        ' deletion, it returns 4.
        Do While ContainsPlanID(planid)
            planid += 1
        Loop
        Return planid
    End Function

    Public Function AddPlan(planid As String, plan As PlanInfo) As Boolean
        If ContainsPlanID(planid) Then
            Return False
        End If
        ' The row is added with only plan_id set, so the primary key check runs at Rows.Add, and a
        ' duplicate plan.PlanID throws ConstraintException there.
        Dim dr As DataRow = m_PlansDT.NewRow
        dr.Item(PlanDataColumnEnum.plan_id.ToString) = plan.PlanID
        m_PlansDT.Rows.Add(dr)
        dr.Item(PlanDataColumnEnum.plan_name.ToString) = plan.PlanName
        dr.Item(PlanDataColumnEnum.plan_type.ToString) = plan.PlanType
        dr.Item(PlanDataColumnEnum.plan_enabled.ToString) = plan.PlanEnabled
        dr.Item(PlanDataColumnEnum.device_id.ToString) = plan.DeviceID

        Return True
    End Function

    Public Function UpdatePlan(plan As PlanInfo) As Boolean
        ' A plan removed but not saved is only in the delete list, so it is looked up in the cache.
        Dim drs_planinfo() As DataRow = m_PlansDT.Select("plan_id=" & plan.PlanID)
        ' Only live rows are edited. False means no such row exists, and any change stays in
        ' memory until SavePlans.
        If drs_planinfo.Length > 0 Then
            drs_planinfo(0).Item(PlanDataColumnEnum.plan_name.ToString) = plan.PlanName
            drs_planinfo(0).Item(PlanDataColumnEnum.plan_type.ToString) = plan.PlanType
            drs_planinfo(0).Item(PlanDataColumnEnum.plan_enabled.ToString) = plan.PlanEnabled
            drs_planinfo(0).Item(PlanDataColumnEnum.device_id.ToString) = plan.DeviceID
            Return True
        End If
        Return False
    End Function

    Public Sub RemovePlan(planid As String)
        Dim drs() As DataRow = m_PlansDT.Select("plan_id=" & planid)
        If drs.Count > 0 Then
            ' The plan's dates are removed through the date store first, so SavePlanDates deletes
            ' them when SavePlans runs.
            For Each pd In m_PlanDates.PlanDates(CInt(planid))
                m_PlanDates.RemovePlanDateInfo(pd.PlanDateID)
            Next
            ' The guard keeps one copy per ID, since the delete table shares the plan_id key and a
            ' second Add would throw.
            If m_PlansDTDelete.Select("plan_id=" & planid).Count <= 0 Then
                m_PlansDTDelete.Rows.Add(drs(0).ItemArray)
            End If
            ' Rows.Remove detaches the row instead of marking it Deleted, so UpdateTable never
            ' sees it. The copy in m_PlansDTDelete is what gets deleted.
            m_PlansDT.Rows.Remove(drs(0))
        End If
    End Sub

    Public Function SavePlans() As Boolean
        Try
            ' Order is dates, then deletes, then inserts and updates. A failed step or any exception
            ' returns False without detail.
            If Not m_PlanDates.SavePlanDates() Then Return False

            For Each dr As DataRow In m_PlansDTDelete.Rows
                G_DBWorker.DeleteRow(dr)
            Next
            ' The list is cleared only after every DeleteRow call returns, so an exception before
            ' this point leaves it intact for the next save.
            m_PlansDTDelete.Rows.Clear()
            If Not G_DBWorker.UpdateTable(m_PlansDT) Then Return False

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function BackupPlans(backDir As String) As Boolean
        ' The live table is written, including unsaved edits. Removed rows are no longer in it, so
        ' pending deletions are not part of the backup.
        Dim strjson As String = SysDBLib.ModDBLib.DataTableToJson(m_PlansDT.TableName, m_PlansDT)
        Return SysUtility.modUtility.WriteToFile(backDir & "\" & m_PlansDT.TableName & ".json", strjson)
    End Function

    Public Function RestorePlans(backFile As String) As Boolean
        Try
            Dim dt As DataTable = SysDBLib.ModDBLib.JsonToDataTable(SysUtility.modUtility.ReadFromFile(backFile))
            ' The old rows are deleted in the insert's transaction, so the database keeps them if
            ' InsertTable fails.
            If Not G_DBWorker.InsertTable(dt, True) Then
                Return False
            End If
            ' Reloading replaces both tables, so unsaved edits and pending deletions are dropped.
            ' Plan dates are not reloaded here.
            LoadPlans()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
