Partial Class CtlMonitor
    Inherits System.Windows.Forms.UserControl

    Private WithEvents TsmiClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiCurrentIndex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiRecord As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TsmiCloseAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiOSDInfo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TmrMonitor As System.Windows.Forms.Timer
    Friend WithEvents PicRecFlag As System.Windows.Forms.PictureBox
    Friend WithEvents TsmiFullScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TmrRecord As System.Windows.Forms.Timer
    Friend WithEvents PlRecFlag As System.Windows.Forms.Panel
    Friend WithEvents LblRecText As System.Windows.Forms.Label
    Friend WithEvents PlButton As System.Windows.Forms.Panel
    Friend WithEvents LblRecord As System.Windows.Forms.Label
    Friend WithEvents ILstMonitor As System.Windows.Forms.ImageList
    Friend WithEvents LblPicture As System.Windows.Forms.Label
    Friend WithEvents TtMonitor As System.Windows.Forms.ToolTip
    Friend WithEvents PicMonitor As System.Windows.Forms.PictureBox
    Friend WithEvents TmrIsShowButton As System.Windows.Forms.Timer
    Friend WithEvents LblLeft As System.Windows.Forms.Label
    Friend WithEvents LblRight As System.Windows.Forms.Label
    Friend WithEvents LblTop As System.Windows.Forms.Label
    Friend WithEvents LblBottom As System.Windows.Forms.Label
    Friend WithEvents TsmiRotate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PicMonitor1 As System.Windows.Forms.PictureBox
    Friend WithEvents TmrRealPlay As System.Windows.Forms.Timer
    Friend WithEvents TmrDelayPreview As System.Windows.Forms.Timer
    Friend WithEvents LblCountBackwards As System.Windows.Forms.Label
    Friend WithEvents LblDelayText As System.Windows.Forms.Label
    Friend WithEvents LblOSDInfo As System.Windows.Forms.Label
    Friend WithEvents PlOSDInfoButton As System.Windows.Forms.Panel
    Friend WithEvents BtnOSDInfoOK As System.Windows.Forms.Button
    Friend WithEvents BtnOSDInfoCancel As System.Windows.Forms.Button
    Friend WithEvents TsmiRecordSaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblRecordSaveAs As System.Windows.Forms.Label
    Friend WithEvents PlPicture As System.Windows.Forms.Panel
    Friend WithEvents PlRecord As System.Windows.Forms.Panel
    Friend WithEvents PlRecordSaveAs As System.Windows.Forms.Panel
    Friend WithEvents PlOSDInfo As System.Windows.Forms.Panel
    Friend WithEvents PlRecSaveAsUI As System.Windows.Forms.Panel
    Friend WithEvents CTxtRecSaveAs As SysAppCtl.CtlTextBox
    Friend WithEvents BtnRecSaveAsOK As System.Windows.Forms.Button
End Class
