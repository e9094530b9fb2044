' Combines a date picker and a time picker between left and right caption labels into one
' date-time input, with a text box that replaces the pickers when the control is read-only.
' SetSize lays out the children and decides what is visible from DateTimeStyle and IsReadOnly, and
' it runs whenever the style, the read-only flag, the font or the layout changes. Value takes the
' date part from DateTimePicker1 and the time part from DateTimePicker2. Each picker change
' rewrites TextBox1 so the read-only view shows the same value. Focus, close-up and value events
' from the children are re-raised with this control as sender.
Option Strict On
Option Explicit On

Public Class CtlDateTimeBox
    Inherits CtlBaseWithCaption
    Public Enum DateTimeStyleEnum
        DateOnly = 0
        TimeOnly = 1
        DateTime = 2
        ' Names the screens' designers use.
        DATE_ = DateOnly
        DateAndTime = DateTime
    End Enum
    ''' <summary>
    ''' Defaults to 0, so a new control starts as DateOnly until DateTimeStyle is set.
    ''' </summary>
    Private m_DateTimeStyleEnum As DateTimeStyleEnum

    Public Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event CloseUp(ByVal sender As Object, ByVal e As EventArgs)
    Public Event LostFocus(ByVal sender As Object, ByVal e As EventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibility( _
    System.ComponentModel.DesignerSerializationVisibility.Visible)> _
        Public Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Height follows DateTimePicker1 and the captions are stretched to match it; the picker area
    ''' is the width left between the two captions. For DateTime the area is split 55/45: with Width
    ''' 200 and captions of 40 and 20, the area is 140, DateTimePicker1 gets CInt(140*0.55)=77 and
    ''' DateTimePicker2 gets CInt(77/0.55*0.45)=63, which fills the 140.
    ''' </summary>
    Private Sub SetSize()
        Me.Height = Me.DateTimePicker1.Height

        '自動尺吋
        Me.LblCaptionL.Left = 0
        Me.DateTimePicker1.Top = 0
        Me.DateTimePicker1.Left = Me.LblCaptionL.Width
        Me.DateTimePicker1.Width = Me.Width - Me.LblCaptionL.Width - Me.LblCaptionR.Width
        ' This runs before the DateTime split shrinks DateTimePicker1, so the right caption stays
        ' at the end of the full picker area.
        Me.LblCaptionR.Left = Me.DateTimePicker1.Left + Me.DateTimePicker1.Width

        ' In read-only mode both pickers are hidden and TextBox1 stands in for them; the style
        ' branches below apply the same read-only rule again to DateTimePicker2 after choosing
        ' which picker the style needs.
        Me.DateTimePicker1.Visible = Not Me.IsReadOnly
        Me.DateTimePicker2.Visible = Not Me.IsReadOnly
        Me.TextBox1.Visible = Me.IsReadOnly
        ' TextBox2 stays hidden in every style and mode.
        Me.TextBox2.Visible = False
        '顯示控制
        If Me.DateTimeStyle = DateTimeStyleEnum.DateTime Then
            Me.DateTimePicker1.Width = CInt(CDbl(Me.DateTimePicker1.Width) * 0.55)
            Me.DateTimePicker2.Top = 0
            Me.DateTimePicker2.Left = Me.DateTimePicker1.Left + Me.DateTimePicker1.Width
            Me.DateTimePicker2.Width = CInt(CDbl(Me.DateTimePicker1.Width) / 0.55 * 0.45)
            Me.DateTimePicker2.Visible = Not Me.IsReadOnly
        ElseIf Me.DateTimeStyle = DateTimeStyleEnum.DateOnly Then
            DateTimePicker2.Visible = False
        ElseIf Me.DateTimeStyle = DateTimeStyleEnum.TimeOnly Then
            ' TimeOnly gives DateTimePicker2 the whole area DateTimePicker1 would have had, and
            ' hides DateTimePicker1 whether or not the control is read-only.
            DateTimePicker2.Top = 0
            DateTimePicker2.Left = DateTimePicker1.Left
            DateTimePicker2.Width = DateTimePicker1.Width
            DateTimePicker2.Visible = Not Me.IsReadOnly
            DateTimePicker1.Visible = False
        End If


        Me.LblCaptionL.Top = 0
        Me.LblCaptionR.Top = 0
        Me.LblCaptionL.Height = Me.Height
        Me.LblCaptionR.Height = Me.Height
        Me.LblCaptionL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblCaptionR.TextAlign = System.Drawing.ContentAlignment.MiddleRight

    End Sub

    Private Sub DateTimePicker1_CloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles DateTimePicker1.CloseUp
        RaiseEvent CloseUp(Me, e)
    End Sub


    Private Sub DateTimePicker1_FontChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.FontChanged
        SetSize()

    End Sub

    ''' <summary>
    ''' Sends focus to the picker that is shown; in TimeOnly DateTimePicker1 is hidden, so
    ''' DateTimePicker2 takes it.
    ''' </summary>
    Public Overloads Function Focus() As Boolean
        If Me.DateTimeStyle = DateTimeStyleEnum.TimeOnly Then
            Return Me.DateTimePicker2.Focus
        Else
            Return Me.DateTimePicker1.Focus
        End If
    End Function


    Public Property Value() As DateTime
        Get
            ' DateOnly sets the time to midnight. Otherwise the date comes from DateTimePicker1
            ' and the clock time from DateTimePicker2, each passed through text and parsed back.
            ' In TimeOnly the date still comes from the hidden DateTimePicker1.
            If Me.DateTimeStyle = DateTimeStyleEnum.DateOnly Then
                Return CDate(Microsoft.VisualBasic.Format(Me.DateTimePicker1.Value, "yyyy/MM/dd") & " " & "00:00:00")
            Else
                Return CDate(Microsoft.VisualBasic.Format(Me.DateTimePicker1.Value, "yyyy/MM/dd") & " " & Microsoft.VisualBasic.Format(Me.DateTimePicker2.Value, "HH:mm:ss"))
            End If
        End Get
        Set(ByVal value As DateTime)
            ' Nothing for a DateTime is DateTime.MinValue, which lies below a picker's default
            ' minimum date and would make the assignment throw, so a fixed early date is used
            ' instead.
            If value = Nothing Then
                value = CDate("1900-01-01")
            End If
            ' Both pickers get the full value; each of them is later read only for its own part.
            Me.DateTimePicker1.Value = value
            Me.DateTimePicker2.Value = value
        End Set
    End Property
    ''' <summary>
    ''' These three pass the combined Value to the shared utility for formatting, so they follow the
    ''' same midnight rule for DateOnly.
    ''' </summary>
    Public ReadOnly Property yyyyMMddHHmmss() As String
        Get
            Return SysUtility.clsUtility.Date2yyyyMMddHHmmss(Me.Value)
        End Get
    End Property
    Public ReadOnly Property yyyyMMdd() As String
        Get
            Return SysUtility.clsUtility.Date2yyyyMMdd(Me.Value)
        End Get
    End Property
    Public ReadOnly Property HHmmss() As String
        Get
            Return SysUtility.clsUtility.Date2HHmmss(Me.Value)
        End Get
    End Property
    Public Property DateTimeStyle() As DateTimeStyleEnum
        Get
            Return m_DateTimeStyleEnum
        End Get
        Set(ByVal Value As DateTimeStyleEnum)
            ' The layout is redone at once, so changing the style at run time shows or hides the
            ' pickers immediately.
            m_DateTimeStyleEnum = Value
            SetSize()
        End Set
    End Property
    ''' <summary>
    ''' TimeFormat and TimeShowUpDown pass straight through to DateTimePicker2 only; the date picker
    ''' keeps its own settings.
    ''' </summary>
    Public Property TimeFormat() As DateTimePickerFormat
        Get
            Return Me.DateTimePicker2.Format
        End Get
        Set(ByVal Value As DateTimePickerFormat)

            Me.DateTimePicker2.Format = Value
        End Set
    End Property
    Public Property TimeShowUpDown() As Boolean
        Get
            Return Me.DateTimePicker2.ShowUpDown
        End Get
        Set(ByVal Value As Boolean)
            Me.DateTimePicker2.ShowUpDown = Value
        End Set
    End Property
    ''' <summary>
    ''' The read-only flag has no field of its own; it is stored in TextBox1.ReadOnly.
    ''' </summary>
    Public Property [IsReadOnly]() As Boolean
        Get
            Return Me.TextBox1.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            Me.TextBox1.ReadOnly = Value
            Me.TextBox2.ReadOnly = Value
            If Value Then
                ' Read-only boxes take the caption's background so they look like labels, and
                ' TextBox1 is raised above the pickers.
                Me.TextBox1.BackColor = Me.LblCaptionL.BackColor
                Me.TextBox2.BackColor = Me.LblCaptionL.BackColor
                Me.TextBox1.BringToFront()
            Else
                Me.TextBox1.BackColor = Color.White
                Me.TextBox2.BackColor = Color.White
                Me.TextBox1.SendToBack()
                Me.TextBox2.SendToBack()
            End If
            ' SetSize swaps which of the pickers and the text box are visible for the new mode.
            SetSize()
        End Set
    End Property
    Private Sub CtlDateTimeBox_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        SetSize()
    End Sub

    ''' <summary>
    ''' One handler serves all four children: the highlight follows the control's HighlightFocused
    ''' setting, and the event is re-raised with this control as sender, so callers see a single
    ''' focus source.
    ''' </summary>
    Private Sub DateTimePicker1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles DateTimePicker2.GotFocus, DateTimePicker1.GotFocus, TextBox1.GotFocus, TextBox2.GotFocus
        SetHighlightFocused(Me.HighlightFocused)
        RaiseEvent GotFocus(Me, e)
    End Sub

    Private Sub DateTimePicker1_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles DateTimePicker1.LostFocus, DateTimePicker2.LostFocus, TextBox1.LostFocus, TextBox2.LostFocus
        ' The highlight is cleared whatever HighlightFocused is set to.
        SetHighlightFocused(False)
        RaiseEvent LostFocus(Me, e)
    End Sub

    Private Sub DateTimePicker1_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker1.SizeChanged
        ' Keeps TextBox1 over DateTimePicker1 each time the picker resizes, including the resizes
        ' that SetSize makes.
        Me.TextBox1.Left = Me.DateTimePicker1.Left
        Me.TextBox1.Top = Me.DateTimePicker1.Top
        ' Spans the whole picker area between the captions.
        Me.TextBox1.Width = Me.Width - Me.LblCaptionL.Width - Me.LblCaptionR.Width
        Me.TextBox1.Height = Me.DateTimePicker1.Height
    End Sub

    Private Sub DateTimePicker1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker1.ValueChanged
        ' The read-only text is refreshed before the event is raised, so handlers that read
        ' TextBox1 see the new value.
        DateTimeChanged()
        RaiseEvent ValueChanged(Me, e)
    End Sub

    Private Sub DateTimePicker2_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateTimePicker2.SizeChanged
        ' TextBox2 copies the bounds of DateTimePicker2, although SetSize keeps it hidden.
        Me.TextBox2.Left = Me.DateTimePicker2.Left
        Me.TextBox2.Top = Me.DateTimePicker2.Top
        Me.TextBox2.Width = Me.DateTimePicker2.Width
        Me.TextBox2.Height = Me.DateTimePicker2.Height
    End Sub

    Private Sub DateTimePicker2_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker2.ValueChanged
        DateTimeChanged()
        RaiseEvent ValueChanged(Me, e)
    End Sub

    ''' <summary>
    ''' Rebuilds the text of TextBox1 from the pickers with the same date and time patterns the
    ''' Value getter uses, choosing the parts by style; DateOnly and any other value fall to the
    ''' date-only case.
    ''' </summary>
    Private Sub DateTimeChanged()
        If DateTimeStyle = DateTimeStyleEnum.DateTime Then
            TextBox1.Text = Format(DateTimePicker1.Value, "yyyy/MM/dd") & " " & Format(DateTimePicker2.Value, "HH:mm:ss")
        ElseIf DateTimeStyle = DateTimeStyleEnum.TimeOnly Then
            TextBox1.Text = Format(DateTimePicker2.Value, "HH:mm:ss")
        Else
            TextBox1.Text = Format(DateTimePicker1.Value, "yyyy/MM/dd")
        End If
    End Sub

End Class
