''' <summary>
''' Wraps a WinForms TrackBar between two caption labels inherited from CtlBaseWithCaption, and
''' passes the slider's range, ticks and value straight through as properties. SetSize places the
''' three children side by side at the control's full height. It runs from the constructor and on
''' every Layout, Resize, SizeChanged and FontChanged event. When the slider moves, its value is
''' written as text into the left or right caption chosen by ValueDisplayPosition, then re-raised as
''' this control's ValueChanged.
''' </summary>
Public Class CtlTrackBar
    Inherits CtlBaseWithCaption

    Public Event ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Defaults to Right, the enum's zero member, so a new control shows the value in the right
    ''' caption.
    ''' </summary>
    Private _ValueDisplayPosition As ValueDisplayPositionEnum

    Public Enum ValueDisplayPositionEnum
        Right
        Left
    End Enum
    Public Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()
        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        SetSize()
    End Sub

    Public Property Value() As Integer
        Get
            Return TrackBar1.Value
        End Get
        Set(ByVal Newvalue As Integer)
            ' TrackBar throws ArgumentOutOfRangeException for values outside Minimum..Maximum, so
            ' set the range before the value.
            TrackBar1.Value = Newvalue
        End Set
    End Property
    Public Property Maximum() As Integer
        Get
            Return TrackBar1.Maximum
        End Get
        Set(ByVal Newvalue As Integer)
            TrackBar1.Maximum = Newvalue
        End Set
    End Property
    Public Property Minimum() As Integer
        Get
            Return TrackBar1.Minimum
        End Get
        Set(ByVal Newvalue As Integer)
            TrackBar1.Minimum = Newvalue
        End Set
    End Property
    Public Property TickFrequency() As Integer
        Get
            Return TrackBar1.TickFrequency
        End Get
        Set(ByVal Newvalue As Integer)
            TrackBar1.TickFrequency = Newvalue
        End Set
    End Property
    Public Property TickStyle() As System.Windows.Forms.TickStyle
        Get
            Return TrackBar1.TickStyle
        End Get
        Set(ByVal Newvalue As System.Windows.Forms.TickStyle)
            TrackBar1.TickStyle = Newvalue
        End Set
    End Property
    Public Property ValueDisplayPosition() As ValueDisplayPositionEnum
        Get
            Return _ValueDisplayPosition
        End Get
        Set(ByVal value As ValueDisplayPositionEnum)
            ' Only stored here: the value moves to the new side on the next slider change, and the
            ' old caption keeps its text.
            _ValueDisplayPosition = value
        End Set
    End Property
    Private Sub SetSize()
        TrackBar1.Height = Me.Height
        LblCaptionL.Height = Me.Height
        LblCaptionR.Height = Me.Height
        LblCaptionL.Left = 0
        LblCaptionL.Top = 0
        LblCaptionR.Top = 0

        ' Example: control width 300, left label 50 and right label 40 give the slider left 50 and
        ' width 210, and the right label left 260.
        TrackBar1.Left = LblCaptionL.Width
        TrackBar1.Top = 0
        TrackBar1.Width = Me.Width - LblCaptionL.Width - LblCaptionR.Width

        LblCaptionR.Left = TrackBar1.Left + TrackBar1.Width
    End Sub

    Private Sub CtlTrackBar_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        SetSize()
    End Sub

    Private Sub CtlTrackBar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        SetSize()
    End Sub

    Private Sub CtlTrackBar_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        SetSize()
    End Sub

    Private Sub CtlTrackBar_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        SetSize()
    End Sub

    Private Sub TrackBar1_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrackBar1.ValueChanged
        If ValueDisplayPosition = ValueDisplayPositionEnum.Left Then
            CaptionL = CStr(Value)
        ElseIf ValueDisplayPosition = ValueDisplayPositionEnum.Right Then
            CaptionR = CStr(Value)
        End If
        ' The sender passed on is the inner TrackBar, not this control.
        RaiseEvent ValueChanged(sender, e)
    End Sub
End Class
