' Stand-in for the Windows service database as sc.exe and the npf driver installer see it: the
' installed services and their states, kept in a small text file (one "name<TAB>state" line each) so
' that separate processes share it. The file is services.state in <local application data>/StandInServices,
' or the file named by the environment variable SC_STATE_FILE. Installing a service also writes its
' key HKLM\SYSTEM\CurrentControlSet\Services\<name> (ImagePath), deleting removes it, as Windows does.
Imports System.IO
Imports System.Threading

Public Module ServiceState
    Public Const SERVICE_STOPPED As Integer = 1
    Public Const SERVICE_RUNNING As Integer = 4
    Private Const ServicesKey As String = "SYSTEM\CurrentControlSet\Services"

    Public Function StateFilePath() As String
        Dim p As String = Environment.GetEnvironmentVariable("SC_STATE_FILE")
        If Not String.IsNullOrEmpty(p) Then Return p
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "StandInServices", "services.state")
    End Function

    ''' <summary>
    ''' Runs change on the installed services (name, case-insensitive, to state) with the file
    ''' locked against the other processes, and saves what change leaves.
    ''' </summary>
    Public Function Update(Of T)(change As Func(Of Dictionary(Of String, Integer), T)) As T
        Dim file As String = StateFilePath()
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim fs As FileStream = Nothing
        For i As Integer = 1 To 100
            Try
                fs = New FileStream(file, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                Exit For
            Catch ex As IOException
                If i = 100 Then Throw
                Thread.Sleep(50)
            End Try
        Next
        Using fs
            Dim services As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
            Using r As New StreamReader(fs, Text.Encoding.UTF8, False, 1024, True)
                Dim line As String = r.ReadLine()
                While line IsNot Nothing
                    Dim parts As String() = line.Split(ControlChars.Tab)
                    Dim state As Integer
                    If parts.Length = 2 AndAlso Integer.TryParse(parts(1), state) Then services(parts(0)) = state
                    line = r.ReadLine()
                End While
            End Using
            Dim result As T = change(services)
            fs.SetLength(0)
            Using w As New StreamWriter(fs, New Text.UTF8Encoding(False), 1024, True)
                For Each kv In services
                    w.Write(kv.Key & ControlChars.Tab & kv.Value & vbLf)
                Next
            End Using
            Return result
        End Using
    End Function

    ''' <summary>
    ''' Writes the service's registry key with its image path (when the registry can be written).
    ''' </summary>
    Public Sub RegisterService(name As String, imagePath As String)
        Try
            Using k As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey(ServicesKey & "\" & name)
                k.SetValue("ImagePath", imagePath)
                k.SetValue("Type", 1)
                k.SetValue("Start", 3)
            End Using
        Catch ex As Exception
        End Try
    End Sub

    Public Sub UnregisterService(name As String)
        Try
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(ServicesKey & "\" & name, False)
        Catch ex As Exception
        End Try
    End Sub
End Module
