' A captioned combo box control places an inner ComboBox (Cbo) between a left and a right caption
' label, and lays a TextBox (Txt) over it that takes its place while the control is read-only.
' SetSize rebuilds the layout on construction, load, layout, resize and font changes, so Cbo fills
' whatever width the two captions leave. Items are ListItem objects carrying Text and Value, and
' FillData, AddItem and the Selected* properties find items by value or by text. Events from Cbo
' and Txt are raised again as this control's own events, and Cbo's text is copied into Txt so the
' read-only view always shows the current text. Option Compare Text makes the string = comparisons
' used in these lookups case-insensitive.
Option Compare Text
Imports System.Web.UI.WebControls
Imports SysUtility
Public Class CtlComboBox
    Inherits CtlBaseWithCaption

    Public Event ReadOnlyChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DropDown(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DropDownClosed(ByVal sender As Object, ByVal e As EventArgs)
    Public Event DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs)
    Public Event MeasureItem(ByVal sender As Object, ByVal e As MeasureItemEventArgs)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Browsable(True)> Public Shadows Event Click(ByVal sender As Object, ByVal e As EventArgs)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Browsable(True)> Public Shadows Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Browsable(True)> Public Shadows Event GotFocus(ByVal sender As Object, ByVal e As EventArgs)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Browsable(True)> Public Shadows Event LostFocus(ByVal sender As Object, ByVal e As EventArgs)

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Browsable(True)> Public Shadows Event KeyDown(ByVal sender As Object, ByVal e As EventArgs)

    ''' <summary>
    ''' Height follows Cbo.Height because the ComboBox sizes its own height from the font. Example:
    ''' width 250 with captions 60 and 40 wide gives Cbo Left 60 and Width 150, and the right
    ''' caption then starts at 210. The drop-down width is copied only when Cbo's width is positive,
    ''' because narrow captions can leave zero or negative room.
    ''' </summary>
    Private Sub SetSize()
        Me.Height = Me.Cbo.Height

        Me.LblCaptionL.Left = 0
        Me.LblCaptionL.Top = 0
        Me.Cbo.Top = 0
        Me.Cbo.Left = Me.LblCaptionL.Width

        Me.Cbo.Width = Me.Width - Me.LblCaptionL.Width - Me.LblCaptionR.Width
        Me.LblCaptionR.Left = Me.Cbo.Left + Me.Cbo.Width

        Me.LblCaptionL.Height = Me.Cbo.Height
        Me.LblCaptionR.Height = Me.LblCaptionL.Height

        Me.LblCaptionL.TextAlign = ContentAlignment.MiddleRight
        Me.LblCaptionR.TextAlign = ContentAlignment.MiddleLeft

        If Me.Cbo.Width > 0 Then
            Me.DropDownWidth = Me.Cbo.Width
        End If
    End Sub

    ''' <summary>
    ''' A font change alters Cbo's height, so the captions and overall height must be recomputed.
    ''' </summary>
    Private Sub CtlComboBox_FontChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FontChanged
        Me.SetSize()
    End Sub

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible),
    System.ComponentModel.Browsable(True),
    System.ComponentModel.Description("Text.")> Public Overrides Property Text As String
        Get
            Return Cbo.Text
        End Get
        Set(value As String)
            Cbo.Text = value
        End Set
    End Property

    Public ReadOnly Property Items As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            Return Cbo.Items
        End Get
    End Property

    Public Property SelectedItem As ListItem
        Get
            Return Cbo.SelectedItem
        End Get
        Set(ByVal value As ListItem)
            Cbo.SelectedItem = value
        End Set
    End Property

    ''' <summary>
    ''' An index of -1 appends the item, and any other index inserts it there, shifting the later
    ''' items down. ListItem.ToString returns Text, so Text is what the combo displays.
    ''' </summary>
    Public Sub AddItem(ByVal text As String, ByVal value As String, Optional ByVal index As Integer = -1)
        Dim li As New ListItem
        li.Text = text
        li.Value = value
        If index = -1 Then
            Cbo.Items.Add(li)
        Else
            Cbo.Items.Insert(index, li)
        End If
    End Sub

    ''' <summary>
    ''' Only the first item with a matching Value is changed, and nothing happens when none matches.
    ''' Assigning the item back into Cbo.Items makes the combo refresh its displayed text, which
    ''' changing the object's Text alone does not do.
    ''' </summary>
    Public Sub UpdateItemText(ByVal value As String, ByVal text As String)
        Dim li As ListItem
        For i As Integer = 0 To Cbo.Items.Count - 1
            li = TryCast(Cbo.Items(i), ListItem)
            If li IsNot Nothing AndAlso li.Value = value Then
                li.Text = text
                Cbo.Items(i) = li
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each call replaces the whole list, adding rows in table order after passing both column
    ''' values through clsUtility.DBStr2Disp. Afterwards the first item is selected, which raises
    ''' SelectedIndexChanged. An empty table leaves the list empty with no selection.
    ''' </summary>
    Public Sub FillData(ByVal dt As DataTable, ByVal textColName As String, ByVal valueColName As String)
        Me.Items.Clear()
        For Each dr As DataRow In dt.Rows
            Me.AddItem(
                clsUtility.DBStr2Disp(dr(textColName)),
                clsUtility.DBStr2Disp(dr(valueColName)))
        Next
        If Me.Items.Count > 0 Then
            Me.SelectedIndex = 0
        End If
    End Sub

    Public Property SelectedValue As String
        Get
            ' With no selection the cast gives Nothing and reading Value throws, so the catch
            ' returns an empty string. The same happens when the selected item is not a ListItem.
            Try
                Dim li As New ListItem
                li = CType(Cbo.SelectedItem, ListItem)
                Return li.Value
            Catch ex As Exception
                Return ""
            End Try
        End Get
        Set(ByVal value As String)
            ' Selects the first item whose Value matches. When no item matches, the current
            ' selection is left unchanged.
            For Each li As ListItem In Cbo.Items
                If li.Value = value Then
                    Me.SelectedItem = li
                    Exit For
                End If
            Next
        End Set
    End Property

    Public Property SelectedText As String
        Get
            ' TryCast gives Nothing for a selected item that is not a ListItem, so reading Text
            ' throws and the catch falls back to that item's ToString. It returns an empty string
            ' only when nothing is selected.
            Try
                Dim li As New ListItem
                li = TryCast(Cbo.SelectedItem, ListItem)
                Return li.Text
            Catch ex As Exception
                If Cbo.SelectedItem Is Nothing Then
                    Return ""
                Else
                    Return Cbo.SelectedItem.ToString
                End If
            End Try
        End Get
        Set(ByVal value As String)
            ' Matches on the displayed Text rather than Value, stops at the first hit, and leaves
            ' the selection unchanged when nothing matches.
            For Each li As ListItem In Cbo.Items
                If li.Text = value Then
                    Me.SelectedItem = li
                    Exit For
                End If
            Next
        End Set
    End Property

    Public Property SelectedIndex As Integer
        Get
            Return Cbo.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            Cbo.SelectedIndex = value
        End Set
    End Property

    Public Property DrawMode As System.Windows.Forms.DrawMode
        Get
            Return Cbo.DrawMode
        End Get
        Set(ByVal value As System.Windows.Forms.DrawMode)
            Cbo.DrawMode = value
        End Set
    End Property

    Public Property DroppedDown As Boolean
        Get
            Return Cbo.DroppedDown
        End Get
        Set(ByVal value As Boolean)
            ' Requests to open the list are ignored while read-only, because Cbo is hidden then.
            If Me.IsReadOnly = False Then
                Cbo.DroppedDown = value
            End If
        End Set
    End Property

    Public Property DropDownWidth As Integer
        Get
            Return Cbo.DropDownWidth
        End Get
        Set(ByVal value As Integer)
            Cbo.DropDownWidth = value
        End Set
    End Property

    Public Property DropDownHeight As Integer
        Get
            Return Cbo.DropDownHeight
        End Get
        Set(value As Integer)
            Cbo.DropDownHeight = value
        End Set
    End Property

    Public Property ItemHeight As Integer
        Get
            Return Cbo.ItemHeight
        End Get
        Set(value As Integer)
            Cbo.ItemHeight = value
        End Set
    End Property

    Public Property DropDownStyle As ComboBoxStyle
        Get
            Return Cbo.DropDownStyle
        End Get
        Set(value As ComboBoxStyle)
            Cbo.DropDownStyle = value
        End Set
    End Property

    Public Property MaxDropDownItems As Integer
        Get
            Return Cbo.MaxDropDownItems
        End Get
        Set(value As Integer)
            Cbo.MaxDropDownItems = value
        End Set
    End Property

    ''' <summary>
    ''' The read-only state is kept in Txt.ReadOnly rather than in a separate field. Setting it to
    ''' True shows Txt over the hidden Cbo with the caption label's background colour. Setting it to
    ''' False hides Txt and shows Cbo again, and Txt's background goes back to white.
    ''' </summary>
    Public Property IsReadOnly As Boolean
        Get
            Return Txt.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            Txt.ReadOnly = value
            Txt.Visible = value
            Cbo.Visible = Not value
            If value = True Then
                Txt.BackColor = LblCaptionL.BackColor
            Else
                Txt.BackColor = Color.White
            End If
        End Set
    End Property

    Public Sub BeginUpdate()
        Cbo.BeginUpdate()
    End Sub

    Public Sub EndUpdate()
        Cbo.EndUpdate()
    End Sub

#Region "自動產生"

    ''' <summary>
    ''' Init sets the width to 250 before SetSize so that the first layout divides that width
    ''' between the captions and Cbo.
    ''' </summary>
    Sub New()

        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        Init()
        SetSize()
    End Sub

    Private Sub Init()
        Me.Width = 250
    End Sub

    Private Sub CtlComboBox_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout
        SetSize()
    End Sub

    Private Sub CtlComboBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetSize()
    End Sub

    Private Sub CtlComboBox_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        SetSize()
    End Sub

#End Region

    Private Sub Cbo_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo.DropDown
        RaiseEvent DropDown(sender, e)
    End Sub

    Private Sub Cbo_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo.DropDownClosed
        RaiseEvent DropDownClosed(sender, e)
    End Sub

    ''' <summary>
    ''' Focus events from both Cbo and Txt come here, so the focus highlight works in either mode.
    ''' Gaining focus applies the HighlightFocused setting, and losing focus passes False.
    ''' </summary>
    Private Sub Cbo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo.GotFocus, Txt.GotFocus
        Me.SetHighlightFocused(Me.HighlightFocused)
        RaiseEvent GotFocus(sender, e)
    End Sub

    Private Sub Cbo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Cbo.KeyDown
        ' Ctrl+A selects all the text in the editable part of the combo before the key is passed
        ' on to handlers.
        If e.Control = True AndAlso e.KeyCode = Keys.A Then
            Cbo.SelectAll()
        End If
        RaiseEvent KeyDown(sender, e)
    End Sub

    Private Sub Cbo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo.LostFocus, Txt.LostFocus
        Me.SetHighlightFocused(False)
        RaiseEvent LostFocus(sender, e)
    End Sub

    Private Sub Cbo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo.SelectedIndexChanged
        RaiseEvent SelectedIndexChanged(sender, e)
    End Sub

    Private Sub Cbo_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo.SizeChanged
        ' Keeps Txt exactly over Cbo so that switching read-only on or off does not move anything.
        ' The Nothing check guards against Txt not yet existing when this runs.
        If Not Txt Is Nothing Then
            Txt.Left = Cbo.Left
            Txt.Top = Cbo.Top
            Txt.Width = Cbo.Width
            Txt.Height = Cbo.Height
        End If
    End Sub

    ''' <summary>
    ''' The copy goes one way only, from Cbo to Txt, so the read-only view shows the combo's current
    ''' text. Typing into Txt is not copied back.
    ''' </summary>
    Private Sub Txt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cbo.TextChanged
        Txt.Text = Cbo.Text
    End Sub

    Private Sub Txt_ReadOnlyChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Txt.ReadOnlyChanged
        RaiseEvent ReadOnlyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' DrawItem and MeasureItem are raised again with Cbo as the sender so handlers can reach the
    ''' combo's items and settings. They fire only when DrawMode is an owner-draw mode.
    ''' </summary>
    Private Sub Txt_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Cbo.DrawItem
        RaiseEvent DrawItem(Cbo, e)
    End Sub

    Private Sub Cbo_MeasureItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs) Handles Cbo.MeasureItem
        RaiseEvent MeasureItem(Cbo, e)
    End Sub

    ''' <summary>
    ''' Click is raised with Cbo as the sender, while MouseDown passes on the sender it received.
    ''' </summary>
    Private Sub Cbo_Click(sender As Object, e As EventArgs) Handles Cbo.Click
        RaiseEvent Click(Cbo, e)
    End Sub

    Private Sub Cbo_MouseDown(sender As Object, e As MouseEventArgs) Handles Cbo.MouseDown
        RaiseEvent MouseDown(sender, e)
    End Sub
End Class
