''' <summary>
''' The program's modal message box (ModSys.SysMsgBox). Styles and results carry the values of VB's
''' MsgBoxStyle and MsgBoxResult, so callers may pass and compare either.
''' </summary>
Public Class FrmMsgBox
    <Flags>
    Public Enum SysMsgBoxStyle
        OK = 0
        vbOKOnly = 0
        YesNo = 4
        vbYesNo = 4
        MsgBoxStyleExclamation = 48
        vbInformation = 64
        ''' <summary>
        ''' A notice that closes itself after a moment, as if OK had been pressed.
        ''' </summary>
        SysMsgBoxIsAutoClose = &H1000000
    End Enum
    Public Enum SysMsgBoxResult
        OK = 1
        Cancel = 2
        Yes = 6
        vbYes = 6
        No = 7
        vbNo = 7
    End Enum

    ''' <summary>
    ''' The button that closed the last box. Shared, so that under Imports SysAppCtl.FrmMsgBox the
    ''' name MsgBoxResult.Yes still binds without an instance (the result's enum member).
    ''' </summary>
    Public Shared Property MsgBoxResult As SysMsgBoxResult
    Private m_Buttons As SysMsgBoxStyle

    Private ReadOnly Property IsYesNo() As Boolean
        Get
            Return (m_Buttons And &HF) = SysMsgBoxStyle.YesNo
        End Get
    End Property

    ''' <summary>
    ''' Lays the box out for the prompt. Closing the window without a button answers OK, or No when
    ''' the box asks Yes/No.
    ''' </summary>
    Public Sub Init(ByVal prompt As String, ByVal buttons As SysMsgBoxStyle, ByVal title As String)
        m_Buttons = buttons
        Me.Text = title
        LblPrompt.Text = prompt
        Select Case buttons And &H70
            Case SysMsgBoxStyle.MsgBoxStyleExclamation
                PicIcon.Image = SystemIcons.Exclamation.ToBitmap()
            Case SysMsgBoxStyle.vbInformation
                PicIcon.Image = SystemIcons.Information.ToBitmap()
        End Select
        PicIcon.Visible = PicIcon.Image IsNot Nothing
        If Not PicIcon.Visible Then LblPrompt.Left = PicIcon.Left

        ' The prompt wraps at 400 pixels; the box grows to hold it and the buttons.
        Dim sz As Size = TextRenderer.MeasureText(prompt, LblPrompt.Font, New Size(400, 0), TextFormatFlags.WordBreak)
        LblPrompt.Size = New Size(Math.Max(sz.Width, 160), Math.Max(sz.Height, PicIcon.Height))
        BtnCancel.Visible = IsYesNo
        If IsYesNo Then
            BtnOK.Text = "Yes"
            BtnCancel.Text = "No"
            Me.CancelButton = BtnCancel
            MsgBoxResult = SysMsgBoxResult.No
        Else
            BtnOK.Text = "OK"
            Me.CancelButton = BtnOK
            MsgBoxResult = SysMsgBoxResult.OK
        End If
        Me.ClientSize = New Size(LblPrompt.Right + 12, LblPrompt.Bottom + 16 + BtnOK.Height + 12)
        BtnCancel.Top = LblPrompt.Bottom + 16
        BtnOK.Top = BtnCancel.Top
        BtnCancel.Left = Me.ClientSize.Width - 12 - BtnCancel.Width
        BtnOK.Left = If(IsYesNo, BtnCancel.Left - 6 - BtnOK.Width, BtnCancel.Left)
    End Sub

    ''' <summary>
    ''' Button texts from commons/confirm and commons/cancel. Nothing (before the languages are
    ''' loaded) keeps the English texts.
    ''' </summary>
    Public Sub SetLang(ByVal langWK As SysLang.ClsLangWorker)
        If langWK Is Nothing Then Return
        BtnOK.Text = langWK.GetUnit("commons").GetUnit("confirm").GetText()
        BtnCancel.Text = langWK.GetUnit("commons").GetUnit("cancel").GetText()
    End Sub

    Private Sub FrmMsgBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' The moment is counted from when the notice appears.
        If (m_Buttons And SysMsgBoxStyle.SysMsgBoxIsAutoClose) <> 0 Then TmrAutoClose.Start()
    End Sub

    Private Sub TmrAutoClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TmrAutoClose.Tick
        TmrAutoClose.Stop()
        MsgBoxResult = SysMsgBoxResult.OK
        Me.Close()
    End Sub

    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        TmrAutoClose.Stop()
        MsgBoxResult = If(IsYesNo, SysMsgBoxResult.Yes, SysMsgBoxResult.OK)
        Me.Close()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        MsgBoxResult = SysMsgBoxResult.No
        Me.Close()
    End Sub
End Class
