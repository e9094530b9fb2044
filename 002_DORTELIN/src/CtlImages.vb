''' <summary>
''' Holds a fixed set of 64 picture controls and tracks which of them are selected. It lays out the
''' first ImageCount of them as a square grid, or in maximum mode shows only the selected one,
''' filling the whole area. Clicking a child makes it the only selection, while a Ctrl-click adds it
''' to the selection without moving SelectedImageIndex. Either way, ImageSelected reports the
''' current index, and stitch requests from any child are passed on unchanged.
''' </summary>
Public Class CtlImages
    Public Event ImageSelected(index As Integer)
    Public Event StitchButtonClickEvent(index As Integer)

    Public Property ImageCount As Integer
        Get
            Return m_ImageCount
        End Get
        Set(value As Integer)
            m_ImageCount = value
            ArrayImages()
        End Set
    End Property
    Private m_ImageCount As Integer

    Public ReadOnly Property Images As CtlImage()
        Get
            Return m_Images
        End Get
    End Property
    ''' <summary>
    ''' An upper bound of 63 gives 64 slots, matching the largest grid count of 64; Init fills every
    ''' slot before any layout runs.
    ''' </summary>
    Private m_Images(63) As CtlImage

    Public ReadOnly Property SelectedImages As CtlImage()
        Get
            Dim list As New List(Of CtlImage)
            For Each img In m_Images
                If img.Selected = True Then
                    list.Add(img)
                End If
            Next
            Return list.ToArray
        End Get
    End Property

    Public Property SelectedImageIndex As Integer
        Get
            Return m_SelectedImageIndex
        End Get
        Set(value As Integer)
            'Clear selected flag for all other image
            Dim selectedImgs As CtlImage() = SelectedImages
            For Each img In selectedImgs
                img.Selected = False
            Next

            m_SelectedImageIndex = value
            ' Clearing all selections first and then marking the new slot leaves exactly one image
            ' highlighted. An index outside 0 to 63 makes SelectedImage throw.
            SelectedImage.Selected = True
        End Set
    End Property
    Private m_SelectedImageIndex As Integer

    Public ReadOnly Property SelectedImage As CtlImage
        Get
            Return m_Images(m_SelectedImageIndex)
        End Get
    End Property

    Public Property MaxinumImageMode As Boolean
        Get
            Return _MaxinumImageMode
        End Get
        Set(ByVal value As Boolean)
            ' Setting the mode does not lay the slots out again; the change shows only on the next
            ' ArrayImages call, for example from a resize or an ImageCount change.
            _MaxinumImageMode = value
        End Set
    End Property
    Private _MaxinumImageMode As Boolean

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Init()
    End Sub

    Private Sub Init()

        For i As Integer = 0 To 63
            m_Images(i) = New CtlImage()
            m_Images(i).Init()
            m_Images(i).SetImageIndex(i)
            Me.Controls.Add(m_Images(i))

            AddHandler m_Images(i).Click, AddressOf ctlImage_Click
            AddHandler m_Images(i).StitchButtonClickEvent, AddressOf ctlImage_StitchButtonClickEvent
        Next

        ' Setting ImageCount already runs ArrayImages, before MaxinumImageMode is set; the
        ' explicit call below lays the slots out again once both values are in place.
        Me.ImageCount = 4
        Me.MaxinumImageMode = False

        ArrayImages()
    End Sub

    Public Sub ArrayImages()
        Dim width As Integer = Me.Width - 3
        Dim height As Integer = Me.Height - 3

        ' Hides every slot first, so slots beyond ImageCount stay hidden. In maximum mode, only
        ' the selected slot is shown, sized to the whole area less 3 pixels.
        For Each img In m_Images
            If Me.MaxinumImageMode = True AndAlso img.ImageIndex = Me.SelectedImageIndex Then
                Dim imgWidth As Integer = width
                Dim imgHeight As Integer = height

                img.SetBounds(0, 0, imgWidth, imgHeight)
                img.Visible = True
            Else
                img.Visible = False
            End If
        Next

        If Me.MaxinumImageMode = True Then
            Exit Sub
        End If

        Select Case Me.ImageCount
            Case 1
                Dim imgWidth As Integer = width
                Dim imgHeight As Integer = height

                m_Images(0).SetBounds(0, 0, imgWidth, imgHeight)
                m_Images(0).Visible = True
            ' Only 1 and these perfect squares are laid out; any other count leaves every slot
            ' hidden. For example, Width 403, Height 303 and a count of 4 give a 400 by 300 area,
            ' grid 2 and cells 199 by 149, and slot 3 (row 1, column 1) sits at 200, 150, where
            ' the added j and i leave a one-pixel gap between cells.
            Case 4, 9, 16, 25, 36, 64
                Dim grid As Integer = CInt(Math.Sqrt(Me.ImageCount))
                Dim imgWidth As Integer = (width - grid) \ grid
                Dim imgHeight As Integer = (height - grid) \ grid
                For i As Integer = 0 To grid - 1
                    For j As Integer = 0 To grid - 1
                        m_Images(grid * i + j).SetBounds(imgWidth * j + j, imgHeight * i + i, imgWidth, imgHeight)
                        m_Images(grid * i + j).Visible = True
                    Next
                Next
        End Select

        ' Pulls the selection back inside the shown slots when ImageCount shrinks; going from 16
        ' to 4, for example, moves index 10 to 3.
        If Me.SelectedImageIndex > Me.ImageCount - 1 Then
            Me.SelectedImageIndex = Me.ImageCount - 1
        End If
    End Sub

    Private Sub CtlImages_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ArrayImages()
    End Sub

    Public Sub LoadImage( _
            imageIndex As Integer, _
            image As Image)
        m_Images(imageIndex).Image = image
    End Sub

    Public Sub LoadImage( _
        imageIndex As Integer, _
        filename As String)
        ' Works like the Image overload but loads from a path; the CtlImage setter disposes the
        ' image that was in that slot.
        m_Images(imageIndex).Image = Drawing.Image.FromFile(filename)
    End Sub

    Public Sub OpenFile(imageIndex As Integer)
        m_Images(imageIndex).OpenFile()
    End Sub

    Private Sub ctlImage_Click(sender As Object, e As EventArgs)
        Dim img As CtlImage = CType(sender, CtlImage)
        img.Selected = True

        ' The exact comparison means only Ctrl pressed alone counts. With it, the clicked slot
        ' joins the selection and SelectedImageIndex keeps its old value; otherwise the setter
        ' clears the other selections and selects only this one.
        If Control.ModifierKeys <> Keys.Control Then
            Me.SelectedImageIndex = img.ImageIndex
        End If

        RaiseEvent ImageSelected(Me.SelectedImageIndex)
    End Sub

    Private Sub ctlImage_StitchButtonClickEvent(index As Integer)
        RaiseEvent StitchButtonClickEvent(index)
    End Sub
End Class
