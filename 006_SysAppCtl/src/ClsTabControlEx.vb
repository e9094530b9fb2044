''' <summary>
''' Owner-draws tab captions: the constructor enables owner-draw mode, and DrawItem centers each
''' page's text in black within its tab rectangle.
''' </summary>
Public Class ClsTabControlEx
    Inherits TabControl
    Private tabArea As Rectangle
    Private tabTextArea As RectangleF

    Public Sub New()
        ' Without this mode the DrawItem handler is never raised.
        Me.DrawMode = TabDrawMode.OwnerDrawFixed
    End Sub

    Private Sub clsTabControlEx_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles MyBase.DrawItem
        tabArea = GetTabRect(e.Index)

        tabTextArea = GetTabRect(e.Index)
        Dim g As Graphics = e.Graphics
        Dim sf As New StringFormat
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Center
        Dim f As Font = Me.Font
        Dim b As New SolidBrush(Color.Black)
        ' Reads the title of the page being painted via sender.
        g.DrawString((TryCast(sender, TabControl)).TabPages(e.Index).Text, f, b, tabTextArea, sf)
        b.Dispose()
        sf.Dispose()
    End Sub
End Class
