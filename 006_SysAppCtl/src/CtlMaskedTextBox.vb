' Wraps a WinForms MaskedTextBox between a left and a right caption label inside a captioned base
' control, and exposes the inner box's settings and events as its own. SetSize lays the three
' children out side by side. It runs again on font change, layout, resize and size change, so the
' box always fills the width between the captions, and the control's height follows the box. Most
' properties pass straight through to MaskedTextBox1. IsReadOnly also recolours the box, and
' Tooltip keeps its text in the ToolTip's Tag. Events from the inner box are re-raised through
' shadowing events on this control, so callers subscribe here and not on the child.
Imports System.ComponentModel

Partial Public Class CtlMaskedTextBox
    Inherits CtlBaseWithCaption

    ''' <summary>
    ''' A font change can alter the box's preferred height, so the layout is redone to resize the
    ''' captions and the control to match.
    ''' </summary>
    Private Sub CtlMaskedTextBox_FontChanged(sender As Object, e As EventArgs) Handles Me.FontChanged
        SetSize()
    End Sub

    ''' <summary>
    ''' Places left caption, box and right caption edge to edge from x = 0. For example, with Width
    ''' 200, a left caption 50 wide and a right caption 30 wide, the box sits at 50 with width 120,
    ''' and the right caption starts at 170. The control's height is then forced to the box's
    ''' height, so any other height set from outside is undone on the next layout pass.
    ''' </summary>
    Private Sub SetSize()
        LblCaptionL.Left = 0
        LblCaptionL.Top = 0
        LblCaptionR.Top = 0
        MaskedTextBox1.Left = LblCaptionL.Width
        MaskedTextBox1.Top = 0
        ' Only the box stretches; the caption widths are kept as they are, and the box takes
        ' whatever is left over.
        MaskedTextBox1.Width = Me.Width - LblCaptionL.Width - LblCaptionR.Width
        LblCaptionR.Left = MaskedTextBox1.Left + MaskedTextBox1.Width
        ' Setting Height here can itself raise Resize and SizeChanged, which call back into
        ' SetSize; the second pass computes the same values.
        Me.Height = MaskedTextBox1.Height
        LblCaptionL.Height = MaskedTextBox1.Height
        LblCaptionR.Height = LblCaptionL.Height
        ' Alignment puts both captions' text against the box: the left one right-aligned, the
        ' right one left-aligned.
        LblCaptionL.TextAlign = ContentAlignment.MiddleRight
        LblCaptionR.TextAlign = ContentAlignment.MiddleLeft
    End Sub

    Sub New()
        InitializeComponent()
        ' SetSize must follow InitializeComponent, because it reads the labels and the box that
        ' InitializeComponent creates.
        SetSize()
        Init()
    End Sub

    ''' <summary>
    ''' Focus goes to the inner box rather than the container, so typing starts immediately.
    ''' </summary>
    Public Shadows Function Focus() As Boolean
        Return MaskedTextBox1.Focus()
    End Function

    Public Property AcceptsTab() As Boolean
        Get
            Return MaskedTextBox1.AcceptsTab
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.AcceptsTab = value
        End Set
    End Property

    Public Property UseSystemPasswordChar() As Boolean
        Get
            Return MaskedTextBox1.UseSystemPasswordChar
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.UseSystemPasswordChar = value
        End Set
    End Property

    ''' <summary>
    ''' Only the inner box's tab stop changes, so tabbing lands in the editable box.
    ''' </summary>
    Public Property TabStop() As Boolean
        Get
            Return MaskedTextBox1.TabStop
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.TabStop = value
        End Set
    End Property

    ''' <summary>
    ''' These attributes show Text in the property grid and let the designer write it to generated
    ''' code, so design-time text reaches the inner box.
    ''' </summary>
    <Description("Text.")> _
    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text() As String
        Get
            Return MaskedTextBox1.Text
        End Get
        Set(ByVal value As String)
            MaskedTextBox1.Text = value
        End Set
    End Property

    Public Property Mask() As String
        Get
            Return MaskedTextBox1.Mask
        End Get
        Set(ByVal value As String)
            MaskedTextBox1.Mask = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid because the value comes from the box's current contents and
    ''' cannot be set.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property MaskCompleted() As Boolean
        Get
            Return MaskedTextBox1.MaskCompleted
        End Get
    End Property

    ''' <summary>
    ''' Returns the box's own provider object, giving callers the mask-parsing state behind the
    ''' text.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property MaskedTextProvider() As System.ComponentModel.MaskedTextProvider
        Get
            Return MaskedTextBox1.MaskedTextProvider
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property MaskFull() As Boolean
        Get
            Return MaskedTextBox1.MaskFull
        End Get
    End Property

    ''' <summary>
    ''' The text lives in ToolTip1.Tag rather than in a per-control tooltip entry; an unset Tag
    ''' reads back as an empty string instead of Nothing.
    ''' </summary>
    Public Property Tooltip() As String
        Get
            If ToolTip1.Tag Is Nothing Then
                Return ""
            Else
                Return ToolTip1.Tag.ToString
            End If
        End Get
        Set(ByVal value As String)
            ToolTip1.Tag = value
            ' Setting the text also shows the tooltip at once, not only on the next hover.
            ' Off a form (a designer's InitializeComponent) there is no window to show it in.
            If MaskedTextBox1.TopLevelControl IsNot Nothing Then ToolTip1.Show(Tooltip, MaskedTextBox1)
        End Set
    End Property

    Public Property SelectionStart() As Integer
        Get
            Return MaskedTextBox1.SelectionStart
        End Get
        Set(ByVal value As Integer)
            MaskedTextBox1.SelectionStart = value
        End Set
    End Property

    Public Property SelectionLength() As Integer
        Get
            Return MaskedTextBox1.SelectionLength
        End Get
        Set(ByVal value As Integer)
            MaskedTextBox1.SelectionLength = value
        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return MaskedTextBox1.MaxLength
        End Get
        Set(ByVal value As Integer)
            MaskedTextBox1.MaxLength = value
        End Set
    End Property

    Public Property Multiline() As Boolean
        Get
            Return MaskedTextBox1.Multiline
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.Multiline = value
        End Set
    End Property

    ''' <summary>
    ''' Besides locking editing, the box takes the left caption's background when read-only and
    ''' white when editable. Either way, a colour set earlier through TextBackColor is overwritten.
    ''' </summary>
    Public Property IsReadOnly() As Boolean
        Get
            Return MaskedTextBox1.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.ReadOnly = value
            If value Then
                MaskedTextBox1.BackColor = LblCaptionL.BackColor
            Else
                MaskedTextBox1.BackColor = Color.White
            End If

        End Set
    End Property

    ''' <summary>
    ''' Sets the font of the inner box only. The control's own FontChanged does not fire, so the
    ''' heights are adjusted on the next layout pass instead.
    ''' </summary>
    Public Property TextFont() As Font
        Get
            Return MaskedTextBox1.Font
        End Get
        Set(ByVal value As Font)
            MaskedTextBox1.Font = value
        End Set
    End Property

    Public Property TextAlign() As HorizontalAlignment
        Get
            Return MaskedTextBox1.TextAlign
        End Get
        Set(ByVal value As HorizontalAlignment)
            MaskedTextBox1.TextAlign = value
        End Set
    End Property

    Public Property PasswordChar() As Char
        Get
            Return MaskedTextBox1.PasswordChar
        End Get
        Set(ByVal value As Char)
            MaskedTextBox1.PasswordChar = value
        End Set
    End Property

    Public Property PromptChar() As Char
        Get
            Return MaskedTextBox1.PromptChar
        End Get
        Set(ByVal value As Char)
            MaskedTextBox1.PromptChar = value
        End Set
    End Property

    Public Overrides ReadOnly Property Focused() As Boolean
        Get
            Return MaskedTextBox1.Focused
        End Get
    End Property

    Public Property TextForeColor() As Color
        Get
            Return MaskedTextBox1.ForeColor
        End Get
        Set(ByVal value As Color)
            MaskedTextBox1.ForeColor = value
        End Set
    End Property

    Public Property TextBackColor() As Color
        Get
            Return MaskedTextBox1.BackColor
        End Get
        Set(ByVal value As Color)
            MaskedTextBox1.BackColor = value
        End Set
    End Property

    Public Property BorderStyle() As BorderStyle
        Get
            Return MaskedTextBox1.BorderStyle
        End Get
        Set(ByVal value As BorderStyle)
            MaskedTextBox1.BorderStyle = value
        End Set
    End Property

    Public Property SkipLiterals() As Boolean
        Get
            Return MaskedTextBox1.SkipLiterals
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.SkipLiterals = value
        End Set
    End Property

    Public Property ShortcutsEnabled() As Boolean
        Get
            Return MaskedTextBox1.ShortcutsEnabled
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.ShortcutsEnabled = value
        End Set
    End Property

    Public Property InsertKeyMode() As InsertKeyMode
        Get
            Return MaskedTextBox1.InsertKeyMode
        End Get
        Set(ByVal value As InsertKeyMode)
            MaskedTextBox1.InsertKeyMode = value
        End Set
    End Property

    Public Property ResetOnPrompt() As Boolean
        Get
            Return MaskedTextBox1.ResetOnPrompt
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.ResetOnPrompt = value
        End Set
    End Property

    Public Property ResetOnSpace() As Boolean
        Get
            Return MaskedTextBox1.ResetOnSpace
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.ResetOnSpace = value
        End Set
    End Property

    Public Property TextMaskFormat() As MaskFormat
        Get
            Return MaskedTextBox1.TextMaskFormat
        End Get
        Set(ByVal value As MaskFormat)
            MaskedTextBox1.TextMaskFormat = value
        End Set
    End Property

    Public Property CutCopyMaskFormat() As MaskFormat
        Get
            Return MaskedTextBox1.CutCopyMaskFormat
        End Get
        Set(ByVal value As MaskFormat)
            MaskedTextBox1.CutCopyMaskFormat = value
        End Set
    End Property

    Public Property BeepOnError() As Boolean
        Get
            Return MaskedTextBox1.BeepOnError
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.BeepOnError = value
        End Set
    End Property

    Public Property RejectInputOnFirstFailure() As Boolean
        Get
            Return MaskedTextBox1.RejectInputOnFirstFailure
        End Get
        Set(ByVal value As Boolean)
            MaskedTextBox1.RejectInputOnFirstFailure = value
        End Set
    End Property

#Region "Events"
    ''' <summary>
    ''' Layout, Resize and SizeChanged all rerun the same idempotent layout, so the children stay in
    ''' place whichever of them the framework raises.
    ''' </summary>
    Private Sub CtlMaskedTextBox_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        SetSize()
    End Sub

    Private Sub CtlMaskedTextBox_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        SetSize()
    End Sub

    Private Sub CtlMaskedTextBox_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        SetSize()
    End Sub

#Region "MaskedTextBox1"

    ''' <summary>
    ''' Each event below shadows the base event of the same name, so a handler attached through this
    ''' control hears the inner box, not the container surface.
    ''' </summary>
    Public Shadows Event ReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs)

    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Event TextChanged(ByVal sender As Object, ByVal e As EventArgs)

    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As EventArgs)

    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)

    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Event Click(ByVal sender As Object, ByVal e As EventArgs)

    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Event KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)

    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Event KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

    <Browsable(True)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Shadows Event KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)


    ''' <summary>
    ''' Re-raised with this control as sender, so handlers see the wrapper rather than the inner
    ''' box.
    ''' </summary>
    Private Sub MaskedTextBox1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MaskedTextBox1.Click
        RaiseEvent Click(Me, e)
    End Sub

    Private Sub MaskedTextBox1_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MaskedTextBox1.GotFocus
        ' On entry the highlight follows the HighlightFocused setting; LostFocus below always
        ' passes False, so the highlight lasts only while the box has focus.
        SetHighlightFocused(HighlightFocused)
        RaiseEvent GotFocus(Me, e)
    End Sub

    Private Sub MaskedTextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MaskedTextBox1.KeyDown
        ' Ctrl+A selects all the box's text before subscribers run, so KeyDown handlers see the
        ' selection already made.
        If e.Control Then
            If e.KeyCode = Keys.A Then MaskedTextBox1.SelectAll()
        End If
        RaiseEvent KeyDown(Me, e)
    End Sub

    Private Sub MaskedTextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MaskedTextBox1.KeyPress
        ' Unlike KeyDown and KeyUp, the sender here is the inner box and not this control;
        ' handlers that cast sender must expect a MaskedTextBox.
        RaiseEvent KeyPress(MaskedTextBox1, e)
    End Sub

    Private Sub MaskedTextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MaskedTextBox1.KeyUp
        RaiseEvent KeyUp(Me, e)
    End Sub

    Private Sub MaskedTextBox1_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MaskedTextBox1.LostFocus
        SetHighlightFocused(False)
        RaiseEvent LostFocus(Me, e)
    End Sub

    Private Sub MaskedTextBox1_MouseHover(ByVal sender As Object, ByVal e As EventArgs) Handles MaskedTextBox1.MouseHover
        ' The tooltip is shown again on hover and on every mouse move over the box, using whatever
        ' text Tooltip returns at that moment.
        ToolTip1.Show(Tooltip, MaskedTextBox1)
    End Sub

    Private Sub MaskedTextBox1_MouseMove(ByVal sender As Object, _
                                        ByVal e As MouseEventArgs) _
                                        Handles MaskedTextBox1.MouseMove
        ToolTip1.Show(Tooltip, MaskedTextBox1)
    End Sub

    Private Sub MaskedTextBox1_ReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MaskedTextBox1.ReadOnlyChanged
        ' The sender is passed on unchanged, so it is the inner box rather than this control.
        RaiseEvent ReadOnlyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' After SetSize this equals the left caption's width. It lets callers line up other controls
    ''' with the box's edge.
    ''' </summary>
    Public ReadOnly Property TextBoxLeft() As Integer
        Get
            Return MaskedTextBox1.Left
        End Get
    End Property

    ''' <summary>
    ''' After SetSize this equals the control width minus both caption widths.
    ''' </summary>
    Public ReadOnly Property TextBoxWidth() As Integer
        Get
            Return MaskedTextBox1.Width
        End Get
    End Property

    Public Sub SelectAll()
        MaskedTextBox1.SelectAll()
    End Sub

    Public Function SelectedText() As String
        Return MaskedTextBox1.SelectedText
    End Function

    Private Sub MaskedTextBox1_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MaskedTextBox1.TextChanged
        ' The sender is the inner box, not this control, as with KeyPress.
        RaiseEvent TextChanged(MaskedTextBox1, e)
    End Sub

#End Region

#End Region

End Class
