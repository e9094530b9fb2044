' Lets the user drive a camera's pan, tilt, zoom, focus and iris and manage its numbered presets,
' sending each command through ClsHCNetSDK with the host-set LoginID and Channel. The host should
' call SetLang before Init, because the preset-name prefix it loads is used when the preset grid
' is filled. Init resets state and, for a non-negative LoginID, starts a background worker that
' queries the device's preset capacity; the completion handler then rebuilds the grid on the UI
' thread. Mouse-down on a direction or lens control starts a continuous move, and the matching
' mouse-up resends the same command with the stop flag. Hovering a grid row moves a floating
' button panel beside it and stores the row index in the panel's Tag, which the set, clear and
' goto handlers turn into a 1-based preset number.
Imports SysAppCtl
Imports System.ComponentModel
Imports SysDBLib

Public Class CtlPTZ

#Region "【事前宣言】"

    ''' <summary>
    ''' Reported in PTZPresetEvent and PTZCustomPresetEvent to tell listeners which operation ran;
    ''' values count up from 0 in declared order.
    ''' </summary>
    Public Enum PresetActionEnum As Integer
        SET_PRESET = 0
        CLE_PRESET
        GOTO_PRESET
    End Enum

    ''' <summary>
    ''' Gates the three preset click handlers; Init clears it and the worker's completion handler
    ''' sets it.
    ''' </summary>
    Private m_SupportPreset As Boolean

#End Region

#Region "【Events】"

    '预置点操作结束时触发
    Public Event PTZPresetEvent(ByVal presetIndex As Integer, ByVal presetAction As PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)
    '自定义预置点事件, 仅为通知界面发生了哪个预置点被点到
    Public Event PTZCustomPresetEvent(ByVal presetIndex As Integer, ByVal presetAction As PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)
    Public Event PTZNotSupportEvent(ByVal presetIndex As Integer, ByVal presetAction As PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)
#End Region

#Region "Properties"

    ''' <summary>
    ''' Session handle passed to every SDK call here; Init only queries presets when it is zero or
    ''' greater.
    ''' </summary>
    Public Property LoginID() As Integer
    Public Property PlayHandle() As Integer
    Public Property Channel() As Integer
    ''' <summary>
    ''' Any value above zero puts the control in a mode where every PTZ and preset command is
    ''' refused with a message.
    ''' </summary>
    Public Property SelectedMonitorDelayTime() As Integer

#End Region
#Region "【API Property】"
    ''' <summary>
    ''' Declared WithEvents, so when InitPreset assigns a new worker the Handles clauses below
    ''' attach to the new instance automatically.
    ''' </summary>
    Private WithEvents m_InitPresetBW As BackgroundWorker
#End Region

#Region "【Private Const】"

    'PTZ动作
    Public Enum PTZCmdEnum As Integer
        UP = 0
        DOWN
        LEFT
        RIGHT
        AUTO
        ZoomIn
        ZoomOut

        FocusNear
        FocusFar

        IrisOpen
        IrisClose
    End Enum

#End Region

#Region "【Private Member】"

    ''' <summary>
    ''' Last command sent, kept so tmrPTZ can resend it.
    ''' </summary>
    Private m_PTZCmd As PTZCmdEnum
    ''' <summary>
    ''' Step counter kept between 1 and 7 by tmrPTZ; set back to 1 by Init and by every stop
    ''' command.
    ''' </summary>
    Private m_PTZSpeed As Integer = 1
    ''' <summary>
    ''' True while the pointer is over a grid row or the button panel; the hide timer checks it so
    ''' the panel stays visible when the pointer moves from the grid onto the panel.
    ''' </summary>
    Private m_IsShowPresetButton As Boolean
    ''' <summary>
    ''' Prefix for default row names, filled by SetLang; if the grid is filled before SetLang runs,
    ''' names are just the numbers.
    ''' </summary>
    Private m_StrPreset As String '预设值用语
#End Region

#Region "【Public API method】"

    ''' <summary>
    ''' 初始化控件
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Init()
        m_PTZSpeed = 1
        Me.m_SupportPreset = False
        Me.m_IsShowPresetButton = False
        ' A Top of -100 parks the button panel above the visible area, which is how this control
        ' hides it.
        PlPresetButton.Top = -100
        ' A negative LoginID means there is no session, so the grid is left untouched and no query
        ' starts.
        If LoginID >= 0 Then
            InitPreset()
        End If
    End Sub

#End Region

#Region "【Private API Method】"

#Region "【Preset】"

    ''' <summary>
    ''' Runs on the worker thread and queries device abilities for LoginID; the result is a two-slot
    ''' array holding a flag and the abilities object, unpacked in RunWorkerCompleted.
    ''' </summary>
    Private Sub m_InitPresetBW_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles m_InitPresetBW.DoWork
        Dim dateWK As ClsDeviceAbilities
        Dim objects(1) As Object
        dateWK = New ClsDeviceAbilities
        dateWK.Init(Me.LoginID)
        objects(0) = True
        objects(1) = dateWK
        e.Result = objects

    End Sub

    ''' <summary>
    ''' 初始化完成后的函数
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub m_InitPresetBW_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles m_InitPresetBW.RunWorkerCompleted
        Dim objects() As Object
        Dim dateWK As ClsDeviceAbilities
        Dim numMax As Integer
        Dim i As Integer
        Dim rowIndex As Integer
        ' If DoWork threw, reading e.Result rethrows that exception here on the UI thread.
        objects = CType(e.Result, Object())
        dateWK = CType(objects(1), ClsDeviceAbilities)
        numMax = dateWK.PTZAbility.Preset.PresetNumMax
        ' Clearing first keeps a repeated Init from appending a second set of rows.
        Me.CDgvPresets.Rows.Clear()
        ' With PresetNumMax 16 the loop adds rows 1 through 16, named prefix+1 through prefix+16.
        If CBool(objects(0)) AndAlso numMax > 0 Then
            Me.m_SupportPreset = True
            For i = 0 To numMax - 1
                rowIndex = Me.CDgvPresets.Rows.Add()
                With Me.CDgvPresets.Rows(rowIndex)
                    ' The serial number is rowIndex + 1, the same 1-based number the preset click
                    ' handlers derive from the row index in the panel's Tag.
                    .Cells(colPresetSerialNumber.Name).Value = CStr(rowIndex + 1)
                    .Cells(colPresetName.Name).Value = Me.m_StrPreset & CStr(rowIndex + 1)
                    .Cells(colPresetSet.Name).Value = "+"
                    .Cells(colPresetDelete.Name).Value = "-"
                End With
            Next i
        Else
            Me.m_SupportPreset = False
            ' When the device reports no preset capacity, a fixed list of 255 rows (indexes 0 to
            ' 254) is shown instead.
            For i = 0 To 254
                rowIndex = Me.CDgvPresets.Rows.Add()
                With Me.CDgvPresets.Rows(rowIndex)
                    .Cells(colPresetSerialNumber.Name).Value = CStr(rowIndex + 1)
                    .Cells(colPresetName.Name).Value = Me.m_StrPreset & CStr(rowIndex + 1)
                    .Cells(colPresetSet.Name).Value = "+"
                    .Cells(colPresetDelete.Name).Value = "-"
                End With
            Next
        End If
        Me.m_SupportPreset = True
    End Sub

    ''' <summary>
    ''' A fresh worker is created on each call, so a second Init never calls RunWorkerAsync on an
    ''' instance that may still be busy.
    ''' </summary>
    Private Sub InitPreset()
        '这里存在问题，因为判断是否支持预置点需要按照设备厂家的不同来区分，回放是没有预置点的			海康的DVR等小型设备获取预置点需要数分钟
        Me.m_InitPresetBW = New BackgroundWorker()
        m_InitPresetBW.RunWorkerAsync()
    End Sub

#End Region

#Region "【自定义预置点】"
    ''' <summary>
    ''' Fills the custom presets tab independently of Init, so the host calls it separately.
    ''' </summary>
    Public Sub InitCustomPresets()
        Me.CtlCustomPresets1.Init()
    End Sub

#End Region

    ''' <summary>
    ''' Each direction is wired to both a button and a picture; mouse-down starts the move and the
    ''' matching mouse-up handler stops it.
    ''' </summary>
    Private Sub btnDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDown.MouseDown, PicPTZBotton.MouseDown
        PTZControl(PTZCmdEnum.DOWN)
    End Sub
    Private Sub btnUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnUp.MouseDown, PicPTZTop.MouseDown
        PTZControl(PTZCmdEnum.UP)
    End Sub
    Private Sub btnLeft_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnLeft.MouseDown, PicPTZLeft.MouseDown
        PTZControl(PTZCmdEnum.LEFT)
    End Sub
    Private Sub btnRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRight.MouseDown, PicPTZRight.MouseDown
        PTZControl(PTZCmdEnum.RIGHT)
    End Sub

    ''' <summary>
    ''' Sends the same command with the stop flag so the device ends the continuous movement started
    ''' on mouse-down.
    ''' </summary>
    Private Sub btnDown_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnDown.MouseUp, PicPTZBotton.MouseUp
        PTZControl(PTZCmdEnum.DOWN, True)
    End Sub
    Private Sub btnUp_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnUp.MouseUp, PicPTZTop.MouseUp
        PTZControl(PTZCmdEnum.UP, True)
    End Sub
    Private Sub btnLeft_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnLeft.MouseUp, PicPTZLeft.MouseUp
        PTZControl(PTZCmdEnum.LEFT, True)
    End Sub
    Private Sub btnRight_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRight.MouseUp, PicPTZRight.MouseUp
        PTZControl(PTZCmdEnum.RIGHT, True)
    End Sub


    Private Sub btnZoomIn_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnZoomIn.MouseDown, PicPTZZoonIn.MouseDown
        PTZControl(PTZCmdEnum.ZoomIn)
    End Sub
    Private Sub btnZoomIn_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnZoomIn.MouseUp, PicPTZZoonIn.MouseUp
        PTZControl(PTZCmdEnum.ZoomIn, True)
    End Sub

    Private Sub btnZoomOut_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnZoomOut.MouseDown, PicPTZZoonOut.MouseDown
        PTZControl(PTZCmdEnum.ZoomOut)
    End Sub
    Private Sub btnZoomOut_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnZoomOut.MouseUp, PicPTZZoonOut.MouseUp
        PTZControl(PTZCmdEnum.ZoomOut, True)
    End Sub

    Private Sub btnFocusIn_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnFocusIn.MouseDown, PicPTZFocusNear.MouseDown
        PTZControl(PTZCmdEnum.FocusNear)
    End Sub
    Private Sub btnFocusIn_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnFocusIn.MouseUp, PicPTZFocusNear.MouseUp
        PTZControl(PTZCmdEnum.FocusNear, True)
    End Sub

    Private Sub btnFocusOut_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnFocusOut.MouseDown, PicPTZFocusFar.MouseDown
        PTZControl(PTZCmdEnum.FocusFar)
    End Sub
    Private Sub btnFocusOut_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnFocusOut.MouseUp, PicPTZFocusFar.MouseUp
        PTZControl(PTZCmdEnum.FocusFar, True)
    End Sub

    Private Sub btnApertureAdd_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnApertureAdd.MouseDown, PicPTZIrisOpen.MouseDown
        PTZControl(PTZCmdEnum.IrisOpen)
    End Sub
    Private Sub btnApertureAdd_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnApertureAdd.MouseUp, PicPTZIrisOpen.MouseUp
        PTZControl(PTZCmdEnum.IrisOpen, True)
    End Sub

    Private Sub btnApertureReduce_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnApertureReduce.MouseDown, PicPTZIrisClose.MouseDown
        PTZControl(PTZCmdEnum.IrisClose)
    End Sub
    Private Sub btnApertureReduce_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnApertureReduce.MouseUp, PicPTZIrisClose.MouseUp
        PTZControl(PTZCmdEnum.IrisClose, True)
    End Sub

    ''' <summary>
    ''' Returns the SDK call's result, or False without calling the SDK when
    ''' SelectedMonitorDelayTime blocks commands.
    ''' </summary>
    Public Function PTZControl(ByVal ptzCmd As PTZCmdEnum, Optional ByVal stopPTZ As Boolean = False) As Boolean

        Dim dwPTZCode As Integer

        '万能监视时
        If SelectedMonitorDelayTime > 0 Then
            ' The message appears only on release, so one press-and-release gives one message, not
            ' two.
            If stopPTZ = True Then
                SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("msgs").GetUnit("000").GetText, FrmMsgBox.SysMsgBoxStyle.SysMsgBoxIsAutoClose, G_MSG_TITLE)
                'PTZ是连续动作，停止时会发此命令
            End If
            Return False
        End If

        ' Maps each command to the numeric code passed to the SDK; AUTO has no case here, so it is
        ' sent with dwPTZCode still 0.
        Select Case ptzCmd

            Case PTZCmdEnum.UP
                dwPTZCode = 21

            Case PTZCmdEnum.DOWN
                dwPTZCode = 22

            Case PTZCmdEnum.LEFT
                dwPTZCode = 23

            Case PTZCmdEnum.RIGHT
                dwPTZCode = 24

            Case PTZCmdEnum.ZoomIn
                dwPTZCode = 11

            Case PTZCmdEnum.ZoomOut
                dwPTZCode = 12

            Case PTZCmdEnum.FocusNear
                dwPTZCode = 13

            Case PTZCmdEnum.FocusFar
                dwPTZCode = 14

            Case PTZCmdEnum.IrisOpen
                dwPTZCode = 15

            Case PTZCmdEnum.IrisClose
                dwPTZCode = 16

        End Select

        ' Remembered so tmrPTZ_Tick can repeat the same command.
        m_PTZCmd = ptzCmd
        If stopPTZ Then
            m_PTZSpeed = 1
        End If
        ' The stop argument is 1 on release and 0 on press; the speed comes from the TbPTZSpeed
        ' slider's current value.
        Return ClsHCNetSDK.NET_DVR_PTZControlWithSpeed_Other(LoginID, Channel, dwPTZCode, IIf(stopPTZ, 1, 0), Me.TbPTZSpeed.Value)

    End Function

    ''' <summary>
    ''' Starting from 1, six ticks each raise m_PTZSpeed by one and resend m_PTZCmd, ending at 7;
    ''' the seventh tick finds 7 and disables the timer.
    ''' </summary>
    Private Sub tmrPTZ_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrPTZ.Tick

        If m_PTZSpeed < 7 Then
            m_PTZSpeed += 1
            PTZControl(m_PTZCmd)
        Else
            tmrPTZ.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Entering the panel or any of its pictures keeps the panel shown.
    ''' </summary>
    Private Sub PlPresetButton_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlPresetButton.MouseEnter, PicGotoPresetSet.MouseEnter, PicClearPresetSet.MouseEnter, PicSetPresetSet.MouseEnter
        m_IsShowPresetButton = True
    End Sub

    ''' <summary>
    ''' Hiding is left to the timer, so moving from the panel onto one of its pictures (a leave
    ''' followed by an enter) resets the flag before the tick checks it.
    ''' </summary>
    Private Sub PlPresetButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlPresetButton.MouseLeave, PicGotoPresetSet.MouseLeave, PicClearPresetSet.MouseLeave, PicSetPresetSet.MouseLeave
        m_IsShowPresetButton = False
        TmrIsShowPresetButton.Enabled = True
    End Sub

    Private Sub CDgvPresets_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles CDgvPresets.CellMouseEnter
        ' Header cells report RowIndex -1, so only data rows show the panel.
        If e.RowIndex >= 0 Then
            Me.m_IsShowPresetButton = True
            ' The Tag holds the hovered row index; the preset click handlers read it to decide
            ' which preset to act on.
            Me.PlPresetButton.Tag = e.RowIndex
            ' Right-aligns the panel inside the grid, leaving room for the vertical scrollbar plus
            ' a 3-pixel margin.
            Me.PlPresetButton.Left = Me.CDgvPresets.Width - Me.PlPresetButton.Width - SystemInformation.VerticalScrollBarWidth - 3
            ' Lines the panel up with the hovered cell's top edge, 3 pixels lower.
            Me.PlPresetButton.Top = Me.CDgvPresets.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False).Y + 3
            Me.PlPresetButton.BringToFront()
        Else
            Me.m_IsShowPresetButton = False
            ' A Tag of -1 fails the >= 0 test in the click handlers, so clicks then do nothing.
            Me.PlPresetButton.Tag = -1
            Me.PlPresetButton.Top = -100
        End If
    End Sub
    Private Sub CDgvPresets_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles CDgvPresets.CellMouseLeave
        Me.m_IsShowPresetButton = False
        Me.TmrIsShowPresetButton.Enabled = True
    End Sub
    ''' <summary>
    ''' Hides the panel only if the flag is still False when the timer fires; if the pointer came
    ''' back, the timer keeps running and checks again next tick.
    ''' </summary>
    Private Sub TmrIsShowPresetButton_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TmrIsShowPresetButton.Tick
        If Me.m_IsShowPresetButton = False Then
            Me.TmrIsShowPresetButton.Enabled = False
            Me.PlPresetButton.Top = -100
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order: preset support, then the blocking mode, then a valid row index in the
    ''' Tag.
    ''' </summary>
    Private Sub PicGotoPresetSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicGotoPresetSet.Click
        If Not m_SupportPreset Then
            MsgBox(G_LangWK.GetUnit("msgs").GetUnit("00026").GetText, MsgBoxStyle.Information, G_MSG_TITLE)
            Exit Sub
        End If

        '万能监视时
        If SelectedMonitorDelayTime > 0 Then
            SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("msgs").GetUnit("000").GetText, FrmMsgBox.SysMsgBoxStyle.SysMsgBoxIsAutoClose, G_MSG_TITLE)
            Exit Sub
        End If
        If IsNumeric(Me.PlPresetButton.Tag) AndAlso CInt(Me.PlPresetButton.Tag) >= 0 Then
            ' The preset number is row index + 1, so row 4 sends preset 5; command code 39 is the
            ' one this control pairs with GOTO_PRESET.
            If Not (ClsHCNetSDK.NET_DVR_PTZPreset_Other(Me.LoginID, Me.Channel, 39, Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)))) Then
                ' On failure the listener gets the SDK's last error text; on success an empty
                ' message.
                RaiseEvent PTZPresetEvent(Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)), PresetActionEnum.GOTO_PRESET, False, ClsHCNetSDK.NET_DVR_GetLastErrorMsg)
            Else
                RaiseEvent PTZPresetEvent(Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)), PresetActionEnum.GOTO_PRESET, True, String.Empty)
            End If
        End If

    End Sub
    Private Sub PicSetPresetSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicSetPresetSet.Click
        If Not m_SupportPreset Then
            MsgBox(G_LangWK.GetUnit("msgs").GetUnit("00026").GetText, MsgBoxStyle.Information, G_MSG_TITLE)
            Exit Sub
        End If
        '万能监视时
        If SelectedMonitorDelayTime > 0 Then
            SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("msgs").GetUnit("000").GetText, FrmMsgBox.SysMsgBoxStyle.SysMsgBoxIsAutoClose, G_MSG_TITLE)
            Exit Sub
        End If
        ' AndAlso short-circuits, so the Yes/No prompt, with #x# replaced by the preset number,
        ' appears only for a valid row.
        If IsNumeric(Me.PlPresetButton.Tag) AndAlso CInt(Me.PlPresetButton.Tag) >= 0 AndAlso MsgBox(Replace(G_LangWK.GetUnit("msgs").GetUnit("00027").GetText, "#x#", CInt(Me.PlPresetButton.Tag) + 1), MsgBoxStyle.YesNo, G_MSG_TITLE) = MsgBoxResult.Yes Then
            ' Command code 8 is the one paired here with SET_PRESET; the preset number is again
            ' row index + 1.
            If Not (ClsHCNetSDK.NET_DVR_PTZPreset_Other(Me.LoginID, Me.Channel, 8, Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)))) Then
                RaiseEvent PTZPresetEvent(Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)), PresetActionEnum.SET_PRESET, False, ClsHCNetSDK.NET_DVR_GetLastErrorMsg)
            Else
                RaiseEvent PTZPresetEvent(Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)), PresetActionEnum.SET_PRESET, True, String.Empty)
            End If
        End If

    End Sub

    Private Sub PicClearPresetSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PicClearPresetSet.Click
        If Not m_SupportPreset Then
            MsgBox(G_LangWK.GetUnit("msgs").GetUnit("00026").GetText, MsgBoxStyle.Information, G_MSG_TITLE)
            Exit Sub
        End If
        '万能监视时
        If SelectedMonitorDelayTime > 0 Then
            SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("msgs").GetUnit("000").GetText, FrmMsgBox.SysMsgBoxStyle.SysMsgBoxIsAutoClose, G_MSG_TITLE)
            Exit Sub
        End If
        If IsNumeric(Me.PlPresetButton.Tag) AndAlso CInt(Me.PlPresetButton.Tag) >= 0 AndAlso MsgBox(Replace(G_LangWK.GetUnit("msgs").GetUnit("00028").GetText, "#x#", CInt(Me.PlPresetButton.Tag) + 1), MsgBoxStyle.YesNo, G_MSG_TITLE) = MsgBoxResult.Yes Then
            ' Command code 9 is the one paired here with CLE_PRESET.
            If Not (ClsHCNetSDK.NET_DVR_PTZPreset_Other(Me.LoginID, Me.Channel, 9, Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)))) Then
                RaiseEvent PTZPresetEvent(Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)), PresetActionEnum.CLE_PRESET, False, ClsHCNetSDK.NET_DVR_GetLastErrorMsg)
            Else
                RaiseEvent PTZPresetEvent(Convert.ToUInt32(Decimal.Truncate(CInt(Me.PlPresetButton.Tag) + 1)), PresetActionEnum.CLE_PRESET, True, String.Empty)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Unlike the grid handlers, this skips the m_SupportPreset check, sends the stored PresetValue
    ''' directly with code 39, and reports through PTZCustomPresetEvent.
    ''' </summary>
    Private Sub CtlCustomPresets1_PresetClickEvent(ByVal preset As ClsDBPresets.DBPresetInfo) Handles CtlCustomPresets1.PresetClickEvent
        Dim result As Boolean

        If SelectedMonitorDelayTime > 0 Then
            SysMsgBox(G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("msgs").GetUnit("000").GetText, FrmMsgBox.SysMsgBoxStyle.SysMsgBoxIsAutoClose, G_MSG_TITLE)
            Exit Sub
        End If
        result = ClsHCNetSDK.NET_DVR_PTZPreset_Other(Me.LoginID, Me.Channel, 39, Convert.ToUInt32(Decimal.Truncate(preset.PresetValue)))
        If Not result Then
            RaiseEvent PTZCustomPresetEvent(Convert.ToUInt32(Decimal.Truncate(preset.PresetValue)), PresetActionEnum.GOTO_PRESET, False, ClsHCNetSDK.NET_DVR_GetLastErrorMsg)
        Else
            RaiseEvent PTZCustomPresetEvent(Convert.ToUInt32(Decimal.Truncate(preset.PresetValue)), PresetActionEnum.GOTO_PRESET, True, String.Empty)
        End If
    End Sub
#End Region

#Region "【public method】"
    ''' <summary>
    ''' Loads all display texts and the preset-name prefix from G_LangWK, then forwards to the
    ''' custom presets control; run it before Init so grid rows get the prefix.
    ''' </summary>
    Public Sub SetLang()
        m_StrPreset = G_LangWK.GetUnit("commons").GetUnit("preset").GetText  '预设值用语
        Me.TpPreset.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("TabPreset").GetUnit("TpPreset").GetText
        Me.TpPresetPlus.Text = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("TabPreset").GetUnit("TpPresetPlus").GetText
        Me.PicPTZZoonIn.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("PicPTZZoonIn").GetText
        Me.PicPTZZoonOut.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("PicPTZZoonOut").GetText
        Me.PicPTZFocusNear.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("PicPTZFocusNear").GetText
        Me.PicPTZFocusFar.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("PicPTZFocusFar").GetText
        Me.PicPTZIrisOpen.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("PicPTZIrisOpen").GetText
        Me.PicPTZIrisClose.ToolTip = G_LangWK.GetUnit("controls").GetUnit("CtlPTZ").GetUnit("PicPTZIrisClose").GetText
        Me.CtlCustomPresets1.SetLang()
    End Sub
#End Region

#Region "【Private Method】"

    Private Sub CtlPTZ_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Starts with the button panel parked out of view.
        PlPresetButton.Top = -100

        ' The TpBackup tab is removed at load when present, so it never shows to the user.
        If Me.TabPreset.TabPages.Contains(TpBackup) Then
            Me.TabPreset.TabPages.Remove(TpBackup)
        End If
        ' Reparenting onto PicUnderlay makes the positions below relative to the underlay image.
        Me.PicPTZTop.Parent = Me.PicUnderlay
        Me.PicPTZBotton.Parent = Me.PicUnderlay
        Me.PicPTZLeft.Parent = Me.PicUnderlay
        Me.PicPTZRight.Parent = Me.PicUnderlay
        Me.PicPTZReset.Parent = Me.PicUnderlay

        ' Centers horizontally: an underlay 100 wide and an arrow 20 wide give x = 40.
        Me.PicPTZTop.Location = New Point(CInt((Me.PicUnderlay.Width - Me.PicPTZTop.Width) / 2), 0)
        Me.PicPTZBotton.Location = New Point(CInt((Me.PicUnderlay.Width - Me.PicPTZBotton.Width) / 2), Me.PicUnderlay.Height - Me.PicPTZBotton.Height)
        Me.PicPTZLeft.Location = New Point(0, CInt((Me.PicUnderlay.Height - Me.PicPTZLeft.Height) / 2))
        Me.PicPTZRight.Location = New Point(Me.PicUnderlay.Width - Me.PicPTZRight.Width, CInt((Me.PicUnderlay.Height - Me.PicPTZRight.Height) / 2))
        ' The reset picture is centered on both axes, with the four arrows placed at the
        ' underlay's edges around it.
        Me.PicPTZReset.Location = New Point(CInt((Me.PicUnderlay.Width - Me.PicPTZReset.Width) / 2), CInt((Me.PicUnderlay.Height - Me.PicPTZReset.Height) / 2))
    End Sub

#End Region

End Class
