' Stand-in for the Windows service control tool sc.exe: "sc query <service>", "sc stop <service>" and
' "sc delete <service>" on the services of ServiceState (the npf driver installed by NpfDetectApp),
' answering in sc's own text form, lines separated by CRLF, e.g.
'   SERVICE_NAME: npf
'           TYPE               : 1  KERNEL_DRIVER
'           STATE              : 4  RUNNING
' and exiting with sc's error codes (1060 no such service, 1062 not started).
Module ModSc
    Private Const ERROR_SERVICE_DOES_NOT_EXIST As Integer = 1060
    Private Const ERROR_SERVICE_NOT_ACTIVE As Integer = 1062
    Private Const ERROR_INVALID_PARAMETER As Integer = 87

    Function Main(args As String()) As Integer
        ' sc.exe itself also accepts a server name before the command and lists every service for
        ' a query without a name, whereas here exactly a command and a service name are required.
        If args.Length <> 2 Then
            Out("DESCRIPTION:", "        SC is a command line program used for communicating with the", "        Service Control Manager and services.",
                "USAGE:", "        sc query [service name]", "        sc stop [service name]", "        sc delete [service name]")
            Return ERROR_INVALID_PARAMETER
        End If
        Dim name As String = args(1)
        Select Case LCase(args(0))
            Case "query" : Return Query(name)
            Case "stop" : Return StopService(name)
            Case "delete" : Return DeleteService(name)
            Case Else
                Out("ERROR:  Unrecognized command")
                Return ERROR_INVALID_PARAMETER
        End Select
    End Function

    ''' <summary>
    ''' Writes lines ended by CRLF (sc's line ends on any system).
    ''' </summary>
    Private Sub Out(ParamArray lines As String())
        For Each l As String In lines
            Console.Out.Write(l & vbCrLf)
        Next
        Console.Out.Flush()
    End Sub

    Private Function StateText(state As Integer) As String
        Select Case state
            Case SERVICE_STOPPED : Return "1  STOPPED"
            Case SERVICE_RUNNING : Return "4  RUNNING"
            Case Else : Return state & "  UNKNOWN"
        End Select
    End Function

    Private Sub StatusLines(name As String, state As Integer)
        Out("", "SERVICE_NAME: " & name,
            "        TYPE               : 1  KERNEL_DRIVER",
            "        STATE              : " & StateText(state),
            If(state = SERVICE_RUNNING, "                                (STOPPABLE, NOT_PAUSABLE, IGNORES_SHUTDOWN)", "                                (NOT_STOPPABLE, NOT_PAUSABLE, IGNORES_SHUTDOWN)"),
            "        WIN32_EXIT_CODE    : 0  (0x0)",
            "        SERVICE_EXIT_CODE  : 0  (0x0)",
            "        CHECKPOINT         : 0x0",
            "        WAIT_HINT          : 0x0")
    End Sub

    Private Sub NoSuchService(operation As String)
        Out("[SC] " & operation & " FAILED " & ERROR_SERVICE_DOES_NOT_EXIST & ":", "", "The specified service does not exist as an installed service.", "")
    End Sub

    Private Function Query(name As String) As Integer
        Dim state As Integer = ServiceState.Update(Function(s) If(s.ContainsKey(name), s(name), -1))
        If state < 0 Then
            NoSuchService("EnumQueryServicesStatus:OpenService")
            Return ERROR_SERVICE_DOES_NOT_EXIST
        End If
        StatusLines(name, state)
        Return 0
    End Function

    Private Function StopService(name As String) As Integer
        Dim before As Integer = ServiceState.Update(
            Function(s)
                If Not s.ContainsKey(name) Then Return -1
                Dim old As Integer = s(name)
                If old = SERVICE_RUNNING Then s(name) = SERVICE_STOPPED
                Return old
            End Function)
        If before < 0 Then
            NoSuchService("OpenService")
            Return ERROR_SERVICE_DOES_NOT_EXIST
        End If
        If before <> SERVICE_RUNNING Then
            Out("[SC] ControlService FAILED " & ERROR_SERVICE_NOT_ACTIVE & ":", "", "The service has not been started.", "")
            Return ERROR_SERVICE_NOT_ACTIVE
        End If
        StatusLines(name, SERVICE_STOPPED)
        Return 0
    End Function

    Private Function DeleteService(name As String) As Integer
        ' This removes the service at once, even while it is running, whereas the Windows service
        ' manager only marks a running service for deletion until it stops.
        Dim existed As Boolean = ServiceState.Update(Function(s) s.Remove(name))
        If Not existed Then
            NoSuchService("OpenService")
            Return ERROR_SERVICE_DOES_NOT_EXIST
        End If
        ServiceState.UnregisterService(name)
        Out("[SC] DeleteService SUCCESS")
        Return 0
    End Function
End Module
