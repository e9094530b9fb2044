' Wraps a TextBox between a left and a right caption label and exposes the box's properties and
' events as the control's own. SetSize lays out the three parts. It runs at construction and again
' on every layout, resize, size or font change. TextFormat and Decimals turn on a numeric mode:
' KeyPress drops keys that cannot form a number, TextChanged clears text that is not numeric, and
' DisplayFormat rewrites the text through SysUtility.clsUtility.NumberFormat. Events from the
' inner box are raised again with the control as sender, except ReadOnlyChanged, which passes the
' inner box on.
Option Compare Text

Public Class CtlTextBox

#Region " Build. "
    ''' <summary>
    ''' The left caption sits at the origin, the box right after it, and the right caption right
    ''' after the box, so the box gets whatever width the captions leave; e.g. a control 300 wide
    ''' with captions of 80 and 40 puts the box at x=80 with width 180 and the right caption at
    ''' x=260.
    ''' </summary>
    Private Sub SetSize()
        LblCaptionL.Left = 0
        LblCaptionL.Top = 0

        LblCaptionR.Top = 0

        Txt.Left = LblCaptionL.Width
        Txt.Top = 0
        Txt.Width = Me.Width - LblCaptionL.Width - LblCaptionR.Width

        LblCaptionR.Left = Txt.Left + Txt.Width

        ' In single-line mode the box's own height sets the control's height, and both captions
        ' take that height with their text centred vertically beside the box. Multiline mode
        ' instead stretches the box to the control's height and leaves the captions as they are.
        If Multiline Then
            Txt.Height = Me.Height
        Else
            ' Changing Me.Height here can raise Resize and SizeChanged, which call SetSize again
            ' with the same values.
            Me.Height = Txt.Height

            LblCaptionL.Height = Txt.Height
            LblCaptionR.Height = LblCaptionL.Height

            LblCaptionL.TextAlign = ContentAlignment.MiddleRight
            LblCaptionR.TextAlign = ContentAlignment.MiddleLeft
        End If
    End Sub
    ''' <summary>
    ''' The components must exist before SetSize touches them. Init runs last, so Decimals starts at
    ''' 2.
    ''' </summary>
    Public Sub New()

        InitializeComponent()
        SetSize()

        Init()
    End Sub
    Private Sub Init()
        Decimals = 2
    End Sub

#End Region

    ''' <summary>
    ''' Focus goes to the inner box, which is also what Focused reads.
    ''' </summary>
    Public Shadows Function Focus() As Boolean
        Return Txt.Focus()
    End Function
    Public Property AcceptsReturn() As Boolean
        Get
            Return Txt.AcceptsReturn
        End Get
        Set(ByVal Value As Boolean)
            Txt.AcceptsReturn = Value
        End Set
    End Property
    Public Property AcceptsTab() As Boolean
        Get
            Return Txt.AcceptsTab
        End Get
        Set(ByVal Value As Boolean)
            Txt.AcceptsTab = Value
        End Set
    End Property
    Public Property UseSystemPasswordChar() As Boolean
        Get
            Return Txt.UseSystemPasswordChar
        End Get
        Set(ByVal Value As Boolean)
            Txt.UseSystemPasswordChar = Value
        End Set
    End Property
    Public Shadows Property TabStop() As Boolean
        Get
            Return Txt.TabStop
        End Get
        Set(ByVal Value As Boolean)
            Txt.TabStop = Value
        End Set
    End Property
    <System.ComponentModel.DescriptionAttribute("Text."), _
     System.ComponentModel.Browsable(True), _
     System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return Txt.Text
        End Get
        Set(ByVal Value As String)
            Txt.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' The text is kept in ToolTip1.Tag rather than registered with the tooltip, so the hover and
    ''' move handlers show it explicitly. An unset tip reads as "".
    ''' </summary>
    Public Shadows Property Tooltip() As String
        Get
            If ToolTip1.Tag Is Nothing Then Return ""
            Return ToolTip1.Tag.ToString
        End Get
        Set(ByVal Value As String)
            ToolTip1.Tag = Value
            ' Setting the text shows the tooltip straight away.
            ' Off a form (a designer's InitializeComponent) there is no window to show it in.
            If Txt.TopLevelControl IsNot Nothing Then ToolTip1.Show(Tooltip, Txt)
        End Set
    End Property
    Public Property SelectionStart() As Integer
        Get
            Return Txt.SelectionStart
        End Get
        Set(ByVal Value As Integer)
            Txt.SelectionStart = Value
        End Set
    End Property
    Public Property SelectionLength() As Integer
        Get
            Return Txt.SelectionLength
        End Get
        Set(ByVal Value As Integer)
            Txt.SelectionLength = Value
        End Set
    End Property
    Public Property MaxLength() As Integer
        Get
            Return Txt.MaxLength
        End Get
        Set(ByVal Value As Integer)
            Txt.MaxLength = Value
        End Set
    End Property
    Public Property Multiline() As Boolean
        Get
            Return Txt.Multiline
        End Get
        Set(ByVal Value As Boolean)
            Txt.Multiline = Value
        End Set
    End Property
    ''' <summary>
    ''' Besides the flag, the background changes: read-only takes the left caption's background
    ''' colour, and editable goes back to white, overwriting any earlier TextBackColor. Txt raises
    ''' ReadOnlyChanged, which is passed on.
    ''' </summary>
    Public Property IsReadOnly() As Boolean
        Get
            Return Txt.ReadOnly
        End Get
        Set(ByVal Value As Boolean)
            Txt.ReadOnly = Value
            If Value Then
                Txt.BackColor = LblCaptionL.BackColor
            Else
                Txt.BackColor = Color.White
            End If
        End Set
    End Property
    Public Property TextFont() As Font
        Get
            Return Txt.Font
        End Get
        Set(ByVal Value As Font)
            Txt.Font = Value
        End Set
    End Property
    Public Property TextAlign() As HorizontalAlignment
        Get
            Return Txt.TextAlign
        End Get
        Set(ByVal Value As HorizontalAlignment)
            Txt.TextAlign = Value
        End Set
    End Property
    Public Property PasswordChar() As Char
        Get
            Return Txt.PasswordChar
        End Get
        Set(ByVal Value As Char)
            Txt.PasswordChar = Value
        End Set
    End Property
    ''' <summary>
    ''' Because this reports the inner box, the Not Focused test in Txt_TextChanged asks whether the
    ''' user is currently in the box.
    ''' </summary>
    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            Return Txt.Focused
        End Get
    End Property
    Public Property TextForeColor() As Color
        Get
            Return Txt.ForeColor
        End Get
        Set(ByVal Value As Color)
            Txt.ForeColor = Value
        End Set
    End Property
    Public Property TextBackColor() As Color
        Get
            Return Txt.BackColor
        End Get
        Set(ByVal Value As Color)
            Txt.BackColor = Value
        End Set
    End Property
    Public Property BorderStyle() As BorderStyle
        Get
            Return Txt.BorderStyle
        End Get
        Set(ByVal Value As BorderStyle)
            Txt.BorderStyle = Value
        End Set
    End Property
    Public Property ScrollBars() As ScrollBars
        Get
            Return Txt.ScrollBars
        End Get
        Set(ByVal Value As ScrollBars)
            Txt.ScrollBars = Value
        End Set
    End Property
    Public Sub ScrollToCaret()
        Txt.ScrollToCaret()
    End Sub
    ''' <summary>
    ''' Each shadowed event below is raised from the matching Txt handler with Me as sender.
    ''' </summary>
    Public Event ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Event Click(ByVal sender As Object, ByVal e As System.EventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Event KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Event KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
    <System.ComponentModel.Browsable(True), _
    System.ComponentModel.DesignerSerializationVisibilityAttribute(System.ComponentModel.DesignerSerializationVisibility.Visible)> _
    Public Shadows Event KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

    Private m_TextFormat As TextFormatEnum
    ''' <summary>
    ''' Any mode other than General replaces non-numeric text with "0". Assigning Txt.Text raises
    ''' TextChanged, which formats the value at once if the box is not focused.
    ''' </summary>
    Public Property TextFormat() As TextFormatEnum
        Get
            Return m_TextFormat
        End Get
        Set(ByVal Value As TextFormatEnum)
            m_TextFormat = Value

            If m_TextFormat <> TextFormatEnum.General Then
                If Not (IsNumeric(Txt.Text)) Then Txt.Text = "0"
            End If
        End Set
    End Property
    Private _Decimals As Integer

    ''' <summary>
    ''' Only DisplayFormat reads this, and only for Number and Currency; Int always formats with 0
    ''' decimals. Changing it does not reformat the text already shown.
    ''' </summary>
    Public Property Decimals() As Integer
        Get
            Return _Decimals
        End Get
        Set(value As Integer)
            _Decimals = value
        End Set
    End Property
    ''' <summary>
    ''' Empty text first becomes a zero in the numeric modes, so NumberFormat always gets a value.
    ''' General mode is left untouched. Each assignment to Txt.Text raises TextChanged, which comes
    ''' back here while the box is unfocused.
    ''' </summary>
    Private Sub DisplayFormat()
        If String.IsNullOrEmpty(Txt.Text) Then
            If TextFormat = TextFormatEnum.Number OrElse TextFormat = TextFormatEnum.Currency Then
                Txt.Text = SysUtility.clsUtility.NumberFormat(0, Decimals)

            ElseIf TextFormat = TextFormatEnum.Int Then
                Txt.Text = "0"
            End If
        End If

        If TextFormat = TextFormatEnum.Number OrElse TextFormat = TextFormatEnum.Currency Then
            Txt.Text = SysUtility.clsUtility.NumberFormat(Txt.Text, Decimals)
        ElseIf TextFormat = TextFormatEnum.Int Then
            Txt.Text = SysUtility.clsUtility.NumberFormat(Txt.Text, 0)
        End If
    End Sub

#Region " Form event procedures. "

#Region " Control event procedures. "
    ''' <summary>
    ''' All four handlers call SetSize, so the layout follows any change of size or font.
    ''' </summary>
    Private Sub CtlTextBox_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        SetSize()
    End Sub
    Private Sub CtlTextBox_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetSize()
    End Sub
    Private Sub CtlTextBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        SetSize()
    End Sub
    Private Sub CtlTextBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        SetSize()
    End Sub
#End Region

#Region " Textbox event procedures. "
    Private Sub Txt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt.Click
        RaiseEvent Click(Me, e)
    End Sub
    Private Sub Txt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt.GotFocus
        SetHighlightFocused(HighlightFocused)
        RaiseEvent GotFocus(Me, e)
    End Sub
    ''' <summary>
    ''' Ctrl+A selects the whole text, and the key is still passed on to listeners.
    ''' </summary>
    Private Sub Txt_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt.KeyDown
        If e.Control Then
            If e.KeyCode = Keys.A Then
                Txt.SelectAll()
            End If
        End If

        RaiseEvent KeyDown(Me, e)
    End Sub
    ''' <summary>
    ''' Setting e.KeyChar to Nothing drops the key, and listeners still get the event with the
    ''' cleared char. Keys.Back (8) and Keys.D0 to D9 (48 to 57) equal the backspace and digit
    ''' character codes, so they work as character ranges. Int mode allows only digits and
    ''' backspace, with no minus or point.
    ''' </summary>
    Private Sub Txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt.KeyPress
        Dim KeyAscii As Integer = Asc(e.KeyChar)
        If TextFormat = TextFormatEnum.Number OrElse TextFormat = TextFormatEnum.Currency Then
            Select Case KeyAscii
                Case System.Windows.Forms.Keys.Back

                ' E.g. with text "-5", caret at 0 and nothing selected, the remaining text still
                ' holds "-", so the key is dropped. With the "-" selected (start 0, length 1) it
                ' is left out of the check, and the typed minus replaces it.
                Case Is = 45  'Minus sign 
                    ' A minus is refused unless the caret is at the start. It is also refused if
                    ' the text outside the selection already holds a "-".
                    If Txt.Text.Remove(Txt.SelectionStart, Txt.SelectionLength).IndexOf(e.KeyChar) >= 0 OrElse Txt.SelectionStart > 0 Then
                        e.KeyChar = Nothing
                    End If

                ' E.g. "3.1" with the caret at the end refuses another "." key. With all of "3.1"
                ' selected the checked text is empty, so "." is accepted.
                Case Is = 46  '. sign 
                    ' A second point is refused only if the text outside the selection already
                    ' has one.
                    If Txt.Text.Remove(Txt.SelectionStart, Txt.SelectionLength).IndexOf(e.KeyChar) >= 0 Then
                        e.KeyChar = Nothing
                    End If
                Case System.Windows.Forms.Keys.D0 To System.Windows.Forms.Keys.D9

                Case Else

                    e.KeyChar = Nothing
            End Select
        ElseIf TextFormat = TextFormatEnum.Int Then
            Select Case KeyAscii
                Case System.Windows.Forms.Keys.D0 To System.Windows.Forms.Keys.D9
                Case System.Windows.Forms.Keys.Back
                Case Else
                    e.KeyChar = Nothing
            End Select
        End If

        RaiseEvent KeyPress(Me, e)
    End Sub
    Private Sub Txt_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Txt.KeyUp
        RaiseEvent KeyUp(Me, e)
    End Sub
    ''' <summary>
    ''' The text is formatted before listeners get LostFocus, so their handlers read the formatted
    ''' value.
    ''' </summary>
    Private Sub Txt_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt.LostFocus
        DisplayFormat()
        SetHighlightFocused(False)
        RaiseEvent LostFocus(Me, e)
    End Sub
    ''' <summary>
    ''' Both hover and move show the tip from Tag again, so it follows the pointer over the box.
    ''' </summary>
    Private Sub Txt_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt.MouseHover
        ToolTip1.Show(Tooltip, Txt)
    End Sub

    Private Sub Txt_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Txt.MouseMove
        ToolTip1.Show(Tooltip, Txt)
    End Sub
    Private Sub Txt_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt.ReadOnlyChanged
        RaiseEvent ReadOnlyChanged(sender, e)
    End Sub
    ''' <summary>
    ''' In the numeric modes, any text that IsNumeric rejects is cleared, including pasted text. A
    ''' lone "-" is kept so that a negative number can be started. While the user is in the box,
    ''' formatting waits for LostFocus. Text set by code while unfocused is formatted at once.
    ''' </summary>
    Private Sub Txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt.TextChanged
        If TextFormat = TextFormatEnum.Currency OrElse TextFormat = TextFormatEnum.Number _
            OrElse TextFormat = TextFormatEnum.Int Then
            If Not (IsNumeric(Txt.Text)) AndAlso Txt.Text <> "-" Then Txt.Text = ""
        End If

        If Not Focused Then
            DisplayFormat()
        End If

        RaiseEvent TextChanged(Me, e)


    End Sub
#End Region

#End Region
    ''' <summary>
    ''' This equals the left caption's width, because SetSize places the box right after that
    ''' caption.
    ''' </summary>
    Public ReadOnly Property TextBoxLeft() As Integer
        Get
            Return Txt.Left
        End Get

    End Property
    ''' <summary>
    ''' This is the width SetSize computed: the control's width minus both caption widths.
    ''' </summary>
    Public ReadOnly Property TextBoxWidth() As Integer
        Get
            Return Txt.Width

        End Get

    End Property

    Public Sub SelectAll()
        Txt.SelectAll()
    End Sub
    Public Function SelectedText() As String
        Return Txt.SelectedText
    End Function


    ''' <summary>
    ''' The inner box covers the control, so its enter and leave are raised as the control's own
    ''' MouseEnter and MouseLeave.
    ''' </summary>
    Private Sub Txt_MouseEnter(sender As Object, e As EventArgs) Handles Txt.MouseEnter
        OnMouseEnter(e)
    End Sub

    Private Sub Txt_MouseLeave(sender As Object, e As EventArgs) Handles Txt.MouseLeave
        OnMouseLeave(e)
    End Sub
End Class
