' Shows a clock, CPU, RAM and storage usage, refreshed on each timer tick. Each tick updates the
' date and time labels and, if no update is running, starts a background worker. The worker
' measures CPU, RAM and the drive that holds the record folder, and packs the results into a
' string array. The completion handler reads that array back and sizes the usage bars. It turns a
' bar red above 80% and raises a free-space alert when storage is over that threshold.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports SysUtility
Public Class CtlDateTimeCPU

    ''' <summary>
    ''' Raised from the completion handler on every update where the record drive is more than 80%
    ''' used, carrying that drive's free byte count.
    ''' </summary>
    Public Event FreeDiskSizeAlertEvent(size As Long)

    'CPUの使用状況
    Private m_CPUCounter As New PerformanceCounter("Processor", "% Processor Time", "_Total")

    'langmng 
    Private m_StrTotal As String
    ''' <summary>
    ''' Both captions stay Nothing until SetLang runs, so call it before starting the timer.
    ''' </summary>
    Private m_StrUsed As String

    ''' <summary>
    ''' Created on the first tick and reused; WithEvents wires its DoWork and RunWorkerCompleted
    ''' handlers below.
    ''' </summary>
    Private WithEvents m_UpdateBW As BackgroundWorker
    Public Function StartTimer() As Boolean
        Try
            tmrDateTimeCPU.Start()
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Stops new ticks, then pumps messages until a running update ends, so its completion handler
    ''' still runs on the UI thread before this returns True.
    ''' </summary>
    Public Function StopTimer() As Boolean
        Try
            tmrDateTimeCPU.Stop()
            If m_UpdateBW IsNot Nothing Then
                While m_UpdateBW.IsBusy
                    Application.DoEvents()
                End While
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Private Sub tmrDateTimeCPU_Tick(sender As Object, e As EventArgs) Handles tmrDateTimeCPU.Tick

        If m_UpdateBW Is Nothing Then
            m_UpdateBW = New BackgroundWorker()
            m_UpdateBW.WorkerSupportsCancellation = True
        End If

        ' A busy worker makes this tick skip the measurement rather than queue another run, while
        ' the clock labels below still refresh.
        If m_UpdateBW.IsBusy = False Then
            m_UpdateBW.RunWorkerAsync()
        End If

        lblTime.Text = Format(Now, "HH:mm:ss")
        lblDate.Text = Format(Now, "yyyy-MM-dd")

    End Sub

    Private Sub m_UpdateBW_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles m_UpdateBW.DoWork
        Dim total_pm As ULong
        Dim avail_pm As ULong
        Dim used_pm As ULong
        Dim percent_pm As Integer
        Dim used_sto As Long
        Dim total_sto As Long
        Dim freesize As Long

        Dim used_cpu As Single = 0
        Dim used_pm_p As Single = 0
        Dim used_sto_p As Single = 0

        Dim strCPU As String
        Dim strRAM As String
        Dim strSTO As String

        ' Indices 0 to 6; numbers go in as strings and are parsed back with CSng and CLng in the
        ' completion handler, so slot order must match there.
        Dim result(6) As String

        percent_pm = CInt(m_CPUCounter.NextValue())
        total_pm = My.Computer.Info.TotalPhysicalMemory
        used_pm = My.Computer.Info.TotalPhysicalMemory - My.Computer.Info.AvailablePhysicalMemory

        Dim dirStr() As String
        ' Only the first path segment is measured, for example "D:" from "D:\rec\data".
        dirStr = Split(ModMain.G_Config.RecordFolder, "\")
        If ExistsDirectory(dirStr(0)) Then
            total_sto = GetTotalDiskSize(dirStr(0))
            used_sto = GetUsedDiskSpace(dirStr(0))
            freesize = GetFreeDiskSize(dirStr(0))

            ' A zero total leaves the ratio at 0 and the tooltip empty, avoiding a division by
            ' zero.
            If total_sto > 0 Then
                used_sto_p = CSng(used_sto / total_sto)
                strSTO = m_StrTotal & ":" & StrFormatByteSize64(total_sto) & vbCrLf & m_StrUsed & ":" & StrFormatByteSize64(used_sto)
            Else
                strSTO = ""
            End If
        Else
            used_sto_p = 0
            strSTO = ""
        End If

        ' A counter reading of 85 gives a ratio of 0.85 and the text "85%".
        used_cpu = CSng(CDbl(percent_pm / 100))
        strCPU = percent_pm & "%"
        used_pm_p = CSng(used_pm / total_pm)

        Select Case total_pm
            ' Cases are tested in order, so 8589934592 bytes shows as "8.00GB", while 536870912
            ' bytes falls through to "512.00MB".
            Case Is >= 1024 * 1024 * 1024
                strRAM = m_StrTotal & ":" & (total_pm / (1024 * 1024 * 1024)).ToString("0.00") & "GB" & vbCrLf & m_StrUsed & ":" + (used_pm / (1024 * 1024 * 1024)).ToString("0.00") & "GB"
            Case Is >= 1024 * 1024
                strRAM = m_StrTotal & ":" & (total_pm / (1024 * 1024)).ToString("0.00") & "MB" & vbCrLf & m_StrUsed & ":" + (used_pm / (1024 * 1024)).ToString("0.00") & "MB"
            Case Else
                strRAM = m_StrTotal & ":" & (total_pm / (1024)).ToString("0.00") & "KB" & vbCrLf & m_StrUsed & ":" + (used_pm / (1024)).ToString("0.00") & "KB"
        End Select

        result(0) = used_cpu
        result(1) = used_pm_p
        result(2) = used_sto_p
        result(3) = strCPU
        result(4) = strRAM
        result(5) = strSTO
        result(6) = freesize
        e.Result = result

    End Sub

    ''' <summary>
    ''' Runs on the UI thread, so the labels and tooltips can be changed directly.
    ''' </summary>
    Private Sub m_UpdateBW_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles m_UpdateBW.RunWorkerCompleted
        Dim result() As String = CType(e.Result, String())
        Dim used_cpu As Single = CSng(result(0))
        Dim used_pm_p As Single = CSng(result(1))
        Dim used_sto_p As Single = CSng(result(2))
        Dim strCPU As String = result(3)
        Dim strRAM As String = result(4)
        Dim strSTO As String = result(5)
        Dim freesize As Long = CLng(result(6))

        'CPU
        If used_cpu > 0.8 Then
            lblCPUUsage.BackColor = Drawing.Color.Red
        Else
            lblCPUUsage.BackColor = Drawing.Color.Blue
        End If
        ' The bar spans the total label's width less 2, scaled by the ratio: with a width of 102
        ' and a ratio of 0.85 it becomes 85 pixels.
        lblCPUUsage.Width = CLng((LblCPUTotal.Width - 2) * used_cpu)
        ttDateTimeCPU.SetToolTip(lblCPUUsage, strCPU)
        ttDateTimeCPU.SetToolTip(LblCPUTotal, strCPU)

        'Mem
        If used_pm_p > 0.8 Then
            lblRAMUsage.BackColor = Drawing.Color.Red
        Else
            lblRAMUsage.BackColor = Drawing.Color.Blue
        End If
        lblRAMUsage.Width = CLng((LblRAMTotal.Width - 2) * used_pm_p)
        ttDateTimeCPU.SetToolTip(lblRAMUsage, strRAM)
        ttDateTimeCPU.SetToolTip(LblRAMTotal, strRAM)

        'Storage
        If used_sto_p > 0.8 Then
            LblSTOUsage.BackColor = Drawing.Color.Red
            RaiseEvent FreeDiskSizeAlertEvent(freesize)
        Else
            LblSTOUsage.BackColor = Drawing.Color.Blue
        End If

        LblSTOUsage.Width = CLng((LblSTOTotal.Width - 2) * used_sto_p)
        ttDateTimeCPU.SetToolTip(LblSTOUsage, strSTO)
        ttDateTimeCPU.SetToolTip(LblSTOTotal, strSTO)

    End Sub

    Private Sub ctlDateTimeCPU_Resize(sender As Object, e As EventArgs) Handles Me.Resize
    End Sub

    ''' <summary>
    ''' Reads the "total" and "used" texts from the "commons" unit; the new captions appear at the
    ''' next completed update.
    ''' </summary>
    Public Sub SetLang()
        m_StrTotal = G_LangWK.GetUnit("commons").GetUnit("total").GetText
        m_StrUsed = G_LangWK.GetUnit("commons").GetUnit("used").GetText
    End Sub

End Class
