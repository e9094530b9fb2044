''' <summary>
''' FrmMain's image tool page: the CtlImages grid with a tile-count choice and a button that opens
''' picture files into the tiles, starting at the selected one.
''' </summary>
Public Class CtlImageTool

    ''' <summary>
    ''' The tile counts CtlImages can lay out.
    ''' </summary>
    Private ReadOnly m_ImageCounts As Integer() = {1, 4, 9, 16, 25, 36, 64}

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        For Each n In m_ImageCounts
            CCboImageCount.AddItem(CStr(n), CStr(n))
        Next
        CCboImageCount.SelectedValue = CStr(CtlImages1.ImageCount)
    End Sub

    ''' <summary>
    ''' No caller sets the texts, so they are taken when the page is first created on screen.
    ''' </summary>
    Private Sub CtlImageTool_Load(sender As Object, e As EventArgs) Handles Me.Load
        If G_LangWK Is Nothing Then Exit Sub
        CCboImageCount.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlimagetool").GetUnit("CCboImageCount").GetText
        BtnOpen.Text = G_LangWK.GetUnit("controls").GetUnit("ctlimagetool").GetUnit("BtnOpen").GetText
    End Sub

    ''' <summary>
    ''' Loads the files one per tile from the selected tile on, as far as the last of the 64 tiles,
    ''' and shows more tiles when the files reach past the ones shown. Returns how many were loaded.
    ''' </summary>
    Public Function OpenFiles(fileNames As String()) As Integer
        Dim index As Integer = CtlImages1.SelectedImageIndex
        Dim count As Integer = 0
        For Each f In fileNames
            If index + count > CtlImages1.Images.Length - 1 Then Exit For
            CtlImages1.Images(index + count).OpenFile(f)
            count += 1
        Next
        If index + count > CtlImages1.ImageCount Then
            ' The smallest grid that shows the last loaded tile, e.g. 6 tiles in use need 9.
            CCboImageCount.SelectedValue = CStr(Array.Find(m_ImageCounts, Function(n) n >= index + count))
        End If
        Return count
    End Function

    Private Sub CCboImageCount_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CCboImageCount.SelectedIndexChanged
        If CCboImageCount.SelectedValue <> "" Then
            CtlImages1.ImageCount = CInt(CCboImageCount.SelectedValue)
        End If
    End Sub

    Private Sub BtnOpen_Click(sender As Object, e As EventArgs) Handles BtnOpen.Click
        Dim openFileDialog As New OpenFileDialog()
        openFileDialog.Title = BtnOpen.Text
        openFileDialog.Filter = "Image Files|*.jpg;*.jpeg;*.jpe;*.jfif;*.bmp;*.gif;*.tif;*.tiff;*.png;*.ico|All Files|*.*"
        openFileDialog.Multiselect = True
        openFileDialog.RestoreDirectory = True
        If openFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Try
                OpenFiles(openFileDialog.FileNames)
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, BtnOpen.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub

End Class
