''' <summary>
''' Applies one fixed 9-point font to itself and each direct child control.
''' </summary>
Public Class CtlBase
    Public Property Tag1 As Object
    Public Sub New()
        InitializeComponent()

        Me.Font = New Font("宋体", 9)
        For Each ctl As Control In Me.Controls
            ctl.Font = Me.Font
        Next

    End Sub

End Class
