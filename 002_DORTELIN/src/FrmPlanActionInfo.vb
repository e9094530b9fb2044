''' <summary>
''' Hosts the editing of a single plan action inside an embedded control. Init stores the plan date
''' ID, the action type and an optional existing action, and the Load handler passes them to the
''' control. When the control reports a change, the form keeps the result in PlanAction, re-raises
''' the event and closes with OK. Cancel closes it with Cancel.
''' </summary>
Public Class FrmPlanActionInfo
    Public Event PlanActionModifiedEvent(plandateid As Integer, planact As ClsPlanActions.PlanActionInfo)

    Private m_PlanDateID As Integer
    Private m_ActionType As Integer
    Private m_PlanAction As ClsPlanActions.PlanActionInfo
    ''' <summary>
    ''' Call this before showing the form, because the Load handler reads these fields; a Nothing
    ''' planact is passed to the control unchanged.
    ''' </summary>
    Public Sub Init(plandateid As Integer, acttype As Integer, Optional planact As ClsPlanActions.PlanActionInfo = Nothing)
        m_PlanDateID = plandateid
        m_ActionType = acttype
        m_PlanAction = planact
        CtlPlanActionInfo1.Init()
        SetLang()
    End Sub

    Public Sub LoadPlanAction()
        CtlPlanActionInfo1.LoadPlanAction(m_PlanDateID, m_ActionType, m_PlanAction)
    End Sub
    Private Sub CtlPlanActionInfo1_CancelClickEvent() Handles CtlPlanActionInfo1.CancelClickEvent
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub CtlPlanActionInfo1_PlanActionModifiedEvent(plandateid As Integer, planact As ClsPlanActions.PlanActionInfo) Handles CtlPlanActionInfo1.PlanActionModifiedEvent
        ' The result is saved before the form closes, so a caller using ShowDialog can read
        ' PlanAction once it returns OK.
        PlanAction = planact
        RaiseEvent PlanActionModifiedEvent(plandateid, planact)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Public Property PlanAction As ClsPlanActions.PlanActionInfo

    Private Sub FrmPlanActionInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadPlanAction()
    End Sub

    Public Sub SetLang()
        Me.Text = G_LangWK.GetUnit("forms").GetUnit("FrmPlanActionInfo").GetText()
        CtlPlanActionInfo1.SetLang()
    End Sub
End Class
