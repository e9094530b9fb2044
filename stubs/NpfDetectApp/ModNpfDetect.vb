' Stand-in for NpfDetectApp.exe, the installer of the packet-capture driver npf that the program starts
' from its own folder: installs the npf service (its driver file npf.sys beside this exe as the image
' path) and starts it, i.e. sets npf to RUNNING in the service state that sc.exe reads (ServiceState.vb).
Imports System.IO

Module ModNpfDetect
    Function Main(args As String()) As Integer
        ServiceState.Update(Function(s)
                                s("npf") = SERVICE_RUNNING
                                Return True
                            End Function)
        ServiceState.RegisterService("NPF", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "npf.sys"))
        Console.WriteLine("npf installed and running.")
        Return 0
    End Function
End Module
