' Lists one device's locally stored recordings: a tree of date folders limited to a start/end date
' range, and a grid of the video files in the chosen date. Init must run first, because it stores
' the device and root path that the date-change handlers reuse when they rebuild the tree.
' Clicking a date node fills the grid from that node's folder. Double-clicking a row raises
' SelectedVideoFileEvent with the file's full path. SetLang fills the captions and column headers
' from the language tree.
Imports SysAppCtl
Public Class CtlLocalPlayBackList
#Region "事件声明"
    ''' <summary>
    ''' 抛出事件:录像文件被选择
    ''' </summary>
    ''' <param name="videoFilePath">选择的全路径</param>
    ''' <remarks></remarks>
    Public Event SelectedVideoFileEvent(ByVal videoFilePath As String)
#End Region

#Region "属性(私有,只读)"
    ''' <summary>
    ''' 设备信息
    ''' </summary>
    ''' <remarks></remarks>
    Private m_DevInfo As ClsDBDevices.DBDeviceInfo

    ''' <summary>
    ''' 设备录像路径
    ''' </summary>
    ''' <remarks></remarks>
    Private m_VideoPath As String
#End Region

#Region "初期化"
    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <param name="devInfo">设备信息</param>
    ''' <param name="videoPath">录像目录</param>
    '''<remarks></remarks>
    Public Sub Init(ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal videoPath As String)
        m_DevInfo = devInfo
        m_VideoPath = videoPath
        ' The handlers are detached while both dates are set, so these assignments neither clamp
        ' the range nor reload the tree; the tree is built once, at the end.
        RemoveHandler CDtStartDate.ValueChanged, AddressOf CDtStartDate_ValueChanged
        RemoveHandler CDtEndDate.ValueChanged, AddressOf CDtEndDate_ValueChanged
        ' The start becomes day 1 of the current month: in month 3 the string is "<year>-3-1",
        ' which CDate then parses.
        CDtStartDate.Value = CDate(String.Format("{0}-{1}-{2}", CStr(Now.Year), CStr(Now.Month), "1"))
        CDtEndDate.Value = Now
        AddHandler CDtStartDate.ValueChanged, AddressOf CDtStartDate_ValueChanged
        AddHandler CDtEndDate.ValueChanged, AddressOf CDtEndDate_ValueChanged
        InitVideoDates(videoPath)
    End Sub

    ''' <summary>
    ''' 录像时间点列表
    ''' </summary>
    ''' <param name="videoFilderPath">录像主目录</param>
    ''' <remarks></remarks>
    Private Sub InitVideoDates(ByVal videoFilderPath As String)
        TvLocalPlayBackList.Nodes.Clear()
        ' Without device info the tree stays empty.
        If IsNothing(m_DevInfo) Then Return
        Dim rootNode As TreeNode = TvLocalPlayBackList.Nodes.Add(m_DevInfo.DeviceIP, m_DevInfo.DeviceIP)
        If IO.Directory.Exists(videoFilderPath) Then
            For Each dirN As String In IO.Directory.GetDirectories(videoFilderPath)
                ' A date folder is listed only if it holds a subfolder named IP_Port_1. That
                ' subfolder's path becomes the child node's key, which NodeMouseClick passes to
                ' LoadVideos.
                Dim subFmt As String = String.Format("{0}\{1}_{2}_{3}", dirN, m_DevInfo.DeviceIP, m_DevInfo.DevicePort, "1")
                If IO.Directory.Exists(subFmt) Then
                    Dim dataStr As String() = Split(dirN, IO.Path.DirectorySeparatorChar)
                    ' The folder's last path segment is compared numerically with both pickers'
                    ' yyyyMMdd values, with both ends included.
                    If CLng(dataStr(dataStr.Length - 1)) <= CLng(CDtEndDate.yyyyMMdd) AndAlso CLng(dataStr(dataStr.Length - 1)) >= CLng(CDtStartDate.yyyyMMdd) Then
                        rootNode.Nodes.Add(subFmt, dataStr(dataStr.Length - 1))
                    End If
                End If
            Next
        End If
        TvLocalPlayBackList.ExpandAll()
    End Sub

    ''' <summary>
    ''' 读取日期下的录像
    ''' </summary>
    ''' <param name="devicePath">设备录像目录</param>
    ''' <remarks></remarks>
    Private Sub LoadVideos(ByVal devicePath As String)
        ' The grid is cleared on every call, so a missing folder leaves it empty.
        CDgvLocalPlayBackList.Rows.Clear()
        If IO.Directory.Exists(devicePath) = False Then Return
        For Each videoN As String In IO.Directory.GetFiles(devicePath)
            Dim idxRow As Integer = CDgvLocalPlayBackList.Rows.Add
            Dim videoRow As DataGridViewRow = CDgvLocalPlayBackList.Rows(idxRow)
            Dim fileN As String() = Split(videoN, IO.Path.DirectorySeparatorChar)
            Dim filePart As String = fileN(fileN.Length - 1)
            Dim allTimeS As String() = Split(filePart, "_")
            ' Only names exactly 40 characters long with three "_"-separated parts are parsed. The
            ' first two parts carry the start and end stamps, and the third carries the duration
            ' followed by ".mp4".
            If filePart.Length <> 40 OrElse allTimeS.Length <> 3 Then Continue For
            ' Mid is 1-based, so characters 9–14 are read as HHmmss: a stamp ending in "123045"
            ' shows as 12:30:45.
            Dim startTime As String = Mid(allTimeS(0), 9, 2) & ":" & Mid(allTimeS(0), 11, 2) & ":" & Mid(allTimeS(0), 13, 2)
            Dim endTime As String = Mid(allTimeS(1), 9, 2) & ":" & Mid(allTimeS(1), 11, 2) & ":" & Mid(allTimeS(1), 13, 2)
            Dim fFile As New IO.FileInfo(videoN)
            Dim filesize As String

            Dim Length As Long = fFile.Length
            ' The comparisons are strict, so exactly 1024 bytes shows as "1024BYTE", while 1536
            ' bytes shows as "1.50KB".
            If Length > 1073741824 Then
                filesize = Format(fFile.Length / 1073741824, "0.00") & "GB"
            ElseIf Length > 1048576 Then
                filesize = Format(fFile.Length / 1048576, "0.00") & "MB"
            ElseIf Length > 1024 Then
                filesize = Format(fFile.Length / 1024, "0.00") & "KB"
            Else
                filesize = fFile.Length & "BYTE"
            End If

            videoRow.Cells(colStartTime.Name).Value = startTime
            videoRow.Cells(colEndTime.Name).Value = endTime
            ' ".mp4" is removed and Int converts what remains: "0125.mp4" gives 125.
            videoRow.Cells(colVideoDuration.Name).Value = Int(Replace(allTimeS(2), ".mp4", "", 1))
            videoRow.Cells(colSize.Name).Value = filesize
            ' The full path stored here is what the double-click handler reads back.
            videoRow.Cells(colVideoFilePath.Name).Value = videoN
        Next

    End Sub
#End Region


#Region "事件"

    ''' <summary>
    ''' 控件缩放处理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CtlLocalPlayBackList_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        If ScLocalPlayBackList.Width >= ScLocalPlayBackList.Panel1MinSize + 50 Then
            ' Caps the left pane near its 160 minimum. At a width of 913, Panel2 needs 703 px,
            ' leaving at most 204 px for Panel1. This is skipped below 210 px, where the value
            ' would be negative.
            ScLocalPlayBackList.Panel2MinSize = ScLocalPlayBackList.Width - ScLocalPlayBackList.Panel1MinSize - 50
        End If
    End Sub

    ''' <summary>
    ''' 选择录像日期
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub TvLocalPlayBackList_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles TvLocalPlayBackList.NodeMouseClick
        ' A date node's name is its IP_Port_1 folder path. The root node's name is the IP, and if
        ' that is not an existing directory, LoadVideos only clears the grid.
        LoadVideos(e.Node.Name)
    End Sub

    ''' <summary>
    ''' 录像被点击
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CDgvLocalPlayBackList_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles CDgvLocalPlayBackList.CellDoubleClick
        ' A click on the header row gives RowIndex -1.
        If e.RowIndex < 0 Then Return
        Dim videoN As String = CStr(CDgvLocalPlayBackList.Rows(e.RowIndex).Cells(colVideoFilePath.Name).Value)
        RaiseEvent SelectedVideoFileEvent(videoN)
    End Sub

    Private Sub CDtStartDate_ValueChanged(sender As Object, e As EventArgs) Handles CDtStartDate.ValueChanged
        ' When the start passes the end, it is set to the end. Assigning Value re-enters this
        ' handler once with the clamped value.
        If CLng(CDtStartDate.yyyyMMdd) > CLng(CDtEndDate.yyyyMMdd) Then
            CDtStartDate.Value = CDtEndDate.Value
        End If
        ' Tag holds the last value seen here. The tree reloads only when the value really changed,
        ' and never while Tag is still Nothing.
        If CDtStartDate.Tag IsNot Nothing AndAlso CDate(CDtStartDate.Tag) <> CDtStartDate.Value Then
            InitVideoDates(m_VideoPath)
        End If
        CDtStartDate.Tag = CDtStartDate.Value
    End Sub

    Private Sub CDtEndDate_ValueChanged(sender As Object, e As EventArgs) Handles CDtEndDate.ValueChanged
        ' Mirrors the start handler: an end earlier than the start is raised to the start,
        ' re-entering this handler once.
        If CLng(CDtStartDate.yyyyMMdd) > CLng(CDtEndDate.yyyyMMdd) Then
            CDtEndDate.Value = CDtStartDate.Value
        End If
        ' As for the start picker, Tag stops repeated reloads when the value has not changed.
        If CDtEndDate.Tag IsNot Nothing AndAlso CDate(CDtEndDate.Tag) <> CDtEndDate.Value Then
            InitVideoDates(m_VideoPath)
        End If
        CDtEndDate.Tag = CDtEndDate.Value
    End Sub
#End Region
#Region "语言设定"
    ''' <summary>
    ''' 設定語言
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetLang()

        ' Text is looked up along the path controls → CtlLocalPlayBackList → the control's own
        ' name.
        CDtStartDate.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlLocalPlayBackList").GetUnit("CDtStartDate").GetText()
        CDtEndDate.CaptionL = G_LangWK.GetUnit("controls").GetUnit("CtlLocalPlayBackList").GetUnit("CDtEndDate").GetText()

        For Each col As DataGridViewColumn In CDgvLocalPlayBackList.Columns
            ' Each header is keyed by the column's Name, not by its current header text.
            col.HeaderText = G_LangWK.GetUnit("controls").GetUnit("CtlLocalPlayBackList").GetUnit("CDgvLocalPlayBackList").GetUnit(col.Name).GetText()
        Next

    End Sub
#End Region

End Class
