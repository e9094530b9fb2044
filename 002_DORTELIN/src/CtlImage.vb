''' <summary>
''' Shows one picture with four edge labels that mark it as selected, and loads that picture from
''' disk through a file dialog or from a path a caller gives. Every load goes through the Image
''' setter, which swaps the shown picture and disposes the one it replaces. Mouse, click and key
''' events from the inner picture box are raised again as this control's own events, and focus that
''' reaches the control is passed to the picture box. The stitch menu item reports the index stored
''' by SetImageIndex.
''' </summary>
Public Class CtlImage
    Public Event StitchButtonClickEvent(index As Integer)

    Public Property Image As Image
        Get
            Return PicImage.Image
        End Get
        Set(value As Image)
            Dim oldImage As Image = PicImage.Image
            PicImage.Image = value
            ' Disposes the replaced picture to free its resources, but skips this when the same
            ' object is assigned again, because that would dispose the picture now on screen.
            If oldImage IsNot Nothing AndAlso oldImage IsNot value Then oldImage.Dispose()
        End Set
    End Property

    Public Property FileName As String

    Public ReadOnly Property ImageIndex As Integer
        Get
            Return m_ImageIndex
        End Get
    End Property
    Private m_ImageIndex As Integer

    Public Property Selected As Boolean
        Get
            Return m_Selected
        End Get
        Set(value As Boolean)
            m_Selected = value
            SetSelectedFlag(m_Selected)
        End Set
    End Property
    Private m_Selected As Boolean

    Public Sub Init()
    End Sub

    Public Sub SetImageIndex(index As Integer)
        m_ImageIndex = index
    End Sub

    ''' <summary>
    ''' Showing all four edge labels draws the selection marker around the picture, and hiding them
    ''' removes it. This changes only the labels, so calling it directly leaves the Selected flag as
    ''' it was.
    ''' </summary>
    Public Sub SetSelectedFlag(selected As Boolean)
        LblLeft.Visible = selected
        LblRight.Visible = selected
        LblTop.Visible = selected
        LblBottom.Visible = selected
    End Sub


    Public Sub OpenFile()
        Dim openFileDialog As New OpenFileDialog()

        Dim filter As String = "BMP|*.bmp;*.dib"
        filter &= "|JPEG|*.jpg;*.jpeg;*.jpe;*.jfif"
        filter &= "|GIF|*.gif"
        filter &= "|TIFF|*.tif;*tiff"
        filter &= "|PNG|*.png"
        filter &= "|ICO|*.ico"
        filter &= "|HEIC|*.heic;*hif"
        filter &= "|WEBP|*.webp"
        filter &= "|All Image Files|*.jpg;*.jpeg;*.jpe;*.jfif;*.bmp;*.dib;*.gif;*.tif;*tiff;*.png;*.ico;*.heic;*hif;*.webp"
        filter &= "|All Files|*.*"

        openFileDialog.Title = TsmiOpen.Text
        openFileDialog.Filter = filter
        ' FilterIndex is one-based, so 9 picks the ninth pair, All Image Files, which follows the
        ' eight single-format entries.
        openFileDialog.FilterIndex = 9
        openFileDialog.RestoreDirectory = True

        If openFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Try
                ' FileName is set only after the load succeeds; if FromFile throws, the error is
                ' shown and both the picture and FileName stay as they were.
                OpenFile(openFileDialog.FileName)
                Me.FileName = openFileDialog.FileName
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, TsmiOpen.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Public Sub OpenFile(filename As String)
        ' Goes through the Image setter, so the previous picture is disposed; exceptions from
        ' FromFile for a missing or unreadable file reach the caller.
        Me.Image = Drawing.Image.FromFile(filename)
    End Sub

    Private Sub TsmiOpen_Click(sender As Object, e As EventArgs) Handles TsmiOpen.Click
        Dim openFileDialog As New OpenFileDialog()

        Dim filter As String = "BMP|*.bmp;*.dib"
        filter &= "|JPEG|*.jpg;*.jpeg;*.jpe;*.jfif"
        filter &= "|GIF|*.gif"
        filter &= "|TIFF|*.tif;*tiff"
        filter &= "|PNG|*.png"
        filter &= "|ICO|*.ico"
        filter &= "|HEIC|*.heic;*hif"
        filter &= "|WEBP|*.webp"
        filter &= "|All Image Files|*.jpg;*.jpeg;*.jpe;*.jfif;*.bmp;*.dib;*.gif;*.tif;*tiff;*.png;*.ico;*.heic;*hif;*.webp"
        filter &= "|All Files|*.*"

        openFileDialog.Title = TsmiOpen.Text
        openFileDialog.Filter = filter
        openFileDialog.FilterIndex = 9
        openFileDialog.RestoreDirectory = True

        If openFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Try
                ' Loads into a local first, so a failed load leaves both FileName and the current
                ' picture unchanged.
                Dim loadedImage As Image = Drawing.Image.FromFile(openFileDialog.FileName)
                Me.FileName = openFileDialog.FileName
                Me.Image = loadedImage
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, TsmiOpen.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

    Private Sub PicImage_Click(sender As Object, e As EventArgs) Handles PicImage.Click
        ' Re-raises the picture box's input events as this control's own, so handlers attached to
        ' the control, such as the container's Click handler, also see input that lands on the
        ' picture box.
        Me.OnClick(e)
    End Sub

    Private Sub PicImage_KeyDown(sender As Object, e As KeyEventArgs) Handles PicImage.KeyDown
        Me.OnKeyDown(e)
    End Sub

    Private Sub PicImage_MouseClick(sender As Object, e As MouseEventArgs) Handles PicImage.MouseClick
        Me.OnMouseClick(e)
    End Sub

    Private Sub PicImage_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles PicImage.MouseDoubleClick
        Me.OnMouseDoubleClick(e)
    End Sub

    Private Sub PicImage_MouseDown(sender As Object, e As MouseEventArgs) Handles PicImage.MouseDown
        Me.OnMouseDown(e)
    End Sub

    Private Sub PicImage_MouseUp(sender As Object, e As MouseEventArgs) Handles PicImage.MouseUp
        Me.OnMouseUp(e)
    End Sub

    Private Sub PicImage_MouseMove(sender As Object, e As MouseEventArgs) Handles PicImage.MouseMove
        Me.OnMouseMove(e)
    End Sub

    Private Sub CtlImage_GotFocus(sender As Object, e As EventArgs) Handles Me.GotFocus
        ' Passes focus to the picture box so that its KeyDown, forwarded above, receives the
        ' keystrokes meant for this control.
        PicImage.Focus()
    End Sub

    Private Sub TsmiStitch_Click(sender As Object, e As EventArgs) Handles TsmiStitch.Click
        ' Sends the index given by SetImageIndex so that a listener can tell which slot asked to
        ' stitch.
        RaiseEvent StitchButtonClickEvent(Me.ImageIndex)
    End Sub
End Class
