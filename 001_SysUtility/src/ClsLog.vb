Imports System.IO
Imports System.Text

''' <summary>
''' The application's log: timestamped lines appended to "&lt;appName&gt;.log" in the folder given to
''' InitLog. Safe from several threads; never throws; lines written before InitLog go to the
''' folder "Logs" beside the program.
''' </summary>
Public Class ClsLog
    Private Shared ReadOnly m_Lock As New Object
    Private Shared m_LogFile As String

    Public Shared Sub InitLog(ByVal folder As String, ByVal appName As String)
        SyncLock m_Lock
            m_LogFile = Path.Combine(folder, appName & ".log")
        End SyncLock
    End Sub

    Public Shared Sub WriteLog(ByVal msg As String)
        Try
            SyncLock m_Lock
                If m_LogFile Is Nothing Then
                    m_LogFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Logs", "application.log")
                End If
                Directory.CreateDirectory(Path.GetDirectoryName(m_LogFile))
                File.AppendAllText(m_LogFile, Format(Now, "yyyy/MM/dd HH:mm:ss.fff") & " " & msg & Environment.NewLine, Encoding.UTF8)
            End SyncLock
        Catch
        End Try
    End Sub
End Class
