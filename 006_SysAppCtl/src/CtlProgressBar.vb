''' <summary>
''' A progress bar with a label that shows its current value as text.
''' </summary>
Public Class CtlProgressBar

    Public Property Value() As Integer
        Get
            Return ProgressBar1.Value
        End Get
        Set(ByVal Value As Integer)
            ' A value outside Minimum..Maximum makes ProgressBar throw here, so the label keeps
            ' its old text.
            ProgressBar1.Value = Value
            lblValue.Text = Value.ToString
        End Set
    End Property
End Class
