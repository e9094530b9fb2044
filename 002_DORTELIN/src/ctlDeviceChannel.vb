''' <summary>
''' Declares the CtlDeviceChannel class, with no members defined here.
''' </summary>
Public Class CtlDeviceChannel

End Class
