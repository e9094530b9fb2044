' Provides a composite spin box: an integer is shown in a text box (or in a read-only label) with
' up and down arrow labels beside it, between left and right captions. The Value property is the
' single place that clamps to Minimum/Maximum and syncs the text box, the label and the text box
' Tag, which holds the last accepted number. Typing goes through CTxtValue_TextChanged into Value.
' Arrow presses step Value once and then start Timer1 for accelerating auto-repeat. Text
' comparison mode makes the Select Case on control names case-insensitive.
Option Compare Text
Public Class CtlScrollTextBox
    Inherits CtlBaseWithCaption
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        SetSize()
    End Sub
    ''' <summary>
    ''' Raised only by arrow presses and timer ticks, even when the value is already at a limit and
    ''' did not move; typing and setting Value in code do not raise it.
    ''' </summary>
    Public Event ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
#Region "属性"
#Region " IsReadOnly "
    Public Shadows Property IsReadOnly() As Boolean
        Get
            Return CTxtValue.IsReadOnly
        End Get
        Set(ByVal Value As Boolean)
            CTxtValue.IsReadOnly = Value
            ' A read-only box also disables the arrow panel, so the value cannot be stepped
            ' either.
            PlVScrollBar.Enabled = Not Value
        End Set
    End Property
#End Region
    Public Shadows Property AllowInput() As Boolean
        Get
            Return Me.CTxtValue.Visible
        End Get
        Set(ByVal Value As Boolean)
            CTxtValue.Visible = Value
            ' The text box and the label share one position (see SetSize), so exactly one of them
            ' is visible.
            LblValue.Visible = Not Value
        End Set
    End Property
    Dim m_Value As Integer
    Public Shadows Property Value() As Integer
        Get
            Return m_Value
        End Get
        Set(ByVal Value As Integer)
            ' TextChanged is detached while the text is rewritten, because its handler assigns
            ' Value again and would re-enter this setter.
            RemoveHandler CTxtValue.TextChanged, AddressOf CTxtValue_TextChanged
            ' Clamps first, e.g. Minimum 0, Maximum 10, assigning 15 stores 10.
            If Value > Maximum Then
                Value = Maximum
            ElseIf Value < Minimum Then
                Value = Minimum
            End If
            ' Also rewrites the text when it no longer shows the value. Typing "abc" reverts to
            ' the Tag number and puts it back in the box. With m_Value 3, typing "3.4" leaves
            ' "3.4" shown because it rounds to 3.
            If Me.m_Value <> Value OrElse Not IsNumeric(CTxtValue.Text) OrElse Math.Round(CDbl(CTxtValue.Text)) <> Value Then
                m_Value = Value
                CTxtValue.Text = Value
                CTxtValue.SelectionStart = Me.CTxtValue.Text.Length
                ' Tag keeps the last accepted number so invalid typing can fall back to it.
                CTxtValue.Tag = Value
                LblValue.Text = CTxtValue.Text
            End If
            AddHandler CTxtValue.TextChanged, AddressOf CTxtValue_TextChanged
        End Set
    End Property
    Dim m_Maximum As Integer
    Public Shadows Property Maximum() As Integer
        Get
            Return m_Maximum
        End Get
        Set(ByVal Value As Integer)
            m_Maximum = Value
            ' Lowering the limit pulls the current value down with it. Minimum below does the same
            ' upward.
            If Me.Value > Maximum Then Me.Value = Maximum
        End Set
    End Property
    Dim m_Minimum As Integer
    Public Shadows Property Minimum() As Integer
        Get
            Return m_Minimum
        End Get
        Set(ByVal Value As Integer)
            m_Minimum = Value
            If Me.Value < Minimum Then Me.Value = Minimum
        End Set
    End Property
    Public Shadows Property VScrollBarWidth() As Integer
        Get
            Return PlVScrollBar.Width
        End Get
        Set(ByVal Value As Integer)
            PlVScrollBar.Width = Value
            SetSize()
        End Set
    End Property
    Public Shadows Property TextAlign() As HorizontalAlignment
        Get
            Return CTxtValue.TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            CTxtValue.TextAlign = Value
        End Set
    End Property
#End Region
#Region "事件"
#Region "CtlScrollTextBox_"
    ''' <summary>
    ''' Lays out left to right: left caption, text box (with the label on top of it), arrow panel,
    ''' right caption. For example, a width of 200 with captions of 40 and 30 and a scroll width of
    ''' 16 gives a text box of 114, the panel at 154 and the right caption at 170. The control
    ''' height follows the text box height, which depends on the font.
    ''' </summary>
    Private Sub SetSize()
        Me.Height = CTxtValue.Height
        LblCaptionL.Left = 0
        LblCaptionL.Top = 0
        LblCaptionR.Top = 0

        CTxtValue.Left = LblCaptionL.Width
        CTxtValue.Top = 0
        CTxtValue.Width = Me.Width - LblCaptionL.Width - LblCaptionR.Width - PlVScrollBar.Width
        Me.LblValue.Location = Me.CTxtValue.Location
        Me.LblValue.Size = Me.CTxtValue.Size

        PlVScrollBar.Left = CTxtValue.Left + CTxtValue.Width
        PlVScrollBar.Top = 0
        LblCaptionR.Left = PlVScrollBar.Left + PlVScrollBar.Width
        PlVScrollBar.Height = CTxtValue.Height

        LblCaptionL.Height = CTxtValue.Height
        LblCaptionR.Height = CTxtValue.Height
        LblCaptionL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        LblCaptionR.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    End Sub
    Private Sub CtlScrollTextBox_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        SetSize()
    End Sub
    Private Sub CtlScrollTextBox_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Resize
        SetSize()
    End Sub
    Private Sub CtlScrollTextBox_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.SizeChanged
        SetSize()
    End Sub
    Private Sub CtlScrollTextBox_FontChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FontChanged
        SetSize()
    End Sub
#End Region
#Region "LblVScrollBarUp_"
    Private Sub LblVScrollBarUp_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles LblVScrollBarUp.MouseEnter, _
        LblVScrollBarDown.MouseEnter
        ' Hover colors are read from the BackColor of the LblColor_ labels rather than from fixed
        ' values.
        TryCast(sender, Label).ForeColor = LblColor_ControlDarkDark.BackColor
    End Sub
    Private Sub LblVScrollBarUp_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles LblVScrollBarUp.MouseLeave, _
        LblVScrollBarDown.MouseLeave
        TryCast(sender, Label).ForeColor = LblColor_ControlDark.BackColor
    End Sub
    ''' <summary>
    ''' Steps once immediately, then remembers the pressed arrow in Timer1.Tag and starts repeating
    ''' after 500 ms until MouseUp stops the timer.
    ''' </summary>
    Private Sub LblVScrollBarUp_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LblVScrollBarUp.MouseDown, _
        LblVScrollBarDown.MouseDown
        TryCast(sender, Label).BackColor = LblColor_ControlDark.BackColor
        Dim lblSender As Label = TryCast(sender, Label)
        RemoveHandler CTxtValue.TextChanged, AddressOf CTxtValue_TextChanged
        Select Case lblSender.Name
            Case LblVScrollBarUp.Name
                If Me.Value < Maximum Then
                    Value = Value + 1
                    CTxtValue.Text = Value
                    LblValue.Text = CTxtValue.Text
                End If
            Case LblVScrollBarDown.Name
                If Me.Value > Minimum Then
                    Value = Value - 1
                    CTxtValue.Text = Value
                    LblValue.Text = CTxtValue.Text
                End If
        End Select
        AddHandler CTxtValue.TextChanged, AddressOf CTxtValue_TextChanged
        Timer1.Tag = sender
        Timer1.Interval = 500
        Timer1.Start()
        RaiseEvent ValueChanged(sender, e)
    End Sub
    Private Sub LblVScrollBarUp_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles LblVScrollBarUp.MouseUp, _
        LblVScrollBarDown.MouseUp
        TryCast(sender, Label).BackColor = Me.BackColor
        Timer1.Stop()
    End Sub
#End Region
#Region "Timer1_"
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' Timer1.Tag is the arrow label stored by MouseDown. The step logic mirrors the MouseDown
        ' handler.
        Dim lblSender As Label = TryCast(Timer1.Tag, Label)
        RemoveHandler CTxtValue.TextChanged, AddressOf CTxtValue_TextChanged
        Select Case lblSender.Name
            Case LblVScrollBarUp.Name
                If Me.Value < Maximum Then
                    Value = Value + 1
                    CTxtValue.Text = Value
                    LblValue.Text = CTxtValue.Text
                End If
            Case LblVScrollBarDown.Name
                If Me.Value > Minimum Then
                    Value = Value - 1
                    CTxtValue.Text = Value
                    LblValue.Text = CTxtValue.Text
                End If
        End Select
        AddHandler CTxtValue.TextChanged, AddressOf CTxtValue_TextChanged
        ' Shortens the interval each tick to accelerate repeating: 500, 300, 100, 50, 40, 30, 20,
        ' then it stays at 10, because no subtraction leaves a value above zero.
        If Timer1.Interval - 200 > 0 Then
            Timer1.Interval = Timer1.Interval - 200
        ElseIf Timer1.Interval - 100 > 0 Then
            Timer1.Interval = Timer1.Interval - 100
        ElseIf Timer1.Interval - 50 > 0 Then
            Timer1.Interval = Timer1.Interval - 50
        ElseIf Timer1.Interval - 10 > 0 Then
            Timer1.Interval = Timer1.Interval - 10
        End If

        RaiseEvent ValueChanged(sender, e)
    End Sub
#End Region
#Region "CTxtValue_"
    Private Sub CTxtValue_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CTxtValue.TextChanged
        ' Only text that parses and fits in Integer is accepted. CInt rounds fractional input.
        ' Anything else restores the Tag value through the Value setter.
        If IsNumeric(CTxtValue.Text) AndAlso CDbl(CTxtValue.Text) >= Integer.MinValue AndAlso CDbl(CTxtValue.Text) <= Integer.MaxValue Then
            Value = CInt(CTxtValue.Text)
        Else
            If CTxtValue.Tag IsNot Nothing AndAlso IsNumeric(CTxtValue.Tag) Then
                Value = CInt(CTxtValue.Tag)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Child controls cover the whole surface, so their enter and leave events are forwarded as the
    ''' control's own MouseEnter/MouseLeave.
    ''' </summary>
    Private Sub CTxtValue_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles CTxtValue.MouseEnter, _
           LblVScrollBarUp.MouseEnter, LblVScrollBarDown.MouseEnter, _
           PlVScrollBar.MouseEnter, LblColor_ControlDark.MouseEnter, LblColor_ControlDarkDark.MouseEnter, _
           LblValue.MouseEnter
        OnMouseEnter(e)
    End Sub
    Private Sub CTxtValue_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles CTxtValue.MouseLeave, _
        LblVScrollBarUp.MouseLeave, LblVScrollBarDown.MouseLeave, _
        PlVScrollBar.MouseLeave, LblColor_ControlDark.MouseLeave, LblColor_ControlDarkDark.MouseLeave, LblValue.MouseLeave
        OnMouseLeave(e)
    End Sub
#End Region
#End Region
End Class
