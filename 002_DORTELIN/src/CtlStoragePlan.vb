' Drives a storage-plan editor. Picking a device in CtlMonitorPoints1 loads that device's plans
' from G_Plans into CDgvPlans. Selecting a plan fills CDgvPlanDates according to its type, and
' selecting a date fills two action grids, CDgvActions0 for action type 0 and CDgvActions1 for
' type 1, with time slots over the day. Each accepted edit is written back into G_Plans and its
' PlanDates and Actions stores, and the matching Save method runs at once. Handlers are detached
' around programmatic changes so that filling or toggling one grid does not cascade into reloads
' or saves elsewhere, and a date's status is one integer read digit by digit.
Option Explicit On

Imports System.Collections.ObjectModel
Imports SysAppCtl
Imports SysAppCtl.FConfirm
Imports SysAppCtl.FrmMsgBox
Imports SysLang.clsLangWK
Imports SysUtility.clsUtility


Public Class CtlStoragePlan
    ''' <summary>
    ''' Header text for the date column while a weekly plan is shown; only SetLang assigns it and
    ''' only LoadPlanDates case 1 reads it, so SetLang must have run first for the header to show
    ''' text.
    ''' </summary>
    Private m_StrPlanDateWeek As String
    ''' <summary>
    ''' Header text for the date column while a plan of type Other is shown; assigned by SetLang and
    ''' applied by LoadPlanDates case 2.
    ''' </summary>
    Private m_StrPlanDateOther As String

    ''' <summary>
    ''' Only the member names are used, through ToString, as the Name of each CDgvPlans column and
    ''' as the key for reading its cells; the integer values play no part here.
    ''' </summary>
    Private Enum PlanColumnEnum As Integer
        PlanID = 0
        PlanName
        PlanType
        PlanEnabled
        DeviceID
    End Enum

    ''' <summary>
    ''' Member names serve as column names and cell keys in CDgvPlanDates.
    ''' </summary>
    Private Enum PlanDateColumnEnum As Integer
        PlanDateID = 0
        PlanID
        PlanDate
        PlanDateStatus
    End Enum

    ''' <summary>
    ''' Member names serve as column names and cell keys in both action grids; ActionType has no
    ''' column of its own, since each grid holds one type.
    ''' </summary>
    Private Enum ActionColumnEnum As Integer
        ActionType = 0
        ActionStartTime
        ActionEndTime
        ActionInterval
        ActionOrder
    End Enum


    ''' <summary>
    ''' Sizes the add buttons, hides the date-list area until a weekly or other plan is shown, then
    ''' builds the columns of all four grids. The grids must be built before any Load method runs,
    ''' because every cell is read back by column name.
    ''' </summary>
    Public Sub Init()
        BtnPlanAdd.Width = PlPlanButton.Width / 2
        BtnPlanDateAdd.Width = (PlPlanDateButton.Width - ChkPlanDatesSelectAll.Width) / 2
        BtnActionAdd0.Width = PlActionButton0.Width / 2

        ' Day plans need no visible date list; LoadPlanDates uncollapses it and shows the button
        ' panel for types 1 and 2.
        PlPlanDateButton.Visible = False
        ScPlanDates.Panel1Collapsed = True
        InitMonitorPoints()

        InitPlanGrid()
        InitPlanDatesGrid()
        InitActionsGrid(CDgvActions0)
        InitActionsGrid(CDgvActions1)
    End Sub

    ''' <summary>
    ''' Initialises the device picker and turns off its video stream, so it serves only for choosing
    ''' a device or point.
    ''' </summary>
    Public Sub InitMonitorPoints()
        CtlMonitorPoints1.Init()
        CtlMonitorPoints1.ShowVideoStream = False
    End Sub

    ''' <summary>
    ''' Builds CDgvPlans: hidden PlanID and DeviceID columns that other handlers read back as
    ''' integers, an enabled checkbox, an editable name filling the spare width, and a type combo
    ''' whose choices come from dt.
    ''' </summary>
    Private Sub InitPlanGrid()

        ' The value strings 0, 1 and 2 are the plan types LoadPlanDates switches on; SetLang later
        ' replaces the text column with translated names by matching these values.
        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("text")
        dt.Columns.Add("value")

        dt.Rows.Add("每天", "0")
        dt.Rows.Add("每周", "1")
        dt.Rows.Add("其他", "2")

        CDgvPlans.RowHeadersVisible = False
        CDgvPlans.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        CDgvPlans.MultiSelect = False

        CDgvPlans.Columns.Clear()

        Dim col As New DataGridViewTextBoxColumnEx
        col.Name = PlanColumnEnum.PlanID.ToString
        col.HeaderText = PlanColumnEnum.PlanID.ToString
        col.Visible = False
        CDgvPlans.Columns.Add(col)

        col = New DataGridViewTextBoxColumnEx
        col.Name = PlanColumnEnum.DeviceID.ToString
        col.HeaderText = PlanColumnEnum.DeviceID.ToString
        col.Visible = False
        CDgvPlans.Columns.Add(col)

        ' Changes to this checkbox reach UpdatePlanEnabled through CDgvPlans_CellValueChanged.
        Dim colchk As New DataGridViewCheckBoxColumn
        colchk.Name = PlanColumnEnum.PlanEnabled.ToString
        colchk.HeaderText = ""
        colchk.SortMode = DataGridViewColumnSortMode.NotSortable
        colchk.ReadOnly = False
        colchk.Width = 20
        CDgvPlans.Columns.Add(colchk)

        col = New DataGridViewTextBoxColumnEx
        col.Name = PlanColumnEnum.PlanName.ToString
        col.HeaderText = "计划名称"
        col.AllowEdit = True
        col.AllowDisplayInput = True
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        col.InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.MinWidth
        col.TextFormat = TextFormatEnum.AllText
        CDgvPlans.Columns.Add(col)

        col = New DataGridViewTextBoxColumnEx
        col.Name = PlanColumnEnum.PlanType.ToString
        col.HeaderText = "类型"
        col.AllowEdit = True
        col.AllowDisplayInput = True
        col.InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.Combox
        col.TextFormat = TextFormatEnum.AllText
        col.Width = 40
        col.DataTable = dt
        CDgvPlans.Columns.Add(col)

    End Sub

    ''' <summary>
    ''' Builds CDgvPlanDates. Sorting is off because the handlers keep rows in date order themselves
    ''' by inserting and removing rows.
    ''' </summary>
    Private Sub InitPlanDatesGrid()
        CDgvPlanDates.RowHeadersVisible = False
        CDgvPlanDates.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        CDgvPlanDates.MultiSelect = False
        CDgvPlanDates.AllowUserToResizeColumns = False
        CDgvPlanDates.Columns.Clear()

        Dim col As New DataGridViewTextBoxColumnEx
        col.Name = PlanDateColumnEnum.PlanDateID.ToString
        col.HeaderText = PlanDateColumnEnum.PlanDateID.ToString
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.Visible = False
        CDgvPlanDates.Columns.Add(col)

        col = New DataGridViewTextBoxColumnEx
        col.Name = PlanDateColumnEnum.PlanID.ToString
        col.HeaderText = PlanDateColumnEnum.PlanID.ToString
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.Visible = False
        CDgvPlanDates.Columns.Add(col)

        Dim colchk As New DataGridViewCheckBoxColumn
        colchk.Name = PlanDateColumnEnum.PlanDateStatus.ToString
        colchk.HeaderText = ""
        colchk.SortMode = DataGridViewColumnSortMode.NotSortable
        colchk.ReadOnly = False
        colchk.Width = 20
        CDgvPlanDates.Columns.Add(colchk)

        ' Edited through a date picker; CDgvPlanDates_CellDoubleClick opens it only for plans of
        ' type Other.
        col = New DataGridViewTextBoxColumnEx
        col.Name = PlanDateColumnEnum.PlanDate.ToString
        col.HeaderText = PlanDateColumnEnum.PlanDate.ToString
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.AllowEdit = True
        col.AllowDisplayInput = True
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        col.InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.Date
        col.TextFormat = TextFormatEnum.AllText
        CDgvPlanDates.Columns.Add(col)

    End Sub

    ''' <summary>
    ''' Builds one action grid. It is called for both CDgvActions0 and CDgvActions1, so both share
    ''' column names and the same handlers can serve either grid.
    ''' </summary>
    Private Sub InitActionsGrid(cdgv As CtlDataGridViewEx)
        cdgv.RowHeadersVisible = False
        cdgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        cdgv.MultiSelect = False

        cdgv.Columns.Clear()

        Dim col As New DataGridViewTextBoxColumnEx
        col.Name = ActionColumnEnum.ActionStartTime.ToString
        col.HeaderText = "开始"
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.AllowEdit = False
        col.AllowDisplayInput = False
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        col.TextFormat = TextFormatEnum.AllText
        cdgv.Columns.Add(col)

        col = New DataGridViewTextBoxColumnEx
        col.Name = ActionColumnEnum.ActionEndTime.ToString
        col.HeaderText = "结束"
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.AllowEdit = False
        col.AllowDisplayInput = False
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        col.TextFormat = TextFormatEnum.AllText
        cdgv.Columns.Add(col)

        col = New DataGridViewTextBoxColumnEx
        col.Name = ActionColumnEnum.ActionInterval.ToString
        col.HeaderText = "时间间隔(s)"
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.AllowEdit = False
        col.AllowDisplayInput = False
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        col.InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.MinWidth
        col.TextFormat = TextFormatEnum.PositiveIntegerTextFormat
        cdgv.Columns.Add(col)

        col = New DataGridViewTextBoxColumnEx
        col.Name = ActionColumnEnum.ActionOrder.ToString
        col.SortMode = DataGridViewColumnSortMode.NotSortable
        col.HeaderText = "指令"
        col.AllowEdit = False
        col.AllowDisplayInput = False
        col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        col.InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.MinWidth
        col.TextFormat = TextFormatEnum.PositiveIntegerTextFormat
        cdgv.Columns.Add(col)

        ' Editing is off for the whole grid; actions are added and changed through
        ' FrmPlanActionInfo in the button and double-click handlers.
        cdgv.AllowEdit = False
        cdgv.AllowDisplayInput = False
    End Sub

    ''' <summary>
    ''' Refills CDgvPlans with the plans G_Plans holds for deviceid, first clearing the dependent
    ''' grids so no date or action row from the previous device remains. Both plan handlers are
    ''' detached while rows are added, so new rows do not each trigger a date reload or a plan
    ''' update.
    ''' </summary>
    Private Sub LoadPlans(deviceid As Integer)
        RemoveHandler CDgvPlans.SelectionChanged, AddressOf CDgvPlans_SelectionChanged
        RemoveHandler CDgvPlans.CellValueChanged, AddressOf CDgvPlans_CellValueChanged
        CDgvPlans.ClearSelection()

        CDgvActions0.Rows.Clear()
        CDgvActions1.Rows.Clear()
        CDgvPlanDates.Rows.Clear()
        CDgvPlans.Rows.Clear()

        ' Each row keeps the plan fields as strings or a Boolean, plus the PlanInfo itself in Tag.
        For Each plinfo As ClsPlans.PlanInfo In G_Plans.Plans(deviceid)
            Dim row As DataGridViewRow = CDgvPlans.AddNewRow()
            row.Cells(PlanColumnEnum.PlanID.ToString).Value = CStr(plinfo.PlanID)
            row.Cells(PlanColumnEnum.PlanName.ToString).Value = plinfo.PlanName
            row.Cells(PlanColumnEnum.PlanType.ToString).Value = CStr(plinfo.PlanType)
            ' PlanEnabled is stored as 1 or 0; any other number shows as unchecked.
            row.Cells(PlanColumnEnum.PlanEnabled.ToString).Value = IIf(plinfo.PlanEnabled = 1, True, False)
            row.Cells(PlanColumnEnum.DeviceID.ToString).Value = CStr(plinfo.DeviceID)
            ' UpdatePlanEnabled reads and updates this Tag rather than the store.
            row.Tag = plinfo
        Next

        If CDgvPlans.Rows.Count > 0 Then
            ' Called directly because the handler is still detached; it does nothing unless a row
            ' has ended up selected.
            CDgvPlans_SelectionChanged(CDgvPlans, New EventArgs)
        End If

        AddHandler CDgvPlans.SelectionChanged, AddressOf CDgvPlans_SelectionChanged
        AddHandler CDgvPlans.CellValueChanged, AddressOf CDgvPlans_CellValueChanged
    End Sub

    ''' <summary>
    ''' Fills CDgvPlanDates for the selected plan according to plantype, then loads the actions of
    ''' the selected date. Day plans use the single key 00000000, weekly plans the keys 00000001 to
    ''' 00000007, and Other plans only keys above 7, which are real yyyyMMdd dates. For types 0 and
    ''' 1 a missing key is created with status 111 and saved at once. The date handlers are detached
    ''' while rows are built.
    ''' </summary>
    Private Sub LoadPlanDates(plantype As Integer)
        RemoveHandler CDgvPlanDates.SelectionChanged, AddressOf CDgvPlanDates_SelectionChanged
        RemoveHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged

        ' Without a selected plan nothing is cleared or loaded; only the handlers are reattached.
        If CDgvPlans.SelectedRows.Count > 0 Then
            Dim gridcells As DataGridViewCellCollection = CDgvPlans.SelectedRows(0).Cells
            ' The hidden PlanID cell holds a string and is converted implicitly to Integer.
            Dim plid As Integer = gridcells(PlanColumnEnum.PlanID.ToString).Value
            Dim plandatecells As DataGridViewCellCollection
            Dim plandateinfo As ClsPlanDates.PlanDateInfo
            Dim weekstr As String
            CDgvActions0.Rows.Clear()
            CDgvActions1.Rows.Clear()
            CDgvPlanDates.Rows.Clear()

            Select Case plantype
                Case 0
                    ScPlanDates.Panel1Collapsed = True

                    ' Key 00000000 identifies the one date of a day plan; it is looked up first so
                    ' an existing date keeps its ID and actions.
                    If G_Plans.PlanDates.ContainsPlanDate(plid, "00000000") Then
                        plandateinfo = G_Plans.PlanDates.GetPlanDateInfo(plid, "00000000")
                    Else
                        plandateinfo = New ClsPlanDates.PlanDateInfo
                        plandateinfo.PlanDateID = G_Plans.PlanDates.GetNewPlanDateID()
                        plandateinfo.PlanID = plid
                        plandateinfo.PlanDate = "00000000"
                        ' 111 means record, screenshot and the date's checkbox all on, read digit
                        ' by digit by SetPlanDateStatus and UpdatePlanDateStatus.
                        plandateinfo.PlanDateStatus = 111
                        G_Plans.PlanDates.AddPlanDateInfo(plandateinfo)
                        G_Plans.PlanDates.SavePlanDates()
                    End If

                    Dim row As DataGridViewRow = CDgvPlanDates.AddNewRow()
                    plandatecells = row.Cells
                    plandatecells(PlanDateColumnEnum.PlanDateID.ToString).Value = plandateinfo.PlanDateID
                    plandatecells(PlanDateColumnEnum.PlanDate.ToString).Tag = plandateinfo.PlanDate
                    ' GetWeekString takes an Integer, so 00000000 converts to 0 and falls to Case
                    ' Else, giving an empty label.
                    plandatecells(PlanDateColumnEnum.PlanDate.ToString).Value = GetWeekString(plandateinfo.PlanDate)
                    ' Only the units digit drives the checkbox: 111 Mod 10 = 1 gives True, 110 Mod
                    ' 10 = 0 gives False.
                    plandatecells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = (plandateinfo.PlanDateStatus Mod 10) <> 0
                    row.Tag = plandateinfo
                    ' The date list is collapsed, so the only date is selected here for the slot grids.
                    row.Selected = True

                    LoadPlanActions()

                ' Weekly plan: seven fixed rows with no add or delete buttons, since the week keys
                ' are created here.
                Case 1
                    ScPlanDates.Panel1Collapsed = False
                    PlPlanDateButton.Visible = True
                    BtnPlanDateAdd.Visible = False
                    BtnPlanDateDelte.Visible = False
                    CDgvPlanDates.Columns(PlanDateColumnEnum.PlanDate.ToString).HeaderText = m_StrPlanDateWeek

                    ' Builds each key with PadLeft; for example i = 3 gives 00000003, which
                    ' GetWeekString shows as the text of unit wed.
                    For i = 1 To 7
                        weekstr = CStr(i).PadLeft(8, "0")
                        If G_Plans.PlanDates.ContainsPlanDate(plid, weekstr) Then
                            plandateinfo = G_Plans.PlanDates.GetPlanDateInfo(plid, weekstr)
                        Else
                            plandateinfo = New ClsPlanDates.PlanDateInfo
                            plandateinfo.PlanDateID = G_Plans.PlanDates.GetNewPlanDateID()
                            plandateinfo.PlanID = plid
                            plandateinfo.PlanDate = weekstr
                            plandateinfo.PlanDateStatus = 111
                            G_Plans.PlanDates.AddPlanDateInfo(plandateinfo)
                            G_Plans.PlanDates.SavePlanDates()
                        End If
                        Dim row As DataGridViewRow = CDgvPlanDates.AddNewRow()
                        plandatecells = row.Cells
                        plandatecells(PlanDateColumnEnum.PlanDateID.ToString).Value = plandateinfo.PlanDateID
                        plandatecells(PlanDateColumnEnum.PlanDate.ToString).Tag = plandateinfo.PlanDate
                        plandatecells(PlanDateColumnEnum.PlanDate.ToString).Value = GetWeekString(plandateinfo.PlanDate)
                        plandatecells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = (plandateinfo.PlanDateStatus Mod 10) <> 0
                        row.Tag = plandateinfo
                    Next
                    ' Sets the select-all box to match the rows just added.
                    PlanDateCheckedStat()

                    LoadPlanActions()
                ' Other plan: dates are free and can be added, deleted and edited.
                Case 2
                    ScPlanDates.Panel1Collapsed = False
                    PlPlanDateButton.Visible = True
                    BtnPlanDateAdd.Visible = True
                    BtnPlanDateDelte.Visible = True
                    CDgvPlanDates.Columns(PlanDateColumnEnum.PlanDate.ToString).HeaderText = m_StrPlanDateOther

                    ' Walks every date stored for plid; the > 7 test skips day and week keys left
                    ' from an earlier plan type, so those stay in the store but are not listed
                    ' here.
                    For Each plandatetmp In G_Plans.PlanDates(plid)
                        plandateinfo = plandatetmp
                        If CLng(plandateinfo.PlanDate) > 7 Then
                            Dim row As DataGridViewRow = CDgvPlanDates.AddNewRow()
                            plandatecells = row.Cells
                            plandatecells(PlanDateColumnEnum.PlanDateID.ToString).Value = plandateinfo.PlanDateID
                            ' Here the cell Tag holds a Date, while for types 0 and 1 it holds the
                            ' key string.
                            plandatecells(PlanDateColumnEnum.PlanDate.ToString).Tag = yyyyMMdd2Date(plandateinfo.PlanDate)
                            plandatecells(PlanDateColumnEnum.PlanDate.ToString).Value = Format(yyyyMMdd2Date(plandateinfo.PlanDate), "yyyy/MM/dd")
                            plandatecells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = (plandateinfo.PlanDateStatus Mod 10) <> 0
                            row.Tag = plandateinfo
                        End If
                    Next
                    PlanDateCheckedStat()

                    LoadPlanActions()
            End Select
        End If

        AddHandler CDgvPlanDates.SelectionChanged, AddressOf CDgvPlanDates_SelectionChanged
        AddHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged
    End Sub

    ''' <summary>
    ''' Sets the tri-state select-all box from the number of checked date rows: none gives
    ''' Unchecked, all gives Checked, anything between gives Indeterminate. With zero rows the count
    ''' is 0 and the first branch applies. The box's handler is detached so this display update does
    ''' not push a value back into every row.
    ''' </summary>
    Private Sub PlanDateCheckedStat()
        Dim checkedcount As Integer = 0
        For Each row2 As DataGridViewRow In CDgvPlanDates.Rows
            If CBool(row2.Cells(PlanDateColumnEnum.PlanDateStatus.ToString).Value) Then
                checkedcount = checkedcount + 1
            End If
        Next
        RemoveHandler ChkPlanDatesSelectAll.CheckStateChanged, AddressOf ChkPlanDatesSelectAll_CheckStateChanged
        If checkedcount = 0 Then
            ChkPlanDatesSelectAll.CheckState = CheckState.Unchecked
        ElseIf checkedcount = CDgvPlanDates.Rows.Count Then
            ChkPlanDatesSelectAll.CheckState = CheckState.Checked
        Else
            ChkPlanDatesSelectAll.CheckState = CheckState.Indeterminate
        End If
        AddHandler ChkPlanDatesSelectAll.CheckStateChanged, AddressOf ChkPlanDatesSelectAll_CheckStateChanged
    End Sub

    ''' <summary>
    ''' Maps 1 to 7 onto the language units mon to sun under commons/week; any other number,
    ''' including 0 for a day plan, yields an empty string.
    ''' </summary>
    Private Function GetWeekString(week As Integer) As String
        Dim ret As String
        Select Case week
            Case 1
                ret = G_LangWK.GetUnit("commons").GetUnit("week").GetUnit("mon").GetText
            Case 2
                ret = G_LangWK.GetUnit("commons").GetUnit("week").GetUnit("tue").GetText
            Case 3
                ret = G_LangWK.GetUnit("commons").GetUnit("week").GetUnit("wed").GetText

            Case 4
                ret = G_LangWK.GetUnit("commons").GetUnit("week").GetUnit("thur").GetText

            Case 5
                ret = G_LangWK.GetUnit("commons").GetUnit("week").GetUnit("fri").GetText

            Case 6
                ret = G_LangWK.GetUnit("commons").GetUnit("week").GetUnit("sat").GetText

            Case 7
                ret = G_LangWK.GetUnit("commons").GetUnit("week").GetUnit("sun").GetText

            Case Else
                ret = ""
        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Rebuilds both action grids from the store for the date in the selected row of CDgvPlanDates,
    ''' type 0 actions into CDgvActions0 and type 1 into CDgvActions1. It also pushes that date's
    ''' status into the checkboxes and button panels. With no selected date row both grids are only
    ''' cleared, so callers must select a row and set its Tag before calling.
    ''' </summary>
    Private Sub LoadPlanActions()
        CDgvActions0.Rows.Clear()
        CDgvActions1.Rows.Clear()

        ' The selected row's Tag must already hold its PlanDateInfo; the ID and status are read
        ' from it, not from the cells.
        If CDgvPlanDates.SelectedRows.Count > 0 Then
            Dim plandateinfo As ClsPlanDates.PlanDateInfo = CDgvPlanDates.SelectedRows(0).Tag
            SetPlanDateStatus(plandateinfo.PlanDateStatus)
            For Each act In G_Plans.PlanDates.PlanActions(plandateinfo.PlanDateID, 0)
                Dim row As DataGridViewRow = CDgvActions0.AddNewRow()
                ' Times are stored as HHmmss strings and shown through HHmmss2TimeDisplay; the
                ' PlanActionInfo in Tag is what the edit and delete handlers read back.
                row.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(act.ActionStartTime)
                row.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(act.ActionEndTime)
                row.Cells(ActionColumnEnum.ActionInterval.ToString).Value = CStr(act.ActionInterval)
                row.Cells(ActionColumnEnum.ActionOrder.ToString).Value = ActionOrderToDesc(act.ActionOrder)
                row.Tag = act
            Next
            For Each act In G_Plans.PlanDates.PlanActions(plandateinfo.PlanDateID, 1)
                Dim row As DataGridViewRow = CDgvActions1.AddNewRow()
                row.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(act.ActionStartTime)
                row.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(act.ActionEndTime)
                row.Cells(ActionColumnEnum.ActionInterval.ToString).Value = CStr(act.ActionInterval)
                row.Cells(ActionColumnEnum.ActionOrder.ToString).Value = ActionOrderToDesc(act.ActionOrder)
                row.Tag = act
            Next

        End If
    End Sub

    ''' <summary>
    ''' Handles a completed inline edit in either action grid and keeps one date's slots joined end
    ''' to start. Times are compared as HHmmss numbers. A change that leaves less than 100 between
    ''' two boundaries is snapped back; otherwise the edited action is updated under its old start
    ''' time, and a filler row with interval -1 and an empty order covers the gap that opened.
    ''' Interval and order edits only update the action. The action store is saved after every edit
    ''' that passes the checks.
    ''' </summary>
    Private Sub CDgvActions0_CellInputCompleted(cell As DataGridViewCell, cancelled As Boolean, changed As Boolean) Handles CDgvActions0.CellInputCompleted, CDgvActions1.CellInputCompleted
        If Not cell Is Nothing Then
            Dim grid As CtlDataGridViewEx
            Dim acttype As Integer
            ' The grid that raised the edit decides the action type written into any filler row.
            If cell.DataGridView.Name = CDgvActions0.Name Then
                grid = CDgvActions0
                acttype = 0
            Else
                grid = CDgvActions1
                acttype = 1
            End If

            ' Edits are ignored unless a date is selected, since the filler needs its ID.
            If CDgvPlanDates.SelectedRows.Count > 0 Then
                If changed AndAlso Not cancelled AndAlso Not cell Is Nothing AndAlso cell.RowIndex >= 0 Then
                    Dim gridrow As DataGridViewRow = grid.Rows(cell.RowIndex)


                    Dim dateid As Integer = CDgvPlanDates.SelectedRows(0).Cells(PlanDateColumnEnum.PlanDateID.ToString).Value
                    Dim cur_actinfo As ClsPlanActions.PlanActionInfo = gridrow.Tag
                    ' The store finds an action by date, type and start time, so the start time
                    ' before the edit is kept for UpdateAction.
                    Dim oldstarttime As String = cur_actinfo.ActionStartTime
                    Dim pre_actinfo As ClsPlanActions.PlanActionInfo
                    Dim next_actinfo As ClsPlanActions.PlanActionInfo
                    Dim newactinfo As ClsPlanActions.PlanActionInfo

                    Select Case grid.Columns(cell.ColumnIndex).Name
                        Case ActionColumnEnum.ActionStartTime.ToString
                            ' cell.Tag holds the Date chosen in the editor; only its time part is
                            ' kept, as HHmmss.
                            cur_actinfo.ActionStartTime = Format(CDate(cell.Tag), "HHmmss")
                            ' The first slot must begin at midnight, so moving its start later
                            ' needs a filler from 00:00:00. Example: start 083000 with end 120000
                            ' gives 120000 - 83000 = 37000 and 83000, both at least 100, so a
                            ' filler from 00:00:00 to 08:30:00 goes above; start 000030 gives 30 <
                            ' 100 and is reset to 00:00:00.
                            If cell.RowIndex = 0 Then
                                If CLng(cur_actinfo.ActionEndTime) - CLng(cur_actinfo.ActionStartTime) < 100 _
                                    OrElse CLng(cur_actinfo.ActionStartTime) < 100 Then
                                    gridrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = "00:00:00"
                                    cur_actinfo.ActionStartTime = "000000"
                                Else
                                    ' save action
                                    G_Plans.PlanDates.Actions.UpdateAction(cur_actinfo.PlanDateID, cur_actinfo.ActionType, oldstarttime, cur_actinfo)
                                    ' InsertNewRow(0) puts the filler above, which moves the
                                    ' edited row down by one.
                                    Dim newgridrow As DataGridViewRow = grid.InsertNewRow(0)
                                    newgridrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = "00:00:00"
                                    newgridrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(cur_actinfo.ActionStartTime)
                                    newgridrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = "-1"
                                    newgridrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = "-1"
                                    newactinfo = New ClsPlanActions.PlanActionInfo
                                    newactinfo.PlanDateID = dateid
                                    newactinfo.ActionType = acttype
                                    newactinfo.ActionStartTime = "000000"
                                    newactinfo.ActionEndTime = cur_actinfo.ActionStartTime
                                    newactinfo.ActionInterval = -1
                                    newactinfo.ActionOrder = ""
                                    newgridrow.Tag = newactinfo
                                    G_Plans.PlanDates.Actions.AddAction(newactinfo)
                                End If
                            Else
                                ' Later rows: the new start is checked against the row's own end
                                ' and the previous row's start; if either gap is under 100 the
                                ' start snaps back to the previous row's end.
                                pre_actinfo = grid.Rows(cell.RowIndex - 1).Tag
                                If CLng(cur_actinfo.ActionEndTime) - CLng(cur_actinfo.ActionStartTime) < 100 _
                                    OrElse CLng(cur_actinfo.ActionStartTime) - CLng(pre_actinfo.ActionStartTime) < 100 Then
                                    gridrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(pre_actinfo.ActionEndTime)
                                    cur_actinfo.ActionStartTime = pre_actinfo.ActionEndTime
                                Else
                                    ' save action
                                    G_Plans.PlanDates.Actions.UpdateAction(cur_actinfo.PlanDateID, cur_actinfo.ActionType, oldstarttime, cur_actinfo)
                                    ' Inserting at the edited row's index places the filler
                                    ' between the previous row and the edited one, covering the
                                    ' previous end to the new start.
                                    Dim newgridrow As DataGridViewRow = grid.InsertNewRow(gridrow.Index)
                                    newgridrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(pre_actinfo.ActionEndTime)
                                    newgridrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(cur_actinfo.ActionStartTime)
                                    newgridrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = "-1"
                                    newgridrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = "-1"
                                    newactinfo = New ClsPlanActions.PlanActionInfo
                                    newactinfo.PlanDateID = dateid
                                    newactinfo.ActionType = acttype
                                    newactinfo.ActionStartTime = pre_actinfo.ActionEndTime
                                    newactinfo.ActionEndTime = cur_actinfo.ActionStartTime
                                    newactinfo.ActionInterval = -1
                                    newactinfo.ActionOrder = ""
                                    newgridrow.Tag = newactinfo
                                    G_Plans.PlanDates.Actions.AddAction(newactinfo)
                                End If
                            End If
                        Case ActionColumnEnum.ActionEndTime.ToString
                            cur_actinfo.ActionEndTime = Format(CDate(cell.Tag), "HHmmss")
                            ' The last slot must end at 23:59:59. An end within 100 of the start
                            ' or of 235959 is reset to 23:59:59; otherwise a filler from the new
                            ' end to 23:59:59 is appended.
                            If cell.RowIndex = grid.Rows.Count - 1 Then
                                If CLng(cur_actinfo.ActionEndTime) - CLng(cur_actinfo.ActionStartTime) < 100 _
                                    OrElse (CLng("235959") - cur_actinfo.ActionEndTime) < 100 Then
                                    gridrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = "23:59:59"
                                    cur_actinfo.ActionEndTime = "235959"
                                Else
                                    ' save action
                                    G_Plans.PlanDates.Actions.UpdateAction(cur_actinfo.PlanDateID, cur_actinfo.ActionType, oldstarttime, cur_actinfo)
                                    Dim newgridrow As DataGridViewRow = grid.AddNewRow()
                                    newgridrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(cur_actinfo.ActionEndTime)
                                    newgridrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = "23:59:59"
                                    newgridrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = "-1"
                                    newgridrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = "-1"
                                    newactinfo = New ClsPlanActions.PlanActionInfo
                                    newactinfo.PlanDateID = dateid
                                    newactinfo.ActionType = acttype
                                    newactinfo.ActionStartTime = cur_actinfo.ActionEndTime
                                    newactinfo.ActionEndTime = "235959"
                                    newactinfo.ActionInterval = -1
                                    newactinfo.ActionOrder = ""
                                    newgridrow.Tag = newactinfo
                                    G_Plans.PlanDates.Actions.AddAction(newactinfo)
                                End If
                            Else
                                ' Earlier rows: checked against the row's own start and the next
                                ' row's start; a gap under 100 snaps the end to the next start,
                                ' otherwise a filler from the new end to the next start goes just
                                ' below.
                                next_actinfo = grid.Rows(cell.RowIndex + 1).Tag
                                If CLng(cur_actinfo.ActionEndTime) - CLng(cur_actinfo.ActionStartTime) < 100 _
                                    OrElse CLng(next_actinfo.ActionStartTime) - CLng(cur_actinfo.ActionEndTime) < 100 Then
                                    gridrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(next_actinfo.ActionStartTime)
                                    cur_actinfo.ActionEndTime = next_actinfo.ActionStartTime
                                Else
                                    ' save action
                                    G_Plans.PlanDates.Actions.UpdateAction(cur_actinfo.PlanDateID, cur_actinfo.ActionType, oldstarttime, cur_actinfo)
                                    Dim newgridrow As DataGridViewRow = grid.InsertNewRow(gridrow.Index + 1)
                                    newgridrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(cur_actinfo.ActionEndTime)
                                    newgridrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(next_actinfo.ActionStartTime)
                                    newgridrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = "-1"
                                    newgridrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = "-1"
                                    newactinfo = New ClsPlanActions.PlanActionInfo
                                    newactinfo.PlanDateID = dateid
                                    newactinfo.ActionType = acttype
                                    newactinfo.ActionStartTime = cur_actinfo.ActionEndTime
                                    newactinfo.ActionEndTime = next_actinfo.ActionStartTime
                                    newactinfo.ActionInterval = -1
                                    newactinfo.ActionOrder = ""
                                    newgridrow.Tag = newactinfo
                                    G_Plans.PlanDates.Actions.AddAction(newactinfo)
                                End If
                            End If
                        ' Interval and order changes leave the slot boundaries alone, so no filler
                        ' is needed.
                        Case ActionColumnEnum.ActionInterval.ToString
                            cur_actinfo.ActionInterval = CInt(cell.Value)
                            G_Plans.PlanDates.Actions.UpdateAction(cur_actinfo.PlanDateID, cur_actinfo.ActionType, oldstarttime, cur_actinfo)
                        Case ActionColumnEnum.ActionOrder.ToString
                            cur_actinfo.ActionOrder = CInt(cell.Value)
                            G_Plans.PlanDates.Actions.UpdateAction(cur_actinfo.PlanDateID, cur_actinfo.ActionType, oldstarttime, cur_actinfo)
                    End Select

                    ' One save covers whichever branch ran, including those that snapped a value
                    ' back.
                    G_Plans.PlanDates.Actions.SavePlanActions()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the plan add button at half the panel width whenever the panel resizes.
    ''' </summary>
    Private Sub PlPlanButton_SizeChanged(sender As Object, e As EventArgs) Handles PlPlanButton.SizeChanged
        BtnPlanAdd.Width = PlPlanButton.Width / 2
    End Sub

    ''' <summary>
    ''' The select-all box takes part of this panel, so the add button gets half of the remaining
    ''' width.
    ''' </summary>
    Private Sub PlOther_Resize(sender As Object, e As EventArgs) Handles PlPlanDateButton.Resize
        BtnPlanDateAdd.Width = (PlPlanDateButton.Width - ChkPlanDatesSelectAll.Width) / 2
    End Sub

    ''' <summary>
    ''' Same rule as the date panel: half of the width left beside the panel's checkbox; the type 1
    ''' panel below does the same with ChkRecord.
    ''' </summary>
    Private Sub PlActionButton0_Resize(sender As Object, e As EventArgs) Handles PlActionButton0.Resize
        BtnActionAdd0.Width = (PlActionButton0.Width - ChkScreenshot.Width) / 2
    End Sub

    Private Sub PlActionButton1_Resize(sender As Object, e As EventArgs) Handles PlActionButton1.Resize
        BtnActionAdd1.Width = (PlActionButton1.Width - ChkRecord.Width) / 2
    End Sub

    ''' <summary>
    ''' Creates a disabled day plan for the device picked in CtlMonitorPoints1 and opens its name
    ''' for editing at once. The name starts as Storage Plan and gets a growing number until it is
    ''' unique for the device. If no device is picked, the right-hand panel is disabled instead.
    ''' </summary>
    Private Sub BtnPlanAdd_Click(sender As Object, e As EventArgs) Handles BtnPlanAdd.Click
        Dim devInfo As ClsDBDevices.DBDeviceInfo = CtlMonitorPoints1.SelectedDevice

        If Not IsNothing(devInfo) Then
            Dim plinfo As New ClsPlans.PlanInfo
            Dim row As DataGridViewRow
            Dim plname As String = "Storage Plan"
            Dim i As Integer = 0
            ' The ID is taken before the name loop; the loop touches only the name.
            Dim j As Integer = G_Plans.GetNewPlanID()

            ' Example: with Storage Plan and Storage Plan1 already on the device, i reaches 2 and
            ' the name becomes Storage Plan2.
            While G_Plans.ContainsPlanName(devInfo.DeviceID, plname)
                i = i + 1
                plname = "Storage Plan" & i
            End While
            plinfo.PlanID = j
            plinfo.PlanName = plname
            plinfo.PlanType = ClsPlans.PlanTypeEnum.Day
            plinfo.PlanEnabled = 0
            plinfo.DeviceID = devInfo.DeviceID
            ' The grid row is added only when the store accepts the plan; the plan file is saved
            ' either way.
            If G_Plans.AddPlan(j, plinfo) Then
                row = CDgvPlans.AddNewRow()
                row.Cells(PlanColumnEnum.PlanID.ToString).Value = CStr(j)
                row.Cells(PlanColumnEnum.PlanName.ToString).Value = plname
                row.Cells(PlanColumnEnum.PlanType.ToString).Value = CStr(plinfo.PlanType)
                row.Cells(PlanColumnEnum.DeviceID.ToString).Value = CStr(plinfo.DeviceID)

                row.Tag = plinfo
                row.Selected = True
                CDgvPlans.AllowEdit = True
                CDgvPlans.AllowDisplayInput = True
                ' Opens the name editor; CDgvPlans_CellInputCompleted checks and saves the rename.
                CDgvPlans.DisplayInput(row.Index, CDgvPlans.Columns(PlanColumnEnum.PlanName.ToString).Index, False)
            End If
            G_Plans.SavePlans()
            ScMonitorPoints.Panel2.Enabled = True
        Else
            ScMonitorPoints.Panel2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected plan after a yes/no prompt built from message 001 with #x# replaced by
    ''' the plan name. The store is updated and saved before the row is removed from the grid.
    ''' </summary>
    Private Sub BtnPlanDelete_Click(sender As Object, e As EventArgs) Handles BtnPlanDelete.Click
        If CDgvPlans.SelectedRows.Count > 0 Then
            Dim gridrow As DataGridViewRow = CDgvPlans.SelectedRows(0)
            Dim plid As Integer = gridrow.Cells(PlanColumnEnum.PlanID.ToString).Value
            If G_Plans.ContainsPlanID(plid) Then
                If SysMsgBox(Replace(G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("msgs").GetUnit("001").GetText(), _
                                                        "#x#", gridrow.Cells(PlanColumnEnum.PlanName.ToString).Value), _
                             MsgBoxStyle.YesNo, G_MSG_TITLE) = MsgBoxResult.Yes Then
                    G_Plans.RemovePlan(plid)
                    G_Plans.SavePlans()
                    CDgvPlans.Rows.Remove(gridrow)
                    ' Once the last plan is gone the dependent grids are emptied, since no
                    ' selection remains to reload them.
                    If CDgvPlans.Rows.Count <= 0 Then
                        CDgvActions0.Rows.Clear()
                        CDgvActions1.Rows.Clear()
                        CDgvPlanDates.Rows.Clear()
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' A click in the type column turns editing on so the combo can open; the chosen type is
    ''' handled in CDgvPlans_CellInputCompleted.
    ''' </summary>
    Private Sub CDgvPlans_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvPlans.CellClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            If CDgvPlans.Columns(e.ColumnIndex).Name = PlanColumnEnum.PlanType.ToString Then
                CDgvPlans.AllowEdit = True
                CDgvPlans.AllowDisplayInput = True
            ElseIf CDgvPlanDates.Columns(e.ColumnIndex).Name = PlanDateColumnEnum.PlanDateStatus.ToString Then
                Dim cell As DataGridViewCheckBoxCell = CDgvPlans.Rows(e.RowIndex).Cells(e.ColumnIndex)
                cell.Value = Not CBool(cell.Value)
                PlanDateCheckedStat()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the name opens its text editor; editing is turned off again when the input
    ''' completes.
    ''' </summary>
    Private Sub CDgvPlans_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvPlans.CellDoubleClick
        If CDgvPlans.Columns(e.ColumnIndex).Name = PlanColumnEnum.PlanName.ToString Then
            CDgvPlans.AllowEdit = True
            CDgvPlans.AllowDisplayInput = True
            CDgvPlans.DisplayInput(e.RowIndex, e.ColumnIndex, False)
        End If
    End Sub

    ''' <summary>
    ''' Commits a rename or a type change of a plan row. Names must be unique per device, checked by
    ''' ContainsPlanName while excluding the plan itself. On a clash message 000 is shown, the old
    ''' name restored and the editor reopened, so the user must choose again. A cancelled edit skips
    ''' the clash check. A type change is saved and reloads the date list for the new type.
    ''' </summary>
    Private Sub CDgvPlans_CellInputCompleted(cell As DataGridViewCell, cancelled As Boolean, changed As Boolean) Handles CDgvPlans.CellInputCompleted
        Dim gridrow As DataGridViewRow = CDgvPlans.Rows(cell.RowIndex)
        Dim devid As Integer = gridrow.Cells(PlanColumnEnum.DeviceID.ToString).Value
        Dim plid As Integer = gridrow.Cells(PlanColumnEnum.PlanID.ToString).Value
        Dim plinfo As ClsPlans.PlanInfo = G_Plans.GetPlanInfo(plid)
        If CDgvPlans.Columns(cell.ColumnIndex).Name = PlanColumnEnum.PlanName.ToString Then
            Dim newname As String = cell.Value
            ' An unchanged name saves nothing and only turns editing off.
            If newname <> plinfo.PlanName Then
                If Not cancelled AndAlso G_Plans.ContainsPlanName(devid, newname, plid) Then
                    SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("msgs").GetUnit("000").GetText, _
                              MsgBoxStyle.OkOnly, G_MSG_TITLE)
                    gridrow.Cells(PlanColumnEnum.PlanName.ToString).Value = plinfo.PlanName
                    CDgvPlans.AllowEdit = True
                    CDgvPlans.AllowDisplayInput = True
                    CDgvPlans.DisplayInput(cell.RowIndex, cell.ColumnIndex, False)
                Else
                    CDgvPlans.AllowEdit = False
                    CDgvPlans.AllowDisplayInput = False
                    plinfo.PlanName = newname
                    G_Plans.UpdatePlan(plinfo)
                    G_Plans.SavePlans()
                    gridrow.Tag = plinfo
                End If
            Else
                CDgvPlans.AllowEdit = False
                CDgvPlans.AllowDisplayInput = False
            End If

        ElseIf CDgvPlans.Columns(cell.ColumnIndex).Name = PlanColumnEnum.PlanType.ToString Then
            ' For the combo column the chosen value, 0, 1 or 2 from the type table, is in
            ' cell.Tag, while Value holds the display text.
            Dim newtype As Integer = cell.Tag
            If newtype <> plinfo.PlanType Then
                CDgvPlans.AllowEdit = False
                CDgvPlans.AllowDisplayInput = False
                plinfo.PlanType = newtype
                G_Plans.UpdatePlan(plinfo)
                G_Plans.SavePlans()
                gridrow.Tag = plinfo
                LoadPlanDates(newtype)
            Else
                CDgvPlans.AllowEdit = False
                CDgvPlans.AllowDisplayInput = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The handler removes itself while UpdatePlanEnabled runs, because that method writes False
    ''' into other rows' checkboxes, which would otherwise come back here.
    ''' </summary>
    Private Sub CDgvPlans_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvPlans.CellValueChanged
        RemoveHandler CDgvPlans.CellValueChanged, AddressOf CDgvPlans_CellValueChanged
        If CDgvPlans.Columns(e.ColumnIndex).Name = PlanColumnEnum.PlanEnabled.ToString Then
            UpdatePlanEnabled()
        End If
        AddHandler CDgvPlans.CellValueChanged, AddressOf CDgvPlans_CellValueChanged
    End Sub

    ''' <summary>
    ''' Saves the enabled checkbox of the selected row and keeps at most one enabled plan among the
    ''' listed rows: enabling one clears the flag on every other enabled row and saves each change.
    ''' It reads the selected row, not a row index from the event.
    ''' </summary>
    Private Sub UpdatePlanEnabled()
        If CDgvPlans.SelectedRows.Count > 0 Then
            Dim gridrow As DataGridViewRow = CDgvPlans.SelectedRows(0)
            Dim oldplinfo As ClsPlans.PlanInfo = gridrow.Tag
            Dim newenabled As Integer = IIf(gridrow.Cells(PlanColumnEnum.PlanEnabled.ToString).Value, 1, 0)

            ' The store is written only when the flag really changed, so repeated events do not
            ' cause repeated saves.
            If oldplinfo.PlanEnabled <> newenabled Then
                oldplinfo.PlanEnabled = newenabled
                G_Plans.UpdatePlan(oldplinfo)
                G_Plans.SavePlans()
                gridrow.Tag = oldplinfo
            End If

            ' Disabling a plan leaves the other rows untouched; only enabling clears the rest.
            If newenabled = 1 Then
                For Each row As DataGridViewRow In CDgvPlans.Rows
                    If row.Index <> gridrow.Index Then
                        Dim plinfo As ClsPlans.PlanInfo = row.Tag
                        If plinfo.PlanEnabled = 1 Then
                            row.Cells(PlanColumnEnum.PlanEnabled.ToString).Value = False
                            plinfo.PlanEnabled = 0
                            G_Plans.UpdatePlan(plinfo)
                            G_Plans.SavePlans()
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click on a status checkbox cell flips its value in code, but only while a plan is
    ''' selected; the resulting CellValueChanged saves the status and refreshes the select-all box.
    ''' </summary>
    Private Sub CDgvPlanDates_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvPlanDates.CellClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            If CDgvPlanDates.Columns(e.ColumnIndex).Name <> PlanDateColumnEnum.PlanDate.ToString Then
                If CDgvPlanDates.Columns(e.ColumnIndex).Name = PlanDateColumnEnum.PlanDateStatus.ToString Then
                    RemoveHandler ChkPlanDatesSelectAll.CheckStateChanged, AddressOf ChkPlanDatesSelectAll_CheckStateChanged
                    If CDgvPlans.SelectedRows.Count > 0 Then
                        Dim cell As DataGridViewCheckBoxCell = CDgvPlanDates.Rows(e.RowIndex).Cells(e.ColumnIndex)
                        cell.Value = Not CBool(cell.Value)
                    End If
                    RemoveHandler ChkPlanDatesSelectAll.CheckStateChanged, AddressOf ChkPlanDatesSelectAll_CheckStateChanged
                    AddHandler ChkPlanDatesSelectAll.CheckStateChanged, AddressOf ChkPlanDatesSelectAll_CheckStateChanged
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only dates of plans of type Other may be edited; for day and week plans editing stays off
    ''' and no editor opens.
    ''' </summary>
    Private Sub CDgvPlanDates_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvPlanDates.CellDoubleClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            If CDgvPlanDates.Columns(e.ColumnIndex).Name = PlanDateColumnEnum.PlanDate.ToString Then
                CDgvPlanDates.AllowEdit = False
                CDgvPlanDates.AllowDisplayInput = False
                If CDgvPlans.SelectedRows.Count > 0 AndAlso DirectCast(CDgvPlans.SelectedRows(0).Tag, ClsPlans.PlanInfo).PlanType = ClsPlans.PlanTypeEnum.Other Then
                    CDgvPlanDates.AllowEdit = True
                    CDgvPlanDates.AllowDisplayInput = True
                    CDgvPlanDates.DisplayInput(e.RowIndex, e.ColumnIndex, False)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A change to a status checkbox is saved at once and the select-all box recounted; edits of
    ''' the date itself go through CDgvPlanDates_CellInputCompleted.
    ''' </summary>
    Private Sub CDgvPlanDates_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvPlanDates.CellValueChanged
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            If CDgvPlanDates.Columns(e.ColumnIndex).Name <> PlanDateColumnEnum.PlanDate.ToString Then
                If CDgvPlanDates.Columns(e.ColumnIndex).Name = PlanDateColumnEnum.PlanDateStatus.ToString Then
                    Dim gridrow As DataGridViewRow = CDgvPlanDates.Rows(e.RowIndex)
                    UpdatePlanDateStatus(gridrow, True)
                    PlanDateCheckedStat()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds a status from the tens and hundreds digits of the stored value plus the row's
    ''' checkbox, and writes it to the store only when it differs. Example: stored 111 with the box
    ''' cleared gives 10 (111 Mod 100 = 11 &gt; 1) + 100 (111 \ 100 = 1) + 0 = 110, so the date is
    ''' updated. saveplandates False lets the select-all handler save the file once for many rows.
    ''' </summary>
    Private Sub UpdatePlanDateStatus(gridrow As DataGridViewRow, saveplandates As Boolean)
        Dim oldplandateinfo As ClsPlanDates.PlanDateInfo = gridrow.Tag
        If Not oldplandateinfo Is Nothing Then
            Dim newplandatestatus As Integer = 0
            ' Mod 100 > 1 tests the tens digit because the units digit is only 0 or 1: 10 and 11
            ' pass, 0 and 1 do not.
            If oldplandateinfo.PlanDateStatus Mod 100 > 1 Then
                newplandatestatus = newplandatestatus + 10
            End If

            If oldplandateinfo.PlanDateStatus \ 100 = 1 Then
                newplandatestatus = newplandatestatus + 100
            End If
            If CBool(gridrow.Cells(PlanDateColumnEnum.PlanDateStatus.ToString).Value) Then
                newplandatestatus = newplandatestatus + 1
            End If

            ' The action panels are refreshed only for the selected row, since they show that
            ' row's status.
            If oldplandateinfo.PlanDateStatus <> newplandatestatus Then
                oldplandateinfo.PlanDateStatus = newplandatestatus
                G_Plans.PlanDates.UpdatePlanDateInfo(oldplandateinfo)
                If saveplandates Then
                    G_Plans.PlanDates.SavePlanDates()
                End If
                If gridrow.Selected Then
                    SetPlanDateStatus(oldplandateinfo.PlanDateStatus)
                End If
                gridrow.Tag = oldplandateinfo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a status in the controls: the units digit enables both action panels, the tens digit
    ''' sets ChkScreenshot, the hundreds digit sets ChkRecord, and each add and delete button
    ''' follows its checkbox. Example: 101 enables the panels, leaves ChkScreenshot clear (101 Mod
    ''' 100 = 1) and checks ChkRecord (101 \ 100 = 1). The checkbox handlers are detached so this
    ''' does not write a status back.
    ''' </summary>
    Private Sub SetPlanDateStatus(plandatestatus As Integer)
        PlActionButton0.Enabled = (plandatestatus Mod 10) = 1
        PlActionButton1.Enabled = (plandatestatus Mod 10) = 1
        RemoveHandler ChkScreenshot.CheckedChanged, AddressOf ChkScreenshot_CheckedChanged
        RemoveHandler ChkRecord.CheckedChanged, AddressOf ChkScreenshot_CheckedChanged
        ChkScreenshot.Checked = (plandatestatus Mod 100) > 1
        ChkRecord.Checked = plandatestatus \ 100 > 0
        AddHandler ChkScreenshot.CheckedChanged, AddressOf ChkScreenshot_CheckedChanged
        AddHandler ChkRecord.CheckedChanged, AddressOf ChkScreenshot_CheckedChanged
        BtnActionAdd0.Enabled = ChkScreenshot.Checked
        BtnActionDelte0.Enabled = ChkScreenshot.Checked
        BtnActionAdd1.Enabled = ChkRecord.Checked
        BtnActionDelte1.Enabled = ChkRecord.Checked
    End Sub

    ''' <summary>
    ''' Turns the two checkboxes into the tens and hundreds digits of the selected date's status.
    ''' The new value is written with the units digit zeroed, and UpdatePlanDateStatus then adds the
    ''' units digit back from the row's checkbox and stores the result. Example: screenshot on,
    ''' record off and the row checked gives 10, then 11 after the update.
    ''' </summary>
    Private Sub ChkScreenshot_CheckedChanged(sender As Object, e As EventArgs) Handles ChkScreenshot.CheckedChanged, ChkRecord.CheckedChanged
        Dim chk As CheckBox = sender
        ' At least one of ChkScreenshot and ChkRecord stays checked: if clearing one would leave
        ' both clear, it is checked again with this handler detached, so it does not run twice.
        If Not chk.Checked AndAlso Not ChkScreenshot.Checked AndAlso Not ChkRecord.Checked Then
            RemoveHandler chk.CheckedChanged, AddressOf ChkScreenshot_CheckedChanged
            chk.Checked = True
            AddHandler chk.CheckedChanged, AddressOf ChkScreenshot_CheckedChanged
        End If

        If CDgvPlanDates.SelectedRows.Count > 0 Then
            Dim gridrow As DataGridViewRow = CDgvPlanDates.SelectedRows(0)
            Dim plandateinfo As ClsPlanDates.PlanDateInfo = gridrow.Tag
            Dim newstatus As Integer = 0
            If ChkScreenshot.Checked Then
                newstatus = 10
            End If
            If ChkRecord.Checked Then
                newstatus = newstatus + 100
            End If

            ' The Tag is updated before UpdatePlanDateStatus runs because that method reads the
            ' Tag as the old status.
            plandateinfo.PlanDateStatus = newstatus
            gridrow.Tag = plandateinfo
            UpdatePlanDateStatus(gridrow, True)
        End If
    End Sub

    ''' <summary>
    ''' Commits an edited date of an Other plan and moves the row to keep the list in ascending date
    ''' order. The new date is stored only if ContainsOtherPlanDate finds no other date of the same
    ''' plan with that value; otherwise the cell is reset to the stored date. Editing is turned off
    ''' at the end whether or not anything changed.
    ''' </summary>
    Private Sub CDgvPlanDates_CellInputCompleted(cell As DataGridViewCell, cancelled As Boolean, changed As Boolean) Handles CDgvPlanDates.CellInputCompleted
        If Not cell Is Nothing Then
            If changed Then
                Dim gridrow As DataGridViewRow = CDgvPlanDates.Rows(cell.RowIndex)
                Dim plandateinfo As ClsPlanDates.PlanDateInfo = gridrow.Tag
                Dim newplandate As String = Date2yyyyMMdd(cell.Value)
                ' The check excludes this date's own ID, so saving an unchanged value passes.
                If Not G_Plans.PlanDates.ContainsOtherPlanDate(plandateinfo.PlanID, plandateinfo.PlanDateID, newplandate) Then
                    plandateinfo.PlanDate = Date2yyyyMMdd(cell.Value)
                    G_Plans.PlanDates.UpdatePlanDateInfo(plandateinfo)
                    G_Plans.PlanDates.SavePlanDates()
                End If
                gridrow.Cells(PlanDateColumnEnum.PlanDate.ToString).Value = yyyyMMdd2DateDisplay(plandateinfo.PlanDate)
                gridrow.Cells(PlanDateColumnEnum.PlanDate.ToString).Tag = yyyyMMdd2Date(plandateinfo.PlanDate)

                ' Detached so filling the copied row's checkbox is not taken as a status change.
                RemoveHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged
                For Each row As DataGridViewRow In CDgvPlanDates.Rows
                    Dim plandatetmp As ClsPlanDates.PlanDateInfo = row.Tag
                    ' Dates compare as yyyyMMdd numbers, whose numeric order is calendar order. A
                    ' copy goes before the first row with a later date and the original is
                    ' removed; the edited row itself compares equal, so it never triggers a move.
                    If CLng(plandatetmp.PlanDate) > CLng(plandateinfo.PlanDate) Then
                        Dim newrow As DataGridViewRow = CDgvPlanDates.InsertNewRow(row.Index)
                        newrow.Cells(PlanDateColumnEnum.PlanDateID.ToString).Value = plandateinfo.PlanDateID
                        newrow.Cells(PlanDateColumnEnum.PlanDate.ToString).Tag = yyyyMMdd2Date(plandateinfo.PlanDate)
                        newrow.Cells(PlanDateColumnEnum.PlanDate.ToString).Value = Format(yyyyMMdd2Date(plandateinfo.PlanDate), "yyyy/MM/dd")
                        newrow.Cells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = (plandateinfo.PlanDateStatus Mod 10) <> 0
                        newrow.Tag = plandateinfo
                        CDgvPlanDates.Rows.Remove(gridrow)
                        newrow.Selected = True
                        Exit For
                    Else
                        ' If no later date exists and the last row is earlier, the copy is
                        ' appended instead; if the edited row is already last, it stays where it
                        ' is.
                        If row.Index = CDgvPlanDates.Rows.Count - 1 Then
                            If CLng(plandatetmp.PlanDate) < CLng(plandateinfo.PlanDate) Then
                                Dim newrow As DataGridViewRow = CDgvPlanDates.AddNewRow()

                                newrow.Cells(PlanDateColumnEnum.PlanDateID.ToString).Value = plandateinfo.PlanDateID
                                newrow.Cells(PlanDateColumnEnum.PlanDate.ToString).Tag = yyyyMMdd2Date(plandateinfo.PlanDate)
                                newrow.Cells(PlanDateColumnEnum.PlanDate.ToString).Value = Format(yyyyMMdd2Date(plandateinfo.PlanDate), "yyyy/MM/dd")
                                newrow.Cells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = (plandateinfo.PlanDateStatus Mod 10) <> 0
                                newrow.Tag = plandateinfo
                                CDgvPlanDates.Rows.Remove(gridrow)
                                newrow.Selected = True
                                Exit For
                            End If
                        End If
                    End If
                Next
                AddHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged
            End If
        End If
        CDgvPlanDates.AllowEdit = False
        CDgvPlanDates.AllowDisplayInput = False
    End Sub

    ''' <summary>
    ''' Choosing a device loads its plans and enables the right-hand panel.
    ''' </summary>
    Private Sub CtlMonitorPoints1_DeviceSelectedEvent(devInfo As ClsDBDevices.DBDeviceInfo, streamType As Integer) Handles CtlMonitorPoints1.DeviceSelectedEvent
        LoadPlans(devInfo.DeviceID)
        ScMonitorPoints.Panel2.Enabled = True
    End Sub

    ''' <summary>
    ''' Choosing a monitor point rather than a device empties all grids and disables the panel,
    ''' since plans are loaded per device.
    ''' </summary>
    Private Sub CtlMonitorPoints1_PointSelectedEvent(point As ClsDBPoints.DBPointInfo) Handles CtlMonitorPoints1.PointSelectedEvent
        CDgvPlans.Rows.Clear()
        CDgvPlanDates.Rows.Clear()
        CDgvActions0.Rows.Clear()
        CDgvActions1.Rows.Clear()
        ScMonitorPoints.Panel2.Enabled = False
    End Sub

    ''' <summary>
    ''' Reloads the date list for the newly selected plan, taking the type from the store rather
    ''' than from the row's cells.
    ''' </summary>
    Private Sub CDgvPlans_SelectionChanged(sender As Object, e As EventArgs) Handles CDgvPlans.SelectionChanged
        If CDgvPlans.SelectedRows.Count > 0 Then
            Dim plid As Integer = CDgvPlans.SelectedRows(0).Cells(PlanColumnEnum.PlanID.ToString).Value
            Dim plinfo As ClsPlans.PlanInfo = G_Plans.GetPlanInfo(plid)
            LoadPlanDates(plinfo.PlanType)
        End If
    End Sub

    ''' <summary>
    ''' Shows the actions of the newly selected date; LoadPlanActions does nothing but clear when no
    ''' row is selected.
    ''' </summary>
    Private Sub CDgvPlanDates_SelectionChanged(sender As Object, e As EventArgs) Handles CDgvPlanDates.SelectionChanged
        LoadPlanActions()
    End Sub

    ''' <summary>
    ''' Adds a date to the selected plan with status 111. Both date-grid handlers are detached
    ''' because the empty row is added before its Tag is set, and LoadPlanActions reads that Tag; it
    ''' is called explicitly once the row is filled.
    ''' </summary>
    Private Sub BtnPlanDatesAdd_Click(sender As Object, e As EventArgs) Handles BtnPlanDateAdd.Click
        RemoveHandler CDgvPlanDates.SelectionChanged, AddressOf CDgvPlanDates_SelectionChanged
        RemoveHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged

        If CDgvPlans.SelectedRows.Count > 0 Then
            Dim plid As Integer = CDgvPlans.SelectedRows(0).Cells(PlanColumnEnum.PlanID.ToString).Value
            ' Add PlanDate
            Dim row As DataGridViewRow = CDgvPlanDates.AddNewRow()
            Dim plinfo As ClsPlans.PlanInfo = G_Plans.GetPlanInfo(plid)
            Dim dates As Collection(Of ClsPlanDates.PlanDateInfo) = New Collection(Of ClsPlanDates.PlanDateInfo)
            Dim plandateinfo As New ClsPlanDates.PlanDateInfo

            dates = G_Plans.GetPlanInfo(plid).PlanDates(ClsPlans.PlanTypeEnum.Other)
            plandateinfo.PlanDateID = G_Plans.PlanDates.GetNewPlanDateID()
            plandateinfo.PlanID = plinfo.PlanID
            ' The new date is the day after the last entry the plan returns for type Other, or
            ' today when it has none.
            If dates.Count > 0 Then
                ' DateAdd works on the Date value, so the last day of a month rolls into the first
                ' of the next before conversion back to yyyyMMdd.
                plandateinfo.PlanDate = Date2yyyyMMdd(DateAdd(DateInterval.Day, 1, yyyyMMdd2Date(dates(dates.Count - 1).PlanDate)))
            Else
                plandateinfo.PlanDate = Date2yyyyMMdd(Now())
            End If


            plandateinfo.PlanDateStatus = 111
            G_Plans.PlanDates.AddPlanDateInfo(plandateinfo)
            G_Plans.PlanDates.SavePlanDates()

            ' Selecting the row before its cells are filled is possible only because
            ' SelectionChanged is detached here.
            row.Selected = True
            row.Cells(PlanDateColumnEnum.PlanDateID.ToString).Value = plandateinfo.PlanDateID
            row.Cells(PlanDateColumnEnum.PlanID.ToString).Value = plandateinfo.PlanID
            row.Cells(PlanDateColumnEnum.PlanDate.ToString).Tag = yyyyMMdd2Date(plandateinfo.PlanDate)
            row.Cells(PlanDateColumnEnum.PlanDate.ToString).Value = Format(yyyyMMdd2Date(plandateinfo.PlanDate), "yyyy/MM/dd")
            row.Cells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = (plandateinfo.PlanDateStatus Mod 10) <> 0
            row.Tag = plandateinfo
            LoadPlanActions()

            CDgvPlans.AllowEdit = True
            CDgvPlans.AllowDisplayInput = True

        End If
        AddHandler CDgvPlanDates.SelectionChanged, AddressOf CDgvPlanDates_SelectionChanged
        AddHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged
    End Sub

    ''' <summary>
    ''' Deletes the selected date after a yes/no prompt that reuses message 001, with #x# replaced
    ''' by the shown date. The store is updated and saved before the row is removed.
    ''' </summary>
    Private Sub BtnPlanDateDelte_Click(sender As Object, e As EventArgs) Handles BtnPlanDateDelte.Click
        If CDgvPlanDates.SelectedRows.Count > 0 Then
            Dim gridrow As DataGridViewRow = CDgvPlanDates.SelectedRows(0)
            Dim did As Integer = gridrow.Cells(PlanDateColumnEnum.PlanDateID.ToString).Value
            If G_Plans.PlanDates.ContainsPlanDateID(did) Then
                If SysMsgBox(Replace(G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("msgs").GetUnit("001").GetText(), _
                                                        "#x#", gridrow.Cells(PlanDateColumnEnum.PlanDate.ToString).Value), _
                             MsgBoxStyle.YesNo, G_MSG_TITLE) = MsgBoxResult.Yes Then
                    G_Plans.PlanDates.RemovePlanDateInfo(did)
                    G_Plans.PlanDates.SavePlanDates()
                    CDgvPlanDates.Rows.Remove(gridrow)
                    ' Both action grids are emptied only when no date row remains.
                    If CDgvPlanDates.Rows.Count <= 0 Then
                        CDgvActions0.Rows.Clear()
                        CDgvActions1.Rows.Clear()
                    End If
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Edits the double-clicked action in FrmPlanActionInfo. On OK the row shows and holds the
    ''' dialog's PlanAction, then is moved so rows stay sorted by start time: a copy goes before the
    ''' first row that starts later, or after the last row when that row starts earlier, and the
    ''' original is removed. Using disposes the dialog whatever the result.
    ''' </summary>
    Private Sub CDgvActions0_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvActions0.CellDoubleClick, CDgvActions1.CellDoubleClick
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso CDgvPlanDates.SelectedRows.Count > 0 Then
            Dim cdgv As CtlDataGridViewEx = sender
            Dim plandateinfo As ClsPlanDates.PlanDateInfo = CDgvPlanDates.SelectedRows(0).Tag
            Dim oldplanactinfo As ClsPlanActions.PlanActionInfo = DirectCast(sender, CtlDataGridViewEx).Rows(e.RowIndex).Tag
            Using dlg As New FrmPlanActionInfo
            Dim acttype As Integer

            If DirectCast(sender, CtlDataGridViewEx).Name = CDgvActions0.Name Then
                acttype = 0
            Else
                acttype = 1
            End If

            ' The dialog gets the selected date's ID, the grid's action type and the current
            ' action, so it edits rather than creates.
            dlg.Init(plandateinfo.PlanDateID, acttype, oldplanactinfo)
            If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim ingridrow As DataGridViewRow = DirectCast(sender, CtlDataGridViewEx).Rows(e.RowIndex)
                ingridrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(dlg.PlanAction.ActionStartTime)
                ingridrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(dlg.PlanAction.ActionEndTime)
                ingridrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = CStr(dlg.PlanAction.ActionInterval)
                ingridrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = ActionOrderToDesc(dlg.PlanAction.ActionOrder)

                ingridrow.Tag = dlg.PlanAction

                ' The loop also meets the edited row; its start equals the new start, so it
                ' neither triggers an insert nor, when last, an append, and the row stays.
                For Each row2 As DataGridViewRow In DirectCast(sender, CtlDataGridViewEx).Rows
                    Dim tmppinfo As ClsPlanActions.PlanActionInfo = row2.Tag
                    If CLng(tmppinfo.ActionStartTime) > CLng(dlg.PlanAction.ActionStartTime) Then
                        Dim newrow As DataGridViewRow = cdgv.InsertNewRow(row2.Index)
                        newrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(dlg.PlanAction.ActionStartTime)
                        newrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(dlg.PlanAction.ActionEndTime)
                        newrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = CStr(dlg.PlanAction.ActionInterval)
                        newrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = ActionOrderToDesc(dlg.PlanAction.ActionOrder)
                        newrow.Tag = dlg.PlanAction

                        DirectCast(sender, CtlDataGridViewEx).Rows.Remove(ingridrow)
                        newrow.Selected = True
                        Exit Sub
                    Else
                        If row2.Index = cdgv.Rows.Count - 1 Then
                            If CLng(tmppinfo.ActionStartTime) < CLng(dlg.PlanAction.ActionStartTime) Then
                                Dim newrow As DataGridViewRow = cdgv.AddNewRow

                                newrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(dlg.PlanAction.ActionStartTime)
                                newrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(dlg.PlanAction.ActionEndTime)
                                newrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = CStr(dlg.PlanAction.ActionInterval)
                                newrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = ActionOrderToDesc(dlg.PlanAction.ActionOrder)
                                newrow.Tag = dlg.PlanAction
                                DirectCast(sender, CtlDataGridViewEx).Rows.Remove(ingridrow)
                                newrow.Selected = True
                                Exit Sub
                            End If
                        End If
                    End If
                Next

            End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Turns a comma list of preset keys into their display texts, joined by commas. Example: "1,3"
    ''' becomes the texts of units 1 and 3 under commons/preset.
    ''' </summary>
    Private Function ActionOrderToDesc(actOrder As String) As String
        If String.IsNullOrEmpty(actOrder) Then
            Return ""
        End If
        Dim strArr() As String = Split(actOrder, ",")
        Dim ret As String = ""
        For Each s As String In strArr
            ret = ret & G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(s).GetText & ","
        Next
        ' Drops the trailing comma added after the last text; the empty check above keeps this
        ' from running on an empty string, where the length would be -1.
        Return Mid(ret, 1, ret.Length - 1)
    End Function

    ''' <summary>
    ''' Adds an action through FrmPlanActionInfo to the grid matching the button, for the selected
    ''' date. The row goes before the first row whose start is later, or is appended when none is.
    ''' This method calls no store method itself.
    ''' </summary>
    Private Sub BtnActionAdd0_Click(sender As Object, e As EventArgs) Handles BtnActionAdd0.Click, BtnActionAdd1.Click
        Dim cdgv As CtlDataGridViewEx
        Dim acttype As Integer
        If DirectCast(sender, Button).Name = BtnActionAdd0.Name Then
            cdgv = CDgvActions0
            acttype = 0
        Else
            cdgv = CDgvActions1
            acttype = 1
        End If

        If CDgvPlanDates.SelectedRows.Count > 0 Then
            Dim plandateinfo As ClsPlanDates.PlanDateInfo = CDgvPlanDates.SelectedRows(0).Tag
            Using addnewact As New FrmPlanActionInfo
            addnewact.Init(plandateinfo.PlanDateID, acttype, Nothing)

            If addnewact.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                Dim newrow As DataGridViewRow = Nothing
                For Each row2 As DataGridViewRow In cdgv.Rows
                    ' Start times are six-digit HHmmss strings, so string comparison gives the
                    ' same order as time: 083000 sorts before 120000.
                    If CType(row2.Tag, ClsPlanActions.PlanActionInfo).ActionStartTime > addnewact.PlanAction.ActionStartTime Then
                        newrow = cdgv.InsertNewRow(row2.Index)
                        Exit For
                    End If

                Next
                If newrow Is Nothing Then
                    newrow = cdgv.AddNewRow()
                End If

                newrow.Cells(ActionColumnEnum.ActionStartTime.ToString).Value = HHmmss2TimeDisplay(addnewact.PlanAction.ActionStartTime)
                newrow.Cells(ActionColumnEnum.ActionEndTime.ToString).Value = HHmmss2TimeDisplay(addnewact.PlanAction.ActionEndTime)
                newrow.Cells(ActionColumnEnum.ActionInterval.ToString).Value = CStr(addnewact.PlanAction.ActionInterval)
                newrow.Cells(ActionColumnEnum.ActionOrder.ToString).Value = ActionOrderToDesc(addnewact.PlanAction.ActionOrder)
                newrow.Tag = addnewact.PlanAction
            End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected action from the store and the grid, but only while the grid has more
    ''' than one row, so one slot always remains. The store finds the action by date, type and start
    ''' time, and the action file is saved either way.
    ''' </summary>
    Private Sub BtnActionDelte0_Click(sender As Object, e As EventArgs) Handles BtnActionDelte0.Click, BtnActionDelte1.Click
        Dim cdgv As CtlDataGridViewEx
        If DirectCast(sender, Button).Name = BtnActionDelte0.Name Then
            cdgv = CDgvActions0
        Else
            cdgv = CDgvActions1
        End If

        If cdgv.SelectedRows.Count > 0 Then
            Dim gridrow As DataGridViewRow = cdgv.SelectedRows(0)
            Dim delactinfo As ClsPlanActions.PlanActionInfo = gridrow.Tag
            If cdgv.Rows.Count > 1 Then
                If gridrow.Index = cdgv.Rows.Count - 1 Then
                    G_Plans.PlanDates.Actions.RemoveAction(delactinfo.PlanDateID, delactinfo.ActionType, delactinfo.ActionStartTime)
                Else
                    G_Plans.PlanDates.Actions.RemoveAction(delactinfo.PlanDateID, delactinfo.ActionType, delactinfo.ActionStartTime)
                End If
                cdgv.Rows.Remove(gridrow)
            End If
            G_Plans.PlanDates.Actions.SavePlanActions()
        End If
    End Sub

    ''' <summary>
    ''' Applies the current language to the plan type names in the combo table and in existing rows,
    ''' the checkbox texts, the two date headers later used by LoadPlanDates, and every column
    ''' header, each looked up by column name. CDgvActions1 takes its headers from the CDgvActions0
    ''' unit, so both grids share one set of keys.
    ''' </summary>
    Public Sub SetLang()
        Dim planday As String = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("PlanType").GetUnit("Day").GetText()
        Dim planweek As String = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("PlanType").GetUnit("Week").GetText()
        Dim planother As String = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("PlanType").GetUnit("Other").GetText()

        ' Rewrites the combo choices in place, matching rows by their fixed value strings.
        For Each row As DataRow In DirectCast(CDgvPlans.Columns(PlanColumnEnum.PlanType.ToString), DataGridViewTextBoxColumnEx).DataTable.Rows
            Select Case CStr(row.Item("value"))
                Case "0"
                    row.Item("text") = planday
                Case "1"
                    row.Item("text") = planweek
                Case "2"
                    row.Item("text") = planother
            End Select
        Next

        CtlMonitorPoints1.SetLang()

        ChkScreenshot.Text = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("ChkScreenshot").GetText()
        ChkRecord.Text = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("ChkRecord").GetText()
        ' Stored in fields rather than applied directly, because the date column header depends on
        ' the plan type shown later.
        m_StrPlanDateWeek = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("CDgvPlanDates").GetUnit("PlanDate").GetUnit("Week").GetText()
        m_StrPlanDateOther = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("CDgvPlanDates").GetUnit("PlanDate").GetUnit("Other").GetText()

        For Each col As DataGridViewColumn In CDgvPlans.Columns
            col.HeaderText = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("CDgvPlans").GetUnit(col.Name).GetText()
        Next

        For Each col As DataGridViewColumn In CDgvPlanDates.Columns
            col.HeaderText = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("CDgvPlanDates").GetUnit(col.Name).GetText()
        Next
        For Each col As DataGridViewColumn In CDgvActions0.Columns
            col.HeaderText = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("CDgvActions0").GetUnit(col.Name).GetText()
        Next

        For Each col As DataGridViewColumn In CDgvActions1.Columns
            col.HeaderText = G_LangWK.GetUnit("controls").GetUnit("CtlStoragePlan").GetUnit("CDgvActions0").GetUnit(col.Name).GetText()
        Next


        ' Existing rows are matched by the chosen type value kept in the cell's Tag.
        For Each row As DataGridViewRow In CDgvPlans.Rows
            Select Case CStr(row.Cells(PlanColumnEnum.PlanType.ToString).Tag)
                Case "0"
                    row.Cells(PlanColumnEnum.PlanType.ToString).Value = planday

                Case "1"
                    row.Cells(PlanColumnEnum.PlanType.ToString).Value = planweek

                Case "2"
                    row.Cells(PlanColumnEnum.PlanType.ToString).Value = planother

            End Select
        Next
    End Sub

    ''' <summary>
    ''' Applies the select-all box to every date row; Checked and Indeterminate both mean check all.
    ''' The per-row change handler is detached, so it neither saves per row nor recounts the box
    ''' while it is being applied.
    ''' </summary>
    Private Sub ChkPlanDatesSelectAll_CheckStateChanged(sender As Object, e As EventArgs) Handles ChkPlanDatesSelectAll.CheckStateChanged
        Dim selectall As Boolean
        Select Case ChkPlanDatesSelectAll.CheckState
            Case CheckState.Unchecked
                selectall = False
            Case Else
                selectall = True
        End Select
        RemoveHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged
        For Each row As DataGridViewRow In CDgvPlanDates.Rows
            ' Only rows whose checkbox differs are changed and stored, each without its own file
            ' save.
            If Not row.Cells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = selectall Then
                row.Cells(PlanDateColumnEnum.PlanDateStatus.ToString).Value = selectall
                UpdatePlanDateStatus(row, False)
            End If
        Next

        ' One save covers all rows changed in the loop.
        G_Plans.PlanDates.SavePlanDates()
        AddHandler CDgvPlanDates.CellValueChanged, AddressOf CDgvPlanDates_CellValueChanged

    End Sub
End Class
