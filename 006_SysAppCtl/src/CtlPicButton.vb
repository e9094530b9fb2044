' A picture button control that stacks three picture boxes and shows one at a time: a full-size
' hover box (PictureBox1), a normal-size box centered inside it (PictureBox2), and a full-size box
' for the clicked image (PictureBox3). The mouse handlers only set the flags m_IsShowBigPicture,
' m_IsClicked and m_IsMouseDown and swap boxes, and TmrIsShowBigPicture reads those flags on each
' tick to settle which box stays visible. A click toggles Checked, which holds a value only while
' CheckMode is on and raises CheckedEvent when it changes. SetControlLocal keeps the picture area
' square above an optional caption and re-centers the boxes after any size change.
Option Explicit On 

Imports System.Drawing

Public Class CtlPicButton

    Private m_ToolTip As String
    Private m_IsShowBigPicture As Boolean
    Private m_Checked As Boolean
    Private m_IsClicked As Boolean
    Private m_IsMouseDown As Boolean
    Public Event CheckedEvent(ByVal sender As Object, ByVal checked As Boolean)

    Public Property SizeMode() As PictureBoxSizeMode
        Get
            Return PictureBox1.SizeMode
        End Get
        Set(ByVal Value As PictureBoxSizeMode)
        End Set
    End Property

    Public Property IsShowClickedImage() As Boolean
        Get
            Return _IsShowClickedImage
        End Get
        Set(ByVal value As Boolean)
            _IsShowClickedImage = value
        End Set
    End Property
    Private _IsShowClickedImage As Boolean

    Public Property IsShowCaption() As Boolean
        Get
            Return Label1.Visible
        End Get
        Set(ByVal value As Boolean)
            Label1.Visible() = value
            SetControlLocal()
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return Label1.Text
        End Get
        Set(ByVal value As String)
            Label1.Text = value
        End Set
    End Property

    Public Property CheckMode() As Boolean
        Set(ByVal value As Boolean)
            _CheckMode = value
        End Set
        Get
            Return _CheckMode
        End Get
    End Property
    Private _CheckMode As Boolean = False

    Public Property Checked() As Boolean
        Get
            ' Reads False whenever CheckMode is off, even if m_Checked still holds True from
            ' before CheckMode was turned off.
            Return IIf(CheckMode, m_Checked, False)
        End Get
        Set(ByVal Value As Boolean)
            ' With CheckMode off the stored state is forced to False and CheckedEvent is not
            ' raised, even if m_Checked was True.
            If Not CheckMode Then
                m_Checked = False
                PictureBox1.BackColor = HighLightBackColor
                PictureBox2.BackColor = Color.Transparent
                Exit Property
            End If
            ' Back colors are reapplied even when the value is unchanged; unchecked, the hover box
            ' gets HighLightBackColor back.
            If Value Then
                PictureBox1.BackColor = CheckedBackColor
                PictureBox2.BackColor = CheckedBackColor
            Else
                PictureBox1.BackColor = HighLightBackColor
                PictureBox2.BackColor = Color.Transparent
            End If
            ' The event fires only on a real change, so setting the same value twice raises it
            ' once.
            If m_Checked <> Value Then
                m_Checked = Value
                RaiseEvent CheckedEvent(Me, m_Checked)
            End If
        End Set
    End Property

    Public Property ToolTip() As String
        Get
            Return m_ToolTip
        End Get
        Set(ByVal Value As String)
            m_ToolTip = Value
            TtToolTip.SetToolTip(PictureBox1, m_ToolTip)
            TtToolTip.SetToolTip(PictureBox2, m_ToolTip)
            TtToolTip.SetToolTip(Label1, m_ToolTip)
        End Set
    End Property

    Public Property NormalImageSize() As Integer
        Get
            Return PictureBox2.Width
        End Get
        Set(ByVal Value As Integer)
            ' The normal box is kept square, and SetControlLocal then shrinks it to fit the
            ' picture area and centers it.
            PictureBox2.Size = New Size(Value, Value)
            SetControlLocal()
        End Set
    End Property

    Public Property Image() As Image
        Set(ByVal Value As Image)
            PictureBox1.Image = Value
            PictureBox2.Image = Value
        End Set
        Get
            Return PictureBox1.Image
        End Get
    End Property

    Public Property ImageForClicked() As Image
        Set(ByVal Value As Image)
            PictureBox3.Image = Value
        End Set
        Get
            Return PictureBox3.Image
        End Get
    End Property

    Public Property HighLightImage() As Image
        Set(ByVal Value As Image)
            _HighLightImage = Value
        End Set
        Get
            Return _HighLightImage
        End Get
    End Property
    Private _HighLightImage As Image

    Public Property HighLightBackColor() As Color
        Set(ByVal Value As Color)
            _HighLightBackColor = Value
            ' The color is applied to the hover box at once, and the Checked setter puts it back
            ' whenever the button is unchecked.
            PictureBox1.BackColor = Value
        End Set
        Get
            Return _HighLightBackColor
        End Get
    End Property
    Private _HighLightBackColor As Color = Color.Transparent

    Public Property CheckedBackColor() As Color
        Set(ByVal Value As Color)
            _CheckedBackColor = Value
        End Set
        Get
            Return _CheckedBackColor
        End Get
    End Property
    Private _CheckedBackColor As Color

    Public Property Index() As Integer
        Set(ByVal Value As Integer)
            _Index = Value
        End Set
        Get
            Return _Index
        End Get
    End Property
    Private _Index As Integer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        m_IsShowBigPicture = False
        PictureBox1.Parent = Me
        PictureBox2.Parent = Me
        PictureBox3.Parent = Me
        ' The parts fill the button exactly; with their margins (which Mono counts) an AutoSize
        ' button's preferred size outgrew it on every layout.
        For Each part As Control In Controls
            part.Margin = Padding.Empty
        Next
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click, PictureBox2.Click, PictureBox3.Click
        ' The toggle runs before OnClick, so Click subscribers see the new value. With CheckMode
        ' off, Not Checked is True, but the setter forces False, so only the back colors are
        ' reset.
        Checked = Not Checked
        If Not IsShowClickedImage Then
            MyBase.OnClick(e)
            Return
        End If
        ' m_IsClicked stops MouseEnter from replacing the clicked image. The timer's first tick,
        ' about 200 ms later, shows the hover box again if the pointer is still over the button.
        m_IsClicked = True
        m_IsShowBigPicture = True
        PictureBox3.Visible() = True
        PictureBox3.BringToFront()

        PictureBox1.Visible() = False
        PictureBox2.Visible() = False

        TmrIsShowBigPicture.Interval = 200
        TmrIsShowBigPicture.Enabled = True
        MyBase.OnClick(e)
    End Sub

    Private Sub PictureBox1_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseClick, PictureBox2.MouseClick, PictureBox3.MouseClick
        MyBase.OnMouseClick(e)
    End Sub

    Private Sub PictureBox1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseLeave, PictureBox2.MouseLeave, PictureBox3.MouseLeave
        MyBase.OnMouseLeave(e)
        ' Only the flag is cleared here. The switch back to the normal box waits for the next
        ' timer tick.
        m_IsShowBigPicture = False
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
    End Sub

    Private Sub PictureBox1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.MouseEnter, PictureBox2.MouseEnter, PictureBox3.MouseEnter
        MyBase.OnMouseEnter(e)
        m_IsShowBigPicture = True
        ' While a click is still showing its image, entering the button does not switch to the
        ' hover box.
        If m_IsClicked Then Return
        PictureBox1.Visible() = True
        PictureBox1.BringToFront()
        PictureBox2.Visible() = False
        PictureBox3.Visible() = False

        ' The timer keeps running while the pointer stays over the button, and each tick shows the
        ' hover box again. It is disabled only after MouseLeave clears the flag.
        TmrIsShowBigPicture.Interval = 100
        TmrIsShowBigPicture.Enabled = True
    End Sub
    Private Sub TmrIsShowBigPicture_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TmrIsShowBigPicture.Tick
        ' While the button is held down, ticks change nothing, so the clicked image stays until
        ' MouseUp.
        If m_IsMouseDown Then Return

        ' This is the only place that stops the timer and clears m_IsClicked, so a click ends only
        ' after the pointer has left.
        If Not m_IsShowBigPicture Then
            TmrIsShowBigPicture.Enabled = False
            m_IsClicked = False
            PictureBox2.Visible() = True
            PictureBox2.BringToFront()
            PictureBox1.Visible() = False
            PictureBox3.Visible() = False
            Return
        End If
        PictureBox1.Visible() = True
        PictureBox1.BringToFront()
        PictureBox2.Visible() = False
        PictureBox3.Visible() = False
    End Sub

    Private Sub CtlPicButton_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        SetControlLocal()
    End Sub

    Private Sub SetControlLocal()
        ' Unhooked because the Height and Width changes below would raise Resize and call this
        ' method again. It is re-added at the end.
        RemoveHandler Resize, AddressOf CtlPicButton_Resize
        PictureBox1.Left = 0
        PictureBox1.Top = 0
        If Label1.Visible Then
            ' Example: Width 48 and a caption 13 high give Height 61, a 48x48 picture area, and
            ' the caption placed at Top 48.
            Me.Height = Me.Width + Label1.Height
            PictureBox1.Width = Me.Width
            PictureBox1.Height = Me.Height - Label1.Height
            Label1.Top = PictureBox1.Height
            Label1.Left = 0
            Label1.Width = Me.Width
        Else
            Me.Height = Me.Width
            PictureBox1.Width = Me.Width
            PictureBox1.Height = Me.Width
        End If
        ' Both sides are compared against the width because the picture area is square.
        If PictureBox2.Width > PictureBox1.Width OrElse _
        PictureBox2.Height > PictureBox1.Width Then
            PictureBox2.Width = PictureBox1.Width
            PictureBox2.Height = PictureBox1.Width
        End If
        ' The division gives a Double, which is rounded to even when assigned. Example: a picture
        ' area 48 wide and a normal box 33 wide give (48-33)/2 = 7.5, so Left is 8.
        PictureBox2.Left = (PictureBox1.Width - PictureBox2.Width) / 2
        PictureBox2.Top = (PictureBox1.Height - PictureBox2.Height) / 2
        ' The clicked-image box covers exactly the hover box's area.
        PictureBox3.Size = PictureBox1.Size
        PictureBox3.Location = PictureBox1.Location
        AddHandler Resize, AddressOf CtlPicButton_Resize
    End Sub

    Private Sub PictureBox1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown, PictureBox2.MouseDown, PictureBox3.MouseDown
        If Not IsShowClickedImage Then
            MyBase.OnMouseDown(e)
            Return
        End If
        ' The guard stops a second MouseDown before MouseUp from repeating the swap.
        If Not m_IsMouseDown Then
            m_IsClicked = True
            m_IsMouseDown = True
            PictureBox3.Visible() = True
            PictureBox3.BringToFront()
            PictureBox1.Visible() = False
            PictureBox2.Visible() = False
        End If
        MyBase.OnMouseDown(e)
    End Sub

    Private Sub PictureBox1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp, PictureBox2.MouseUp, PictureBox3.MouseUp
        If Not IsShowClickedImage Then
            MyBase.OnMouseUp(e)
            Return
        End If
        If m_IsMouseDown Then
            m_IsMouseDown = False
            ' MouseUp shows the normal box directly. If the timer is still running, its next tick
            ' picks a box from m_IsShowBigPicture.
            PictureBox2.Visible() = True
            PictureBox2.BringToFront()
            PictureBox1.Visible() = False
            PictureBox3.Visible() = False
        End If
        MyBase.OnMouseUp(e)
    End Sub
End Class
