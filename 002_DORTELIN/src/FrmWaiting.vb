''' <summary>
''' Shows a wait screen whose title, message, percent progress and clock the caller updates while
''' working on the UI thread; each setter calls Application.DoEvents so changes repaint at once.
''' </summary>
Public Class FrmWaiting
    Public Property ProgressValue As Integer
        Get
            Return PbWaiting.Value
        End Get
        Set(value As Integer)
            LblProgress.Text = value & "%"
            PbWaiting.Value = value
            Application.DoEvents()
            ' Each progress update also blocks the caller for 50 ms, so 101 single steps add about
            ' five seconds.
            System.Threading.Thread.Sleep(50)
        End Set
    End Property

    Public Sub Init()
        LblVersionValue.Text = "2.3.1.1"

        LblTime.Text = Format(Now, "yyyy-MM-dd HH:mm:ss")

        Application.DoEvents()
        SetMsg("")
        ' The clock only updates after Init starts this timer.
        TmrWaiting.Enabled = True
    End Sub
    Private Sub TmrWaiting_Tick(sender As Object, e As EventArgs) Handles TmrWaiting.Tick
        LblTime.Text = Format(Now, "yyyy-MM-dd HH:mm:ss")
        Application.DoEvents()
    End Sub

    Public Sub SetMsg(msg As String)
        LblMsg.Text = msg
        Application.DoEvents()
    End Sub

    Public Sub SetTitle(title As String)
        LblTitle.Text = title
        Application.DoEvents()
    End Sub


    Public Sub SetLang()
        LblTitle.Text = ModMain.G_LangWK.GetUnit("forms").GetUnit("FrmWaiting").GetUnit("LblTitle").GetText()
    End Sub
End Class
