''' <summary>
''' A composite WinForms control that puts a left and a right caption label side by side and exposes
''' their text, alignment, colours, width and border style as its own designer-visible properties.
''' Each property reads and writes the label directly, so the labels hold all caption state. Mouse
''' and click events from each label are re-raised under caption-specific event names with the
''' control itself as sender. After construction the right caption starts at zero width, and the
''' left caption can be switched between bold and regular type.
''' </summary>
Public Class CtlBaseWithCaption
#Region "Event"
    ''' <summary>
    ''' Left-caption events mirror the LblCaptionL events of the same kind one for one; subscribers
    ''' receive this control as sender, never the inner label.
    ''' </summary>
    Public Event CaptionLClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CaptionLMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CaptionLMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Declared with EventArgs, but the handler passes the label's MouseEventArgs, so a subscriber
    ''' can cast e to read the button and position.
    ''' </summary>
    Public Event CaptionLMouseUp(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CaptionLMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CaptionLMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Right-caption events follow the same pattern as the left ones, sourced from LblCaptionR.
    ''' </summary>
    Public Event CaptionRClick(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CaptionRMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CaptionRMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
    Public Event CaptionRMouseUp(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CaptionRMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
    Public Event CaptionRMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
#End Region

#Region "Property"
    ''' <summary>
    ''' Every caption property below is a pass-through with no backing field, so a value set
    ''' directly on the label by other code is what the getter returns.
    ''' </summary>
    <ComponentModel.Description("左侧标题 Left Caption")>
    Public Property CaptionL() As String
        Get
            Return LblCaptionL.Text
        End Get
        Set(ByVal value As String)
            LblCaptionL.Text = value
        End Set
    End Property
    <ComponentModel.Description("左侧标题文本位置 Left Caption Align")>
    Public Property CaptionLAlign() As System.Drawing.ContentAlignment
        Get
            Return LblCaptionL.TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            LblCaptionL.TextAlign = value
        End Set
    End Property
    <ComponentModel.Description("左侧标题文本颜色 Left Caption Fore Color")>
    Public Property CaptionLForeColor() As System.Drawing.Color
        Get
            Return LblCaptionL.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            LblCaptionL.ForeColor = value
        End Set
    End Property
    <ComponentModel.Description("左侧标题背景颜色 Left Caption Back Color")>
    Public Property CaptionLBackColor() As System.Drawing.Color
        Get
            Return LblCaptionL.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            LblCaptionL.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' Setting this changes only the left label's own width; nothing here moves or resizes the
    ''' right label to compensate.
    ''' </summary>
    <ComponentModel.Description("左侧标题宽度 Left Caption Width")>
    Public Property CaptionLWidth() As Integer
        Get
            Return LblCaptionL.Width
        End Get
        Set(ByVal value As Integer)
            LblCaptionL.Width = value
        End Set
    End Property
    <ComponentModel.Description("左侧标题边框样式 Left Caption Border Style")>
    Public Property CaptionLBorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return LblCaptionL.BorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.BorderStyle)
            LblCaptionL.BorderStyle = value
        End Set
    End Property
    <ComponentModel.Description("右侧标题 Right Caption")>
    Public Property CaptionR() As String
        Get
            Return LblCaptionR.Text
        End Get
        Set(ByVal value As String)
            LblCaptionR.Text = value
        End Set
    End Property
    <ComponentModel.Description("右侧标题文本位置 Right Caption Align")>
    Public Property CaptionRAlign() As System.Drawing.ContentAlignment
        Get
            Return LblCaptionR.TextAlign
        End Get
        Set(ByVal value As System.Drawing.ContentAlignment)
            LblCaptionR.TextAlign = value
        End Set
    End Property
    <ComponentModel.Description("右侧标题 Right Caption Fore Color")>
    Public Property CaptionRForeColor() As System.Drawing.Color
        Get
            Return LblCaptionR.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            LblCaptionR.ForeColor = value
        End Set
    End Property
    <ComponentModel.Description("右侧标题背景颜色 Right Caption Back Color")>
    Public Property CaptionRBackColor() As System.Drawing.Color
        Get
            Return LblCaptionR.BackColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            LblCaptionR.BackColor = value
        End Set
    End Property
    ''' <summary>
    ''' Init sets this to 0 during construction, so the right caption stays out of sight until a
    ''' caller gives it a positive width, for example CaptionRWidth = 80.
    ''' </summary>
    <ComponentModel.Description("右侧标题宽度 Right Caption Width")>
    Public Property CaptionRWidth() As Integer
        Get
            Return LblCaptionR.Width
        End Get
        Set(ByVal value As Integer)
            LblCaptionR.Width = value
        End Set
    End Property
    <ComponentModel.Description("左侧标题边框样式 Right Caption Border Style")>
    Public Property CaptionRBorderStyle() As System.Windows.Forms.BorderStyle
        Get
            Return LblCaptionR.BorderStyle
        End Get
        Set(ByVal value As System.Windows.Forms.BorderStyle)
            LblCaptionR.BorderStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Backing flag for HighlightFocused; the setter only records the value, and the caption font
    ''' changes only when SetHighlightFocused is called.
    ''' </summary>
    Dim _HighlightFocused As Boolean
    <ComponentModel.Description("聚焦时是否高亮 Is it highlighted when focusing")>
    Public Property HighlightFocused As Boolean
        Get
            Return _HighlightFocused
        End Get
        Set(value As Boolean)
            _HighlightFocused = value
        End Set
    End Property
#End Region

    Private Sub CtlBaseWithCaption_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout

    End Sub

    ''' <summary>
    ''' Switches the left caption between bold and regular by replacing its font; the right caption
    ''' is never touched.
    ''' </summary>
    Protected Friend Sub SetHighlightFocused(ByVal value As Boolean)
        ' Name and size are read from the current font so the replacement keeps them, e.g. a 9pt
        ' font stays 9pt and only its style changes.
        Dim font As Font = LblCaptionL.Font
        If value Then
            ' The style is set to exactly Bold, so italic, underline or strikeout on the old font
            ' are dropped; calling with False afterwards gives plain Regular, not the original
            ' style.
            LblCaptionL.Font = New Font(font.Name, font.Size, FontStyle.Bold)
        Else
            LblCaptionL.Font = New Font(font.Name, font.Size, FontStyle.Regular)
        End If
    End Sub

    Public Sub New()
        MyBase.New()

        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' Init runs after InitializeComponent, so its zero width for the right caption is what the
        ' control starts with.
        Init()
    End Sub

    ''' <summary>
    ''' Public, so a caller can run it again later to collapse the right caption back to zero width.
    ''' </summary>
    Public Sub Init()
        LblCaptionR.Width = 0
    End Sub

#Region "Caption Left Event"
    Private Sub LblCaptionL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblCaptionL.Click
        ' Me replaces the label as sender so handlers see the composite control; the original
        ' EventArgs are forwarded unchanged.
        RaiseEvent CaptionLClick(Me, e)
    End Sub
    Private Sub LblCaptionL_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblCaptionL.MouseDown
        RaiseEvent CaptionLMouseDown(Me, e)
    End Sub
    Private Sub LblCaptionL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblCaptionL.MouseMove
        RaiseEvent CaptionLMouseMove(Me, e)
    End Sub
    Private Sub LblCaptionL_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblCaptionL.MouseUp
        ' The MouseEventArgs received here is passed on through the EventArgs-typed event without
        ' losing its data.
        RaiseEvent CaptionLMouseUp(Me, e)
    End Sub
    Private Sub LblCaptionL_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblCaptionL.MouseEnter
        RaiseEvent CaptionLMouseEnter(Me, e)
    End Sub
    Private Sub LblCaptionL_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblCaptionL.MouseLeave
        RaiseEvent CaptionLMouseLeave(Me, e)
    End Sub
#End Region
#Region "Caption Right Event"
    Private Sub LblCaptionR_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblCaptionR.Click
        ' Click on the right label reaches subscribers only through CaptionRClick, raised with
        ' this control as sender.
        RaiseEvent CaptionRClick(Me, e)
    End Sub
    Private Sub LblCaptionR_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblCaptionR.MouseDown
        RaiseEvent CaptionRMouseDown(Me, e)
    End Sub
    Private Sub LblCaptionR_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblCaptionR.MouseMove
        RaiseEvent CaptionRMouseMove(Me, e)
    End Sub
    Private Sub LblCaptionR_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles LblCaptionR.MouseUp
        ' Same as the left MouseUp: the mouse data travels inside an EventArgs-typed parameter and
        ' needs a cast to read.
        RaiseEvent CaptionRMouseUp(Me, e)
    End Sub
    Private Sub LblCaptionR_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblCaptionR.MouseEnter
        RaiseEvent CaptionRMouseEnter(Me, e)
    End Sub
    Private Sub LblCaptionR_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LblCaptionR.MouseLeave
        RaiseEvent CaptionRMouseLeave(Me, e)
    End Sub
#End Region
End Class
