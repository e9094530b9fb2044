''' <summary>
''' The program's modal input box (ModSys.SysInputBox). OK and Cancel close it with the matching
''' DialogResult; InputText holds what was typed.
''' </summary>
Public Class FrmInputBox

    ''' <summary>
    ''' xPos and yPos place the box's top-left corner on the screen, in pixels; -1 centres it.
    ''' </summary>
    Public Sub Init(ByVal prompt As String, ByVal title As String, ByVal defaultResponse As String, ByVal xPos As Integer, ByVal yPos As Integer)
        Me.Text = title
        LblPrompt.Text = prompt
        CTxtInput.Text = defaultResponse
        If xPos = -1 OrElse yPos = -1 Then
            Me.StartPosition = FormStartPosition.CenterScreen
        Else
            Me.StartPosition = FormStartPosition.Manual
            Me.Location = New Point(xPos, yPos)
        End If
    End Sub

    ''' <summary>
    ''' The kind of input the box accepts, applied to its text box.
    ''' </summary>
    Public Property InputFormat() As TextFormatEnum
        Get
            Return CTxtInput.TextFormat
        End Get
        Set(ByVal value As TextFormatEnum)
            CTxtInput.TextFormat = value
        End Set
    End Property

    Public ReadOnly Property InputText() As String
        Get
            Return CTxtInput.Text
        End Get
    End Property

    ''' <summary>
    ''' Button texts from commons/confirm and commons/cancel; Nothing keeps the English texts.
    ''' </summary>
    Public Sub SetLang(ByVal langWK As SysLang.ClsLangWorker)
        If langWK Is Nothing Then Return
        BtnOK.Text = langWK.GetUnit("commons").GetUnit("confirm").GetText()
        BtnCancel.Text = langWK.GetUnit("commons").GetUnit("cancel").GetText()
    End Sub

    Private Sub FrmInputBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Typing replaces the default answer.
        CTxtInput.Focus()
        CTxtInput.SelectAll()
    End Sub
End Class
