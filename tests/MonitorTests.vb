Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports DORTELIN
Imports SysONVIF
Imports SysONVIF.MediaConf
Imports Xunit

''' <summary>
''' The live-view tiles (CtlMonitor) through CtlMonitors as FrmMain joins them, against the first
''' device of the device SDK stand-in (stubs/DeviceSDK/devices.config) and, for the overlays, the
''' ONVIF camera stand-in (the same camera). Each test hosts its own grid in a form on its thread.
''' </summary>
<Collection("DeviceSDK")>
Public Class MonitorTests
    Implements IDisposable

    Private ReadOnly m_Dir As String = Path.Combine(Path.GetTempPath(), "dortelin-tests", Guid.NewGuid().ToString("N"))

    Private ReadOnly m_Form As Form
    Private ReadOnly m_Mons As CtlMonitors
    Private ReadOnly m_Dev As ClsDBDevices.DBDeviceInfo

    ''' <summary>
    ''' The program's globals as ModMain sets them (a fresh data.db from Data\Script\table, lang.db,
    ''' folders in a temp folder), a logged-in device and a shown grid of 4 tiles.
    ''' </summary>
    Public Sub New()
        Dim data = Path.Combine(AppContext.BaseDirectory, "Data")
        Directory.CreateDirectory(m_Dir)
        G_DBWorker = New SysDBLib.ClsDBWorker()
        G_DBWorker.CreateDB(Path.Combine(m_Dir, "data.db"))
        G_DBWorker.ConnectionDB(Path.Combine(m_Dir, "data.db"))
        For Each script In Directory.GetFiles(Path.Combine(data, "Script", "table"))
            G_DBWorker.ExecuteNonQuery(File.ReadAllText(script))
        Next
        G_Config = New ClsDBConfig()
        For Each name In {"Pictures", "Records", "SaveAs"}
            Directory.CreateDirectory(Path.Combine(m_Dir, name))
        Next
        G_Config.PictureFolder = Path.Combine(m_Dir, "Pictures")
        G_Config.RecordFolder = Path.Combine(m_Dir, "Records")
        G_Config.RecordSaveAs = Path.Combine(m_Dir, "SaveAs")
        G_LangWK = New SysLang.ClsLangWorker(Path.Combine(data, "lang.db"))
        G_LangWK.CurrentLangID = 0
        G_OSDs = New ClsDBOSDs()
        ClsHCNetSDK.NET_DVR_Init()

        Dim cfg = XDocument.Load(Path.Combine(AppContext.BaseDirectory, "devices.config")).Root.Element("Device")
        m_Dev = New ClsDBDevices.DBDeviceInfo With {.DeviceID = 1, .DeviceName = cfg.Element("Name").Value, .DeviceIP = cfg.Element("Address").Value,
            .DevicePort = CInt(cfg.Element("SdkPort").Value), .UserName = cfg.Element("User").Value, .Password = cfg.Element("Password").Value,
            .Channel = 1, .DisplayBufNum = 5}
        Dim info As New ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
        m_Dev.LoginID = HCLoginDevice(m_Dev, info)
        m_Dev.DeviceInfoV40 = info
        Assert.True(m_Dev.LoginID >= 0)

        m_Form = New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(0, 0), .Size = New Size(640, 520)}
        m_Mons = New CtlMonitors With {.Dock = DockStyle.Fill}
        m_Form.Controls.Add(m_Mons)
        m_Form.Show()
        m_Mons.SetLang()
        Pump(200)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Mons.AllMonitorsClose()
        Pump(200)
        m_Form.Dispose()
        ClsHCNetSDK.NET_DVR_Logout(m_Dev.LoginID)
    End Sub

    Private Shared Sub Pump(ms As Integer)
        Dim until = DateTime.Now.AddMilliseconds(ms)
        Do While DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Private Shared Function WaitFor(cond As Func(Of Boolean), ms As Integer) As Boolean
        Dim until = DateTime.Now.AddMilliseconds(ms)
        Do Until cond()
            If DateTime.Now > until Then Return False
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
        Return True
    End Function

    Private Shared Function Find(Of T As Control)(mon As CtlMonitor, name As String) As T
        Return DirectCast(mon.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Whether the tile's picture area shows the stand-in's scene (sky and ground) rather than the
    ''' idle black, read back from the screen.
    ''' </summary>
    Private Shared Function ShowsPicture(mon As CtlMonitor) As Boolean
        Dim pic = Find(Of PictureBox)(mon, "PicMonitor")
        Dim r = pic.RectangleToScreen(pic.ClientRectangle)
        Using bmp As New Bitmap(r.Width, r.Height), g = Graphics.FromImage(bmp)
            g.CopyFromScreen(r.Location, Point.Empty, r.Size)
            Dim c = bmp.GetPixel(r.Width \ 2, r.Height \ 4)
            Return CInt(c.R) + c.G + c.B > 100
        End Using
    End Function

    <Fact>
    Public Sub ConnectShowsLivePictureInSelectedTileAndClosesIt()
        Dim connected As New List(Of Integer), closed As New List(Of Integer)
        AddHandler m_Mons.MonitorConnected, Sub(i, d) connected.Add(i)
        AddHandler m_Mons.MonitorClosed, Sub(i, d) closed.Add(i)
        m_Mons.SelectedMonitorIndex = 2

        Assert.True(m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0) >= 0)
        Dim mon = m_Mons.Monitors(2)
        Assert.Equal({2}, connected.ToArray())
        Assert.Equal(1, m_Mons.MonitorPreviewingCount)
        Assert.True(WaitFor(Function() ShowsPicture(mon), 3000))

        Assert.True(mon.StopRealPlay())
        Assert.Equal({2}, closed.ToArray())
        Assert.Equal(-1, mon.PlayHandle)
        Assert.Equal(0, m_Mons.MonitorPreviewingCount)
    End Sub

    <Fact>
    Public Sub CaptureWritesPictureInConfiguredFormat()
        Dim captured As String = Nothing
        AddHandler m_Mons.MonitorPictureCapturedEvent, Sub(p, m) captured = p
        G_Config.PictureFormat = "JPG"
        m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0)

        m_Mons.CapturePicture(m_Dev.DeviceID)
        Assert.True(WaitFor(Function() captured IsNot Nothing, 5000))
        Assert.Matches("127\.0\.0\.1_8000_1_\d{17}\.jpg$", captured)
        Using fs As New FileStream(captured, FileMode.Open, FileAccess.Read), img = Image.FromStream(fs)
            Assert.Equal(ImageFormat.Jpeg.Guid, img.RawFormat.Guid)
            Assert.Equal(New Size(704, 576), img.Size)
        End Using
        Assert.Empty(Directory.GetFiles(G_Config.PictureFolder, "*.bmp"))
    End Sub

    ''' <summary>
    ''' On a fresh install the client config's default folders, Data\Pictures and Data\Records beside
    ''' the exe, ship with the program, so the first capture is written there.
    ''' </summary>
    <Fact>
    Public Sub FirstCaptureGoesToTheFolderShippedBesideTheProgram()
        Dim data = Path.Combine(RepoDir(), "002_DORTELIN", "src", "bin", "Debug", "Data")
        G_Config.PictureFolder = Path.Combine(data, "Pictures")
        G_Config.RecordFolder = Path.Combine(data, "Records")
        ' A folder that does not exist would be replaced by the default.
        Assert.Equal(Path.Combine(data, "Records"), G_Config.RecordFolder)
        Dim captured As String = Nothing
        AddHandler m_Mons.MonitorPictureCapturedEvent, Sub(p, m) captured = p
        m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0)

        m_Mons.CapturePicture(m_Dev.DeviceID)
        Assert.True(WaitFor(Function() captured IsNot Nothing, 5000))
        File.Delete(captured)
    End Sub

    ''' <summary>
    ''' A recording started and stopped is filed as RecordFolder\yyyyMMdd\IP_Port_1\start_end_secs.mp4,
    ''' which the playback list reads and the player opens.
    ''' </summary>
    <Fact>
    Public Sub RecordingIsFiledUnderDayAndDeviceAndPlaysBack()
        Dim savedFolder As String = Nothing
        AddHandler m_Mons.MonitorRecordSavedEvent, Sub(f, m) savedFolder = f
        G_Config.RecordMode = 1
        G_Config.RecordDuration = 300
        m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0)

        m_Mons.SaveRecord(m_Dev.DeviceID)
        Assert.Equal(1, m_Mons.MonitorRecordingCount)
        Pump(2300)
        m_Mons.StopRecord(m_Dev.DeviceID)
        Assert.True(WaitFor(Function() savedFolder IsNot Nothing, 5000))

        Dim expected = Path.Combine(G_Config.RecordFolder, Format(Now, "yyyyMMdd"), "127.0.0.1_8000_1")
        Assert.Equal(expected.Replace("\", "/"), savedFolder.Replace("\", "/"))
        Dim files = Directory.GetFiles(expected)
        Assert.Single(files)
        Dim name = Path.GetFileName(files(0))
        Assert.Equal(40, name.Length)
        Assert.Matches("^\d{14}_\d{14}_00000[23]\.mp4$", name)
        Assert.Empty(Directory.GetFiles(G_Config.RecordFolder))

        Dim port As Integer = -1
        Assert.True(ClsPlayCtrl.PlayM4_GetPort(port))
        Assert.True(ClsPlayCtrl.PlayM4_OpenFile(port, files(0)))
        Assert.InRange(ClsPlayCtrl.PlayM4_GetFileTime(port), 2UI, 3UI)
        ClsPlayCtrl.PlayM4_CloseFile(port)
        ClsPlayCtrl.PlayM4_FreePort(port)
    End Sub

    ''' <summary>
    ''' A save-as recording is filed like any other and copied to RecordSaveAs under the typed name.
    ''' </summary>
    <Fact>
    Public Sub RecordSaveAsIsCopiedUnderTypedName()
        Dim saved As String = Nothing
        AddHandler m_Mons.MonitorRecordSavedEvent, Sub(f, m) saved = f
        m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0)
        Dim mon = m_Mons.SelectedMonitor

        mon.ContextMenuStrip.Items.Find("TsmiRecordSaveAs", False)(0).PerformClick()
        Assert.True(Find(Of Panel)(mon, "PlRecSaveAsUI").Visible)
        Find(Of SysAppCtl.CtlTextBox)(mon, "CTxtRecSaveAs").Text = "gate"
        Find(Of Button)(mon, "BtnRecSaveAsOK").PerformClick()
        Assert.True(mon.IsRecording)
        Pump(1200)
        m_Mons.StopRecord(m_Dev.DeviceID)

        Assert.True(WaitFor(Function() saved IsNot Nothing, 5000))
        Assert.Equal(G_Config.RecordSaveAs.Replace("\", "/"), saved.Replace("\", "/"))
        Dim filed = Directory.GetFiles(Path.Combine(G_Config.RecordFolder, Format(Now, "yyyyMMdd"), "127.0.0.1_8000_1")).Single()
        Assert.Equal(File.ReadAllBytes(filed), File.ReadAllBytes(Path.Combine(G_Config.RecordSaveAs, "gate.mp4")))
    End Sub

    ''' <summary>
    ''' The tile's picture takes its clicks (select, enlarge), and its menu toggles sound and talk,
    ''' asks for full screen and closes every tile.
    ''' </summary>
    <Fact>
    Public Sub TileClicksAndMenuWorkTheGrid()
        Dim fullScreen As Boolean = False
        AddHandler m_Mons.SetFullScreenEvent, Sub(f) fullScreen = f
        m_Mons.SelectedMonitorIndex = 1
        m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0)
        m_Mons.SelectedMonitorIndex = 3
        m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 1)
        Assert.Equal(2, m_Mons.MonitorPreviewingCount)

        Dim pic = Find(Of PictureBox)(m_Mons.Monitors(1), "PicMonitor")
        Raise(pic, "OnClick", EventArgs.Empty)
        Assert.Equal(1, m_Mons.SelectedMonitorIndex)
        Assert.True(Find(Of Label)(m_Mons.Monitors(1), "LblTop").Visible)
        Raise(pic, "OnDoubleClick", EventArgs.Empty)
        Assert.True(m_Mons.MaxinumMonitorMode)
        Assert.False(m_Mons.Monitors(3).Visible)

        Dim item = Function(m As CtlMonitor, name As String) DirectCast(m.ContextMenuStrip.Items.Find(name, False)(0), ToolStripMenuItem)
        Dim mon = m_Mons.Monitors(1)
        item(mon, "TsmiSound").PerformClick()
        Assert.True(item(mon, "TsmiSound").Checked)
        item(mon, "TsmiTalk").PerformClick()
        Assert.True(item(mon, "TsmiTalk").Checked)
        item(mon, "TsmiTalk").PerformClick()
        Assert.False(item(mon, "TsmiTalk").Checked)
        item(mon, "TsmiFullScreen").PerformClick()
        Assert.True(fullScreen)
        Assert.True(item(m_Mons.Monitors(0), "TsmiFullScreen").Checked)
        ' One view's sound at a time: tile 3 takes it and tile 1's check follows; closing tile 1
        ' leaves tile 3's sound on, which then turns off without an error.
        Dim other = m_Mons.Monitors(3)
        Dim prompts As New List(Of String)
        AddHandler other.MonitorPromptMsgEvent, Sub(msg) prompts.Add(msg)
        item(other, "TsmiSound").PerformClick()
        Assert.False(item(mon, "TsmiSound").Checked)
        item(mon, "TsmiClose").PerformClick()
        item(other, "TsmiSound").PerformClick()
        Assert.False(item(other, "TsmiSound").Checked)
        Assert.Empty(prompts)
        item(mon, "TsmiCloseAll").PerformClick()
        Assert.Equal(0, m_Mons.MonitorPreviewingCount)
    End Sub

    ''' <summary>
    ''' With RecordDuration seconds the recording goes on in a new file each time; the free-disk
    ''' alert's DeleteOldestRecord then removes the first one.
    ''' </summary>
    <Fact>
    Public Sub RecordingIsCutAtDurationAndOldestIsDeleted()
        Dim saved As Integer = 0
        AddHandler m_Mons.MonitorRecordSavedEvent, Sub(f, m) saved += 1
        G_Config.RecordMode = 1
        G_Config.RecordDuration = 1
        m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0)
        m_Mons.SaveRecord(m_Dev.DeviceID)
        Assert.True(WaitFor(Function() saved >= 2, 6000))
        m_Mons.StopRecord(m_Dev.DeviceID)
        Pump(500)

        Dim folder = Path.Combine(G_Config.RecordFolder, Format(Now, "yyyyMMdd"), "127.0.0.1_8000_1")
        Dim before = Directory.GetFiles(folder).OrderBy(Function(f) f).ToArray()
        Assert.True(before.Length >= 3)
        m_Mons.SelectedMonitor.DeleteOldestRecord()
        Assert.Equal(before.Skip(1), Directory.GetFiles(folder).OrderBy(Function(f) f))
        G_Config.RecordDuration = 300
    End Sub

    ''' <summary>
    ''' A delayed preview counts down, keeps the picture black meanwhile, then shows it with the
    ''' delay held in the buffer.
    ''' </summary>
    <Fact>
    Public Sub DelayedPreviewCountsDownThenShowsPicture()
        Dim delayed As Integer = -1
        AddHandler m_Mons.MonitorDelayed, Sub(i, d) delayed = i
        Dim mon = m_Mons.SelectedMonitor

        mon.DelayPreview(m_Dev, 0, 3)
        Assert.Equal(mon.MonitorIndex, delayed)
        Assert.Equal(3, mon.DelayTime)
        Dim count = Find(Of Label)(mon, "LblCountBackwards")
        Assert.True(count.Visible)
        Pump(1500)
        Assert.InRange(CInt(count.Text), 1, 2)
        Assert.False(ShowsPicture(mon))

        Assert.True(WaitFor(Function() Not count.Visible, 3000))
        Assert.True(WaitFor(Function() ShowsPicture(mon), 3000))
        Pump(1200)
        Assert.Matches("Delay in 3s +Buffered [23]s", Find(Of Label)(mon, "LblDelayText").Text)
    End Sub

    ''' <summary>
    ''' The camera's text overlay appears as a checked box on the tile; its text edited and confirmed
    ''' reaches the camera.
    ''' </summary>
    <Fact>
    Public Sub OSDInfoShowsCameraOverlayAndSendsEditedText()
        m_Dev.ONVIF = New ClsONVIF(m_Dev.DeviceIP, m_Dev.UserName, m_Dev.Password)
        Dim osd As New ClsOSD.OSDStructure
        osd.Type = "Text"
        osd.Position.Type = "Custom"
        osd.Position.Pos.x = -0.5
        osd.Position.Pos.y = 0.5
        osd.TextString.Type = "Plain"
        osd.TextString.FontSize = 32
        osd.TextString.PlainText = "MonitorTests " & Guid.NewGuid().ToString("N").Substring(0, 6)
        osd.Token = m_Dev.ONVIF.MediaConf.OSD.CreateOSD(osd)
        Assert.NotEqual("", osd.Token)
        m_Dev.ONVIF.MediaConf.OSD.GetOSDs()
        Try
            m_Mons.ConnectRealPlay(m_Dev, m_Dev.Channel, 0)
            Dim mon = m_Mons.SelectedMonitor
            Dim reloaded As Boolean = False
            AddHandler mon.MonitorOSDReLoaded, Sub(i, d) reloaded = True

            mon.ContextMenuStrip.Items.Find("TsmiOSDInfo", False)(0).PerformClick()
            ' A cancelled edit is not kept: opened again, the editor shows the camera's text.
            mon.Controls.OfType(Of SysAppCtl.CtlCheckBox)().Single(Function(b) b.Text = osd.TextString.PlainText).Text = "Cancelled"
            Find(Of Button)(mon, "BtnOSDInfoCancel").PerformClick()
            mon.ContextMenuStrip.Items.Find("TsmiOSDInfo", False)(0).PerformClick()
            Dim box = mon.Controls.OfType(Of SysAppCtl.CtlCheckBox)().Single(Function(b) b.Text = osd.TextString.PlainText)
            Assert.True(box.Visible)
            Assert.True(box.Checked)
            box.Text = "Edited " & osd.TextString.PlainText
            Find(Of Button)(mon, "BtnOSDInfoOK").PerformClick()

            Assert.True(WaitFor(Function() reloaded, 10000))
            Assert.Equal("Edited " & osd.TextString.PlainText, m_Dev.ONVIF.MediaConf.OSD.OSDs(osd.Token).TextString.PlainText)
            Assert.Contains(mon.Controls.OfType(Of SysAppCtl.CtlCheckBox)(), Function(b) b.Text = "Edited " & osd.TextString.PlainText AndAlso b.Checked)
        Finally
            m_Dev.ONVIF.MediaConf.OSD.DeleteOSD(osd)
        End Try
    End Sub

End Class
