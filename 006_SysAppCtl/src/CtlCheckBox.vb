' Builds a captioned control that pairs a check box with either a text box or a combo box, plus a
' read-only label that mirrors the text. SetSize lays out, in one row, the left caption, the check
' box, the editor and the right caption, using CheckAlign and DisplayStyle, and reruns on layout,
' resize, size and font changes. Txt and Lbl copy text to each other, and choosing a combo item
' pushes its text into Txt. IsReadOnly swaps the editors for the label.
Imports System.ComponentModel
Imports System.Drawing

Public Class CtlCheckBox
    Inherits CtlBaseWithCaption
    Public Enum DisplayStyleEnum
        TextBox
        ComboBox
    End Enum
    Public Enum CheckAlignEnum
        Left
        Right
    End Enum


    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Lbl.Text = ""
        ' Lays out the child controls once Lbl is cleared, so the control is sized before any
        ' property is set.
        SetSize()
    End Sub

    Private m_IsReadOnly As Boolean

    ''' <summary> 是否只读 </summary>
    Public Property IsReadOnly As Boolean
        Get
            ' The read-only setting is kept in its own flag, independent of control visibility.
            Return m_IsReadOnly
        End Get
        Set(ByVal value As Boolean)
            ' Read-only shows only the label; clearing it makes both editors visible, and SetSize
            ' hides whichever one DisplayStyle does not use when it next runs.
            m_IsReadOnly = value
            Lbl.Visible = value
            Txt.Visible = Not value
            CCbo.Visible = Not value
        End Set
    End Property
    Public Property Checked As Boolean
        Get
            Return Chk.Checked
        End Get
        Set(ByVal value As Boolean)
            Chk.Checked = value
        End Set
    End Property

    Private m_DisplayStyle As DisplayStyleEnum

    Public Property DisplayStyle() As DisplayStyleEnum
        Get
            Return m_DisplayStyle
        End Get
        Set(ByVal value As DisplayStyleEnum)
            m_DisplayStyle = value
            SetSize()
        End Set
    End Property

    Private _CheckAlign As CheckAlignEnum

    ''' <summary>
    ''' Only the field changes here; the new order applies the next time SetSize runs.
    ''' </summary>
    Public Property CheckAlign() As CheckAlignEnum
        Get
            Return _CheckAlign
        End Get
        Set(ByVal value As CheckAlignEnum)
            _CheckAlign = value
        End Set
    End Property

    <Browsable(True), Description("Text."), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
    Public Overrides Property Text() As String
        Get
            Return Txt.Text
        End Get
        Set(ByVal value As String)
            Txt.Text = value
        End Set
    End Property
    ''' <summary>
    ''' Works on the combo's selected value, separately from Text, which reads the text box.
    ''' </summary>
    Public Property Value As String
        Get
            Return CCbo.SelectedValue
        End Get
        Set(ByVal value As String)
            CCbo.SelectedValue = value
        End Set
    End Property

    Public Sub ComboBoxFillData(dt As DataTable, textColName As String, valueColName As String)
        CCbo.FillData(dt, textColName, valueColName)
    End Sub

    Private Sub SetSize()
        LblCaptionL.Left = 0
        LblCaptionL.Top = 0
        LblCaptionR.Top = 0
        Chk.Top = 0
        ' Left puts caption, check box, then editor; Right puts caption, editor, then check box.
        Select Case CheckAlign
            Case CheckAlignEnum.Left
                Chk.Left = LblCaptionL.Width
                Txt.Left = Chk.Left + Chk.Width
            Case CheckAlignEnum.Right
                Txt.Left = LblCaptionL.Width
                Chk.Left = Txt.Left + Txt.Width
        End Select
        Txt.Top = 0
        ' The editor takes the width left after the captions and check box, e.g. width 300, left
        ' caption 80, right caption 20, check 15 gives 185.
        Txt.Width = Me.Width - LblCaptionL.Width - LblCaptionR.Width - Chk.Width
        Select Case CheckAlign
            Case CheckAlignEnum.Left
                LblCaptionR.Left = Txt.Left + Txt.Width
            Case CheckAlignEnum.Right
                LblCaptionR.Left = Chk.Left + Chk.Width
        End Select
        CCbo.Location = Txt.Location
        CCbo.Width = Txt.Width
        ' The control's height follows the editor in use, and that editor is shown only when not
        ' read-only.
        If m_DisplayStyle = DisplayStyleEnum.ComboBox Then
            Me.Height = CCbo.Height
            If Not IsReadOnly Then CCbo.Visible = True
            Txt.Visible = False
        Else
            Me.Height = Txt.Height
            If Not IsReadOnly Then Txt.Visible = True
            CCbo.Visible = False
        End If
        ' Centres the check box vertically, e.g. height 21 and check height 13 give top 4.
        Chk.Top = CInt((Me.Height - Chk.Height) / 2)
        LblCaptionL.Height = Me.Height
        LblCaptionR.Height = LblCaptionL.Height
        LblCaptionL.TextAlign = ContentAlignment.MiddleRight
        LblCaptionR.TextAlign = ContentAlignment.MiddleLeft
    End Sub
    Private Sub CtlTextBox_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        SetSize()
    End Sub
    Private Sub CtlTextBox_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        SetSize()
    End Sub
    Private Sub CtlTextBox_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        SetSize()
    End Sub

    Private Sub CtlTextBox_FontChanged(sender As Object, e As EventArgs) Handles Me.FontChanged
        SetSize()
    End Sub

    Private Sub TxtCheckBox_VisibleChanged(sender As Object, e As EventArgs) Handles Txt.VisibleChanged
        ' The read-only label follows the read-only setting.
        Lbl.Visible = m_IsReadOnly
    End Sub
    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles Txt.TextChanged
        ' The handler is detached while copying so Lbl_TextChanged does not write back into Txt
        ' and loop.
        RemoveHandler Lbl.TextChanged, AddressOf Lbl_TextChanged
        Lbl.Text = Txt.Text
        AddHandler Lbl.TextChanged, AddressOf Lbl_TextChanged
    End Sub
    Private Sub Lbl_TextChanged(sender As Object, e As EventArgs) Handles Lbl.TextChanged
        ' Same guard in the other direction, so each change is copied once.
        RemoveHandler Txt.TextChanged, AddressOf Txt_TextChanged
        Txt.Text = Lbl.Text
        AddHandler Txt.TextChanged, AddressOf Txt_TextChanged
    End Sub

    Private Sub CCbo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CCbo.SelectedIndexChanged
        ' Setting Txt here also updates Lbl through Txt_TextChanged.
        Txt.Text = CCbo.SelectedItem.Text
    End Sub
End Class
