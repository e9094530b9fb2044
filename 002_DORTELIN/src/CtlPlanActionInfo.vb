' Edits one timed action in a plan date; type 0 checks the picture radio, and any other type
' checks the video radio. Init fills the preset list and SetLang sets the captions. LoadPlanAction
' must then fill the form, either from an existing action or from the first free gap among the
' existing actions of the same type. BtnOK checks the time range, writes the form back into the
' action it holds, adds or updates it in G_Plans, saves, and raises PlanActionModifiedEvent.
' Cancelling, or finding no free gap, raises CancelClickEvent.
Imports SysUtility
Imports SysUtility.clsUtility

Public Class CtlPlanActionInfo

#Region "事件"
    ''' <summary>
    ''' Raised by the cancel button and also by LoadPlanAction when no free gap remains, so the host
    ''' should close the control in both cases.
    ''' </summary>
    Public Event CancelClickEvent()
    ''' <summary>
    ''' Raised only after the action has been added or updated and all actions saved.
    ''' </summary>
    Public Event PlanActionModifiedEvent(ByVal plandateid As Integer, ByVal planact As ClsPlanActions.PlanActionInfo)
#End Region

#Region "内部变量"

    Private m_PlanDateID As Integer
    Private m_ActionType As Integer
    ''' <summary>
    ''' Start time of the action as it was loaded for editing, or "" for a new one. BtnOK passes it
    ''' to the overlap check and to UpdateAction, so it keeps the old value even if the user moves
    ''' the start.
    ''' </summary>
    Private m_ActionStartTime As String
    Private m_PlanDateInfo As ClsPlanDates.PlanDateInfo
    Private m_PlanAction As ClsPlanActions.PlanActionInfo
    ''' <summary>
    ''' Set only when LoadPlanAction built a fresh action; on OK it chooses AddAction over
    ''' UpdateAction.
    ''' </summary>
    Private m_IsNewAction As Boolean

#End Region


    ''' <summary>
    ''' 加载计划动作
    ''' </summary>
    ''' <param name="plandateid"></param>
    ''' <param name="acttype"></param>
    ''' <param name="planact"></param>
    ''' <remarks></remarks>
    Public Sub LoadPlanAction(ByVal plandateid As Integer, ByVal acttype As Integer, Optional ByVal planact As ClsPlanActions.PlanActionInfo = Nothing)
        m_PlanDateID = plandateid
        m_ActionType = acttype
        m_PlanAction = planact

        m_PlanDateInfo = G_Plans.PlanDates.GetPlanDateInfo(m_PlanDateID)

        LblPlanName.Text = G_Plans.GetPlanName(m_PlanDateInfo.PlanID)

        ' A PlanDate over 7 is read as a yyyyMMdd date, 0 shows the every-day text, and 1 to 7
        ' selects a weekday text by that number.
        If (CLng(m_PlanDateInfo.PlanDate) > 7) Then
            LblPlanDate.Text = yyyyMMdd2DateDisplay(m_PlanDateInfo.PlanDate)
        ElseIf CLng(m_PlanDateInfo.PlanDate) = 0 Then
            LblPlanDate.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("LblPlanDate").GetUnit("Day").GetText
        Else
            LblPlanDate.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("LblPlanDate").GetUnit("Week").GetUnit(m_PlanDateInfo.PlanDate).GetText
        End If

        ' Only type 0 uses the interval box; for other types it is disabled and zeroed below.
        If m_ActionType = 0 Then
            RdbPicture.Checked = True
            CDtActInterval.Enabled = True
        Else
            RdbVideo.Checked = True
            CDtActInterval.Enabled = False
        End If
        m_ActionStartTime = ""
        m_IsNewAction = False


        If m_PlanAction Is Nothing Then

            ' Existing actions of the same type for this plan date; the gap search below walks
            ' them in the order this collection returns.
            Dim plts = G_Plans.GetPlanInfo(m_PlanDateInfo.PlanID).GetPlanDateInfo(m_PlanDateID).PlanActions(m_ActionType)

            '获取空档时间
            m_PlanAction = New ClsPlanActions.PlanActionInfo
            m_PlanAction.PlanDateID = m_PlanDateID
            m_PlanAction.ActionType = m_ActionType
            m_PlanAction.ActionStartTime = ""
            m_PlanAction.ActionEndTime = ""
            m_PlanAction.ActionInterval = 0
            m_PlanAction.ActionOrder = ""
            If plts.Count > 0 Then
                ' ActionStartTime holds a candidate start. If the first action starts after
                ' midnight, the gap runs from 000000 to its start. Otherwise the candidate moves
                ' to each action's end until some action starts later than the candidate, and that
                ' start ends the gap. For example, 000000-080000 and 090000-120000 give
                ' 080000-090000, while 000000-080000 and 080000-120000 leave start 120000 with no
                ' end.
                For Each _pa In plts
                    '查找时间间隔
                    If m_PlanAction.ActionStartTime = "" Then
                        '第一次计算，找到比0大的时间
                        If CLng(_pa.ActionStartTime) > 0 Then
                            m_PlanAction.ActionStartTime = "000000"
                            m_PlanAction.ActionEndTime = _pa.ActionStartTime
                            Exit For
                        Else   '第一个计划就是0
                            m_PlanAction.ActionStartTime = _pa.ActionEndTime
                        End If
                    Else
                        '从第二个开始比较时间差
                        If CLng(m_PlanAction.ActionStartTime) < CLng(_pa.ActionStartTime) Then
                            m_PlanAction.ActionEndTime = _pa.ActionStartTime
                            Exit For
                        Else
                            m_PlanAction.ActionStartTime = _pa.ActionEndTime
                        End If
                    End If
                Next
                ' A candidate start of 235959 means the last action runs to the end of the day, so
                ' nothing is left to fill and the form is cancelled instead of loaded.
                If m_PlanAction.ActionStartTime = "235959" Then
                    SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("msgs").GetUnit("000").GetText(), SysAppCtl.FrmMsgBox.SysMsgBoxStyle.MsgBoxStyleExclamation, G_MSG_TITLE)
                    RaiseEvent CancelClickEvent()
                    Exit Sub
                End If
            Else
                '第一次添加默认值
                m_PlanAction.ActionStartTime = "000000"
                m_PlanAction.ActionEndTime = "235959"
            End If
            ' The loop ran out without finding a later action, so the gap extends to the end of
            ' the day.
            If m_PlanAction.ActionEndTime = "" Then
                m_PlanAction.ActionEndTime = "235959"
            End If
            m_IsNewAction = True
        Else
            m_ActionStartTime = m_PlanAction.ActionStartTime
        End If


        ' Detached while the values are set from code so the shared handler does not copy them
        ' into Tag.
        RemoveHandler CDtActStartTime.ValueChanged, AddressOf CDtActStartTime_ValueChanged
        RemoveHandler CDtActEndTime.ValueChanged, AddressOf CDtActStartTime_ValueChanged

        CDtActStartTime.Value = HHmmss2Date(m_PlanAction.ActionStartTime)
        CDtActEndTime.Value = HHmmss2Date(m_PlanAction.ActionEndTime)

        AddHandler CDtActStartTime.ValueChanged, AddressOf CDtActStartTime_ValueChanged
        AddHandler CDtActEndTime.ValueChanged, AddressOf CDtActStartTime_ValueChanged

        If m_ActionType = 0 Then
            ' The interval is stored in seconds and shown as a time offset from midnight; for
            ' example, 90 shows 00:01:30.
            CDtActInterval.Value = DateAdd(DateInterval.Second, m_PlanAction.ActionInterval, HHmmss2Date("000000"))
        Else
            CDtActInterval.Value = HHmmss2Date("000000")
        End If

        ' ActionOrder holds preset values separated by commas. An empty string yields one empty
        ' entry, which matches no preset, so every box is cleared.
        Dim als As New ArrayList(Split(m_PlanAction.ActionOrder, ",").ToArray)
        ' Relies on Init having filled LvOrders with items whose Tag is a preset.
        For Each itm As ListViewItem In LvOrders.Items
            Dim pst As ClsDBPresets.DBPresetInfo = itm.Tag
            itm.Checked = als.Contains(CStr(pst.PresetValue))
        Next

    End Sub

    Private Sub LvOrders_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LvOrders.SelectedIndexChanged
        If LvOrders.SelectedItems.Count > 0 Then
            Dim pst As ClsDBPresets.DBPresetInfo = LvOrders.SelectedItems(0).Tag
            ' Shows the localized text of the selected preset, keyed by its value.
            CTxtOrderText.Text = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(CType(pst.PresetValue, String)).GetText()
        End If
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Dim al As String = ""
        ' Fixed-width HHmmss strings compare numerically as times; for example, 083000 > 080000.
        If CLng(CDtActStartTime.HHmmss) > CLng(CDtActEndTime.HHmmss) Then
            SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("msgs").GetUnit("001").GetText(), SysAppCtl.FrmMsgBox.SysMsgBoxStyle.MsgBoxStyleExclamation, G_MSG_TITLE)
            Exit Sub
        End If
        ' Ranges shorter than one minute are rejected, which also catches an equal start and end
        ' that passed the check above.
        If DateDiff(DateInterval.Second, HHmmss2Date(CDtActStartTime.HHmmss), HHmmss2Date(CDtActEndTime.HHmmss)) < 60 Then
            SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("msgs").GetUnit("002").GetText(), SysAppCtl.FrmMsgBox.SysMsgBoxStyle.MsgBoxStyleExclamation, G_MSG_TITLE)
            Exit Sub
        End If
        ' Checks the new range against the existing actions of this type; the loaded start time is
        ' passed as well, and it is "" for a new action.
        If G_Plans.GetPlanInfo(m_PlanDateInfo.PlanID).GetPlanDateInfo(m_PlanDateID).ContainsPlanAction(m_ActionType, m_ActionStartTime, CDtActStartTime.HHmmss, CDtActEndTime.HHmmss) Then
            SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("msgs").GetUnit("003").GetText(), SysAppCtl.FrmMsgBox.SysMsgBoxStyle.MsgBoxStyleExclamation, G_MSG_TITLE)
            Exit Sub
        End If

        m_PlanAction.ActionStartTime = CDtActStartTime.HHmmss
        m_PlanAction.ActionEndTime = CDtActEndTime.HHmmss
        m_PlanAction.ActionInterval = HHmmss2Seconds(CDtActInterval.HHmmss)
        m_PlanAction.ActionType = m_ActionType
        ' Checked presets are joined in list order. Values 3 and 5 give "3,5,", which is trimmed
        ' to "3,5"; no checks give "".
        For Each itm As ListViewItem In LvOrders.Items
            If itm.Checked Then
                Dim pst As ClsDBPresets.DBPresetInfo = itm.Tag
                al &= pst.PresetValue & ","
            End If
        Next
        If al.Length > 0 Then
            al = Mid(al, 1, al.Length - 1)
        Else
            al = ""
        End If
        m_PlanAction.ActionOrder = al
        If m_IsNewAction Then
            G_Plans.PlanDates.Actions.AddAction(m_PlanAction)
        Else
            ' The original start time is passed alongside, because m_PlanAction already carries
            ' the new start.
            G_Plans.PlanDates.Actions.UpdateAction(m_PlanDateID, m_ActionType, m_ActionStartTime, m_PlanAction)
        End If

        ' Saves all actions, not just this one, before notifying the host.
        G_Plans.PlanDates.Actions.SavePlanActions()
        RaiseEvent PlanActionModifiedEvent(m_PlanDateID, m_PlanAction)
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        RaiseEvent CancelClickEvent()
    End Sub

    Private Sub CDtActStartTime_ValueChanged(sender As Object, e As EventArgs)
        ' Copies the new value into the box's Tag; this handler serves both time boxes.
        TryCast(sender, SysAppCtl.CtlDateTimeBox).Tag = TryCast(sender, SysAppCtl.CtlDateTimeBox).Value
    End Sub
    Public Sub SetLang()
        BtnOK.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("BtnOK").GetText()
        BtnCancel.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("BtnCancel").GetText()
        RdbPicture.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("RdbPicture").GetText()
        RdbVideo.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("RdbVideo").GetText()
        CDtActStartTime.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("CDtActStartTime").GetText()
        CDtActEndTime.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("CDtActEndTime").GetText()
        CDtActInterval.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("CDtActInterval").GetText()
        GrpOrders.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPlanActionInfo").GetUnit("GrpOrders").GetText()

    End Sub
    ''' <summary>
    ''' Must run before LoadPlanAction, which sets the checks on the preset items created here.
    ''' </summary>
    Public Sub Init()
        InitOrders()
    End Sub
    Private Sub InitOrders()
        LvOrders.Items.Clear()

        For Each itm In G_Presets.Presets
            ' Presets without an icon file under data\icons are left out of the list, so they
            ' cannot be selected or saved.
            Dim fpath As String = Application.StartupPath & _
                                  "\data\icons" & _
                                  "\preset_" & itm.PresetImage & ".png"
            If ExistsFile(fpath) Then
                Dim itmText = G_LangWK.GetUnit("commons").GetUnit("preset").GetUnit(CType(itm.PresetValue, String)).GetText()
                ' Reading the bytes first builds the image from memory, so the file is not held
                ' open. The item's image index is that of the image just appended.
                IlstOrders.Images.Add(itm.PresetName, Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(fpath))))
                LvOrders.Items.Add(itm.PresetName, itmText, IlstOrders.Images.Count - 1).Tag = itm
            End If
        Next
    End Sub
End Class
