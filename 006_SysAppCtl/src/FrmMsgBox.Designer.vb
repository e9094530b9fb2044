<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMsgBox
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.PicIcon = New System.Windows.Forms.PictureBox()
        Me.LblPrompt = New System.Windows.Forms.Label()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.TmrAutoClose = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PicIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicIcon
        '
        Me.PicIcon.Location = New System.Drawing.Point(12, 12)
        Me.PicIcon.Name = "PicIcon"
        Me.PicIcon.Size = New System.Drawing.Size(32, 32)
        Me.PicIcon.TabIndex = 0
        Me.PicIcon.TabStop = False
        Me.PicIcon.Visible = False
        '
        'LblPrompt
        '
        Me.LblPrompt.Location = New System.Drawing.Point(56, 12)
        Me.LblPrompt.Name = "LblPrompt"
        Me.LblPrompt.Size = New System.Drawing.Size(260, 32)
        Me.LblPrompt.TabIndex = 1
        Me.LblPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblPrompt.UseMnemonic = False
        '
        'BtnOK
        '
        Me.BtnOK.Location = New System.Drawing.Point(160, 60)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(75, 25)
        Me.BtnOK.TabIndex = 2
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = True
        '
        'BtnCancel
        '
        Me.BtnCancel.Location = New System.Drawing.Point(241, 60)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(75, 25)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "No"
        Me.BtnCancel.UseVisualStyleBackColor = True
        '
        'TmrAutoClose
        '
        Me.TmrAutoClose.Interval = 1500
        '
        'FrmMsgBox
        '
        Me.AcceptButton = Me.BtnOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(328, 97)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.LblPrompt)
        Me.Controls.Add(Me.PicIcon)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMsgBox"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.PicIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PicIcon As System.Windows.Forms.PictureBox
    Friend WithEvents LblPrompt As System.Windows.Forms.Label
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents TmrAutoClose As System.Windows.Forms.Timer

End Class
