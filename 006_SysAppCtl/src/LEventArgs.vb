' Event arguments carrying one untyped value to handlers.
Imports SysUtility.Utility.Win32
Imports System.Windows.Forms
Imports SysUtility.Utility
Public Class LEventArgs : Inherits System.EventArgs
    ''' <summary>
    ''' Read-write, so any handler may replace the carried value.
    ''' </summary>
    Property Value() As Object
    Public Sub New(ByVal newValue As Object)
        Value = newValue
    End Sub
End Class
