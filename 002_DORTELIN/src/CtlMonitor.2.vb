' Holds one monitor window's public read-only state and its reset logic. The properties expose
' fields without setters, so callers change them only through this class's methods.
' SetMonitorIndex stores the window's position and shows it in a menu item. Init returns the port,
' handle and stream type to -1 and the delay to 0, replaces the recorded-item queue and worker,
' and hides the recording, delay, button, talk, OSD and save-as controls.
Imports System.ComponentModel
Imports System.Threading
Imports SysAppCtl.CtlUIBase
Imports Emgu.CV
Imports Emgu.CV.Structure
Imports Emgu.CV.CvEnum
Imports Emgu.CV.UI
Imports System.Threading.Thread
Imports System.Collections.Concurrent

Partial Public Class CtlMonitor
    Inherits System.Windows.Forms.UserControl

#Region "上下游窗体通信事件"

    '上层窗体启用录像，目前放置录像时间上，不在此录像

    '通知其他窗体关闭（切换预案时，触发事件）
    '通知上级窗体，截取图片
    '通知上级窗体，进行视频回放缩略图截取
    '通知上级窗体，弹窗提示
    '全屏控制按钮事件
    '通知PTZ预置位（ PlayHandle，False保存、True调用，cam_presetid，cam_presetname）

#End Region

#Region "启动外部属性"
    ''' <summary>
    ''' Only SetMonitorIndex assigns the backing field shown here.
    ''' </summary>
    Public ReadOnly Property MonitorIndex As Integer
        Get
            Return m_MonitorIndex
        End Get
    End Property

    Public ReadOnly Property IsRecording As Boolean
        Get
            Return m_IsRecording
        End Get
    End Property

    Public ReadOnly Property Device As ClsDBDevices.DBDeviceInfo
        Get
            Return m_DevInfo
        End Get
    End Property

    Public ReadOnly Property PlayHandle As Integer
        Get
            Return m_PlayHandle
        End Get
    End Property

    Public ReadOnly Property StreamType As Integer
        Get
            Return m_StreamType
        End Get
    End Property

    Public ReadOnly Property DelayTime As Integer
        Get
            Return m_DelayTime
        End Get
    End Property
#End Region

#Region "异步线程BW"
    '录像后续处理：倒序播放、截取缩略图、保存另存为录像 （debug）
#End Region

#Region "类外部调用，初始化"
    ''' <summary>
    ''' The index is zero-based but shown one-based: an index of 0 shows as m_StrWindow followed by
    ''' ":1".
    ''' </summary>
    Public Sub SetMonitorIndex(ByVal index As Integer)
        m_MonitorIndex = index
        TsmiCurrentIndex.Text = m_StrWindow & ":" & (MonitorIndex + 1)
    End Sub

    Public Sub Init()
        m_PlayerPort = -1
        m_PlayHandle = -1
        m_StreamType = -1
        m_DelayTime = 0
        ' Each Init call assigns a new queue and BackgroundWorker, so entries queued before the
        ' call can no longer be reached through these fields.
        m_RecedList = New ConcurrentQueue(Of String)
        m_AfterRecBW = New BackgroundWorker
        InitRecFlag()
        LblCountBackwards.Visible = False
        TmrRecord.Enabled = False
        PlRecFlag.Visible = False
        LblDelayText.Visible = False
        m_IsFullScreen = False
        PlButton.Visible = False
        m_IsShowButton = False
        m_IsRecordSaveAs = False
        TsmiTalk.Visible = False
        TsmiOSDInfo.Enabled = False
        PlOSDInfo.Enabled = False
        PlOSDInfoButton.Visible = False
        PlRecSaveAsUI.Visible = False
    End Sub

#End Region
End Class
