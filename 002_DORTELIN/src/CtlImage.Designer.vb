<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CtlImage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PicImage = New System.Windows.Forms.PictureBox()
        Me.CmsImage = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TsmiOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.LblLeft = New System.Windows.Forms.Label()
        Me.LblBottom = New System.Windows.Forms.Label()
        Me.LblRight = New System.Windows.Forms.Label()
        Me.LblTop = New System.Windows.Forms.Label()
        Me.TsmiStitch = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CmsImage.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicImage
        '
        Me.PicImage.BackColor = System.Drawing.Color.Black
        Me.PicImage.ContextMenuStrip = Me.CmsImage
        Me.PicImage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicImage.Location = New System.Drawing.Point(0, 0)
        Me.PicImage.Name = "PicImage"
        Me.PicImage.Size = New System.Drawing.Size(256, 256)
        Me.PicImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PicImage.TabIndex = 0
        Me.PicImage.TabStop = False
        '
        'CmsImage
        '
        Me.CmsImage.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiOpen, Me.TsmiStitch})
        Me.CmsImage.Name = "CmsImage"
        Me.CmsImage.Size = New System.Drawing.Size(101, 48)
        '
        'TsmiOpen
        '
        Me.TsmiOpen.Name = "TsmiOpen"
        Me.TsmiOpen.Size = New System.Drawing.Size(180, 22)
        Me.TsmiOpen.Text = "打开"
        '
        'LblLeft
        '
        Me.LblLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LblLeft.BackColor = System.Drawing.Color.Red
        Me.LblLeft.Location = New System.Drawing.Point(0, 0)
        Me.LblLeft.Name = "LblLeft"
        Me.LblLeft.Size = New System.Drawing.Size(2, 256)
        Me.LblLeft.TabIndex = 9
        Me.LblLeft.Visible = False
        '
        'LblBottom
        '
        Me.LblBottom.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblBottom.BackColor = System.Drawing.Color.Red
        Me.LblBottom.Location = New System.Drawing.Point(0, 254)
        Me.LblBottom.Name = "LblBottom"
        Me.LblBottom.Size = New System.Drawing.Size(256, 2)
        Me.LblBottom.TabIndex = 12
        Me.LblBottom.Visible = False
        '
        'LblRight
        '
        Me.LblRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblRight.BackColor = System.Drawing.Color.Red
        Me.LblRight.Location = New System.Drawing.Point(254, 0)
        Me.LblRight.Name = "LblRight"
        Me.LblRight.Size = New System.Drawing.Size(2, 256)
        Me.LblRight.TabIndex = 10
        Me.LblRight.Visible = False
        '
        'LblTop
        '
        Me.LblTop.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblTop.BackColor = System.Drawing.Color.Red
        Me.LblTop.Location = New System.Drawing.Point(0, 0)
        Me.LblTop.Name = "LblTop"
        Me.LblTop.Size = New System.Drawing.Size(256, 2)
        Me.LblTop.TabIndex = 11
        Me.LblTop.Visible = False
        '
        'TsmiStitch
        '
        Me.TsmiStitch.Name = "TsmiStitch"
        Me.TsmiStitch.Size = New System.Drawing.Size(100, 22)
        Me.TsmiStitch.Text = "拼接"
        '
        'CtlImage
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.LblLeft)
        Me.Controls.Add(Me.LblBottom)
        Me.Controls.Add(Me.LblRight)
        Me.Controls.Add(Me.LblTop)
        Me.Controls.Add(Me.PicImage)
        Me.Name = "CtlImage"
        Me.Size = New System.Drawing.Size(256, 256)
        CType(Me.PicImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CmsImage.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PicImage As System.Windows.Forms.PictureBox
    Friend WithEvents LblLeft As System.Windows.Forms.Label
    Friend WithEvents LblBottom As System.Windows.Forms.Label
    Friend WithEvents LblRight As System.Windows.Forms.Label
    Friend WithEvents LblTop As System.Windows.Forms.Label
    Friend WithEvents CmsImage As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TsmiOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiStitch As ToolStripMenuItem
End Class
