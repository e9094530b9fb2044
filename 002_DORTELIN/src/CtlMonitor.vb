' Declares a Windows Forms user control that holds per-monitor state for live playback, delayed
' preview, recording and OSD text, and declares public events a host can subscribe to for
' connection, recording, OSD and full-screen changes. The background workers, the timer and the
' queues are kept as fields, so work queued on one thread can be picked up by another. The
' constructor only builds the designer controls. Dispose releases the designer's component
' container before the base control.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Timers
Imports SysONVIF.ONVIFClient
Imports SysUtility.ClsPreviewTemplet
Imports SysUtility.ClsPTZ

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CtlMonitor
    Inherits System.Windows.Forms.UserControl

    'UserControl 覆寫 Dispose 以清除元件清單。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally guarantees the base control is disposed even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call, when disposing is True,
            ' and never during finalization, when the managed objects they reference may already
            ' have been collected.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to this button, and assigning a new instance moves
    ''' those handlers to it automatically.
    ''' </summary>
    Friend WithEvents BtnRecSaveAsCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Only code inside this class can raise these events, and subscribers run on whichever thread
    ''' raises them, so UI work in a handler may need marshalling.
    ''' </summary>
    Public Event MonitorConnected As MonitorConnectedEventHandler

    Public Event MonitorDelayed As MonitorDelayedEventHandler

    Public Event MonitorClosed As MonitorClosedEventHandler

    Public Event MonitorStartRecording As MonitorStartRecordingEventHandler

    Public Event MonitorStopRecording As MonitorStopRecordingEventHandler

    Public Event MonitorOSDEditing As MonitorOSDEditingEventHandler

    Public Event MonitorOSDEditingCompleted As MonitorOSDEditingCompletedEventHandler

    Public Event MonitorOSDReLoaded As MonitorOSDReLoadedEventHandler

    Public Event MonitorRecSaveAsSettingUp As MonitorRecSaveAsSettingUpEventHandler

    Public Event MonitorRecSaveAsSettingUpCompleted As MonitorRecSaveAsSettingUpCompletedEventHandler

    Public Event AllMonitorsClose As AllMonitorsCloseEventHandler

    Public Event MonitorPictureCapturedEvent As MonitorPictureCapturedEventEventHandler

    Public Event MonitorRecordSavedEvent As MonitorRecordSavedEventEventHandler

    Public Event MonitorPromptMsgEvent As MonitorPromptMsgEventEventHandler

    Public Event SetFullScreenEvent As SetFullScreenEventEventHandler

    Public Event PTZPresetEvent As PTZPresetEventEventHandler

    Private m_MonitorIndex As Int32

    Private m_IsRecording As Boolean

    Private m_IsDelayPreviewing As Boolean

    Private m_PlayerPort As Int32

    Private m_IsRecordSaveAs As Boolean

    Private m_RecordSaveAsPath As String

    Private m_bSound As Boolean

    Private m_iTalkhandle As Integer

    Private m_DevInfo As ClsDBDevices.DBDeviceInfo

    '----HC-----
    Private m_PlayHandle As Int32 '播放的控制索引 播放视频都需要此索引，-1表示失败
    Private m_StreamType As Int32 '码流类型
    Private m_DelayTime As Int32 '延迟秒數
    Private m_HCUserID As Int32 '設備識別碼

    '设置OSD
    Private WithEvents m_TmrOSDInfo As Timers.Timer
    Private WithEvents m_CChkOSDDate As SysAppCtl.CtlCheckBox
    Private m_CChkOSDTime As SysAppCtl.CtlCheckBox
    Private m_CChkOSD() As SysAppCtl.CtlCheckBox
    Private isDragging As Boolean = False
    Private startPoint As Point

    ''' <summary>
    ''' Holding the callback delegates in fields keeps them reachable for as long as the control
    ''' exists, which a delegate handed to native code needs so it is not collected while still
    ''' being called.
    ''' </summary>
    Private m_RealData As ClsHCNetSDK.REALDATACALLBACK = Nothing
    Private m_DRAWFUN As ClsHCNetSDK.DRAWFUN = Nothing


    '錄影
    Private m_VideoFolder As String
    Private m_VideoFileName As String
    Private m_VideoStartTime As DateTime
    Private m_VideoEndTime As DateTime
    Private m_SwVideo As Stopwatch


    Private m_IsFullScreen As Boolean       '是否全螢幕
    Private m_IsShowButton As Boolean       '是否顯示按鈕的面板
    Private m_RecordTime As Integer         '錄影時間

    Private m_StrWindow As String           '畫面標顯示的字串(用來記錄錄影時間)
    ''' <summary>
    ''' A ConcurrentQueue can be enqueued and dequeued from the UI thread and worker threads without
    ''' an explicit lock.
    ''' </summary>
    Private m_RecedList As ConcurrentQueue(Of String)   '錄影歸檔的清單
    Private WithEvents m_AfterRecBW As BackgroundWorker
    Private WithEvents m_SetOSDBW As BackgroundWorker

    Private m_DelayPreviewQueue As ConcurrentQueue(Of RealDataCallBackStructure)
    Private WithEvents m_DelayPreviewBW As BackgroundWorker
    Private m_RealTimeText As String    '即時的文字
    Private m_DelayText As String           '延遲的文字
    Private m_BufferText As String      '緩衝秒數
    <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=100)>
    Public m_strInfoFrame() As String
    Private m_OSDY As UInt16                '上-日期時間的Y

    '排隊用的queue  會有V8的單一監視器Delay因為有抓到Ip導致畫面快速切換抓擋不及DVR會傳回0/0/0 0:0:0, 所以設置該queue來完整處理整個流程
    Private m_RealPlayQueue As Queue(Of String)
    Private WithEvents m_RealPlayBW As BackgroundWorker
    Private WithEvents m_RealCapture As BackgroundWorker

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist. No other field is created
    ''' here, so the queues, the stopwatch and the workers stay Nothing until they are assigned.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
