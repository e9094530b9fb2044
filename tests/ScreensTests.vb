Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports DORTELIN
Imports SysAppCtl
Imports Xunit

''' <summary>
''' The client settings page, the image tool page and the device config tabs (CtlConfig,
''' CtlImageTool, CtlDeviceInfo/CtlDeviceNetwork in CtlDeviceConfig), driven through their own
''' buttons and boxes on a shown form, on a fresh data.db made as Main makes it. The device tabs talk
''' to the simulated device of devices.config through the SDK stand-in. Needs a display: xvfb-run.
''' </summary>
<Collection("DeviceSDK")>
Public Class ScreensTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own temp folder, data.db and
    ''' folders.
    ''' </summary>
    Private ReadOnly m_Dir As String
    ''' <summary>
    ''' Hosts the page under test; disposing it in Dispose also disposes the pages it holds.
    ''' </summary>
    Private ReadOnly m_Form As New Form

    ''' <summary>
    ''' Sets up the globals that the pages read, in the order Main would: the database connection
    ''' and its tables first, then the config, presets and language worker, and finally the SDK.
    ''' </summary>
    Public Sub New()
        m_Dir = Path.Combine(Path.GetTempPath(), "dortelin-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_Dir)
        ' The Data folder copied beside the test output; the table scripts and lang.db are read
        ' from there.
        Dim data = Path.Combine(AppContext.BaseDirectory, "Data")
        ' data.db from the table scripts, as Main creates it on first start.
        G_DBWorker = New SysDBLib.ClsDBWorker()
        G_DBWorker.CreateDB(Path.Combine(m_Dir, "data.db"))
        G_DBWorker.ConnectionDB(Path.Combine(m_Dir, "data.db"))
        ' Each file under Script/table is run as one batch against the new data.db.
        For Each f In Directory.GetFiles(Path.Combine(data, "Script", "table"))
            G_DBWorker.ExecuteNonQuery(File.ReadAllText(f))
        Next
        ' Made only after the tables exist.
        G_Config = New ClsDBConfig()
        ' The folders in the temp folder, not beside the test runner (Application.StartupPath).
        For Each name In {"Logs", "Pictures", "Records", "SaveAs"}
            Directory.CreateDirectory(Path.Combine(m_Dir, name))
        Next
        ' All four folders point into m_Dir, so nothing is written beside the test runner.
        G_Config.LogFolder = Path.Combine(m_Dir, "Logs")
        G_Config.PictureFolder = Path.Combine(m_Dir, "Pictures")
        G_Config.RecordFolder = Path.Combine(m_Dir, "Records")
        G_Config.RecordSaveAs = Path.Combine(m_Dir, "SaveAs")
        G_Presets = New ClsDBPresets()
        G_LangWK = New SysLang.ClsLangWorker(Path.Combine(data, "lang.db"))
        ' Texts in the pages come from language ID 0.
        G_LangWK.CurrentLangID = 0
        ' Initialises the SDK before any device login or local config read in the tests.
        ClsHCNetSDK.NET_DVR_Init()
        ' Gives the docked page room to lay out its controls.
        m_Form.Size = New Size(1000, 800)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Form.Dispose()
    End Sub

    ''' <summary>
    ''' Puts a page on the shown form, as FrmMain's tab pages hold them.
    ''' </summary>
    Private Function Show(Of T As Control)(page As T) As T
        ' Docks the page to fill the form, shows the form and runs DoEvents, so load and layout
        ' handlers have run before the test reads any control.
        page.Dock = DockStyle.Fill
        m_Form.Controls.Add(page)
        m_Form.Show()
        Application.DoEvents()
        Return page
    End Function

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Single, unlike First, fails when the name is missing or appears twice on the page.
        Return CType(parent.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>
    ''' Init fills the boxes from G_Config. After changes and OK, a new ClsDBConfig must read the
    ''' same values back. The SDK's local file size must match the record duration.
    ''' </summary>
    <Fact>
    Public Sub ConfigShowsAndSavesSettingsThroughClsDBConfig()
        Dim page = Show(New CtlConfig())
        page.Init()
        page.SetLang()
        Dim picFolder = Find(Of CtlTextBox)(page, "CTxtPictureFolder")
        Assert.Equal(G_Config.PictureFolder, picFolder.Text)
        Assert.Equal(G_Config.PictureFormat, Find(Of CtlComboBox)(page, "CCboPictureFormat").SelectedValue)

        ' A folder that does not exist yet is made on OK.
        Dim newFolder = Path.Combine(m_Dir, "Pictures2")
        picFolder.Text = newFolder
        Find(Of CtlComboBox)(page, "CCboPictureFormat").SelectedValue = "BMP"
        Find(Of CtlComboBox)(page, "CCboRecordMode").SelectedValue = "0"
        ' Entered as 300 and saved in bytes: 300 × 1024 × 1024 = 314,572,800.
        Find(Of CtlTextBox)(page, "CTxtRecordDuration").Text = "300"
        Dim okRaised = False
        AddHandler page.OKButtonClicked, Sub() okRaised = True
        Find(Of Button)(page, "BtnOK").PerformClick()

        Assert.True(okRaised)
        Dim saved As New ClsDBConfig()
        Assert.Equal(newFolder, saved.PictureFolder)
        Assert.True(Directory.Exists(newFolder))
        Assert.Equal("BMP", saved.PictureFormat)
        Assert.Equal(300L * 1024 * 1024, saved.RecordDuration)
        ' The next recording is cut at the new size.
        Dim ptr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG)))
        ' Reads the SDK's local general config into unmanaged memory sized for the structure. It
        ' is copied out and freed before the comparison.
        Assert.True(ClsHCNetSDK.NET_DVR_GetSDKLocalCfg(17, ptr))
        Dim cfg = CType(Marshal.PtrToStructure(ptr, GetType(ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG)), ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG)
        Marshal.FreeHGlobal(ptr)
        ' The same 314,572,800 bytes as RecordDuration, here as an unsigned value.
        Assert.Equal(300UL * 1024 * 1024, cfg.i64FileSize)
    End Sub

    <Fact>
    Public Sub PresetAddedInConfigModeIsSavedAndShownOnThePTZPage()
        Dim page = Show(New CtlConfig())
        page.Init()
        ' The count before the add, so that the later counts can be compared against it.
        Dim count = G_Presets.Presets.Count
        Find(Of Button)(page, "BtnPresetAdd").PerformClick()
        Find(Of CtlTextBox)(page, "CTxtPresetValue").Text = "7"
        Find(Of CtlTextBox)(page, "CTxtPresetTooltip").Text = "Gate"
        ' The image chosen for it is written where the preset buttons load it from.
        Dim key = page.CtlCustomPresets1.PresetImages.Keys.Last()
        Find(Of CtlComboBox)(page, "CCboPresetImage").SelectedValue = CStr(key)
        Assert.Equal("preset_" & key & ".png", page.CtlCustomPresets1.SelectedPresetImage)
        Find(Of Button)(page, "BtnOK").PerformClick()

        ' Read through a fresh ClsDBPresets, so the values come from the database and not from the
        ' page; Single fails if "Gate" was saved twice.
        Dim preset = New ClsDBPresets().Presets.Single(Function(p) p.PresetTooltip = "Gate")
        Assert.Equal(7, preset.PresetValue)
        Assert.Equal(key, preset.PresetImage)
        ' The icon is written under Application.StartupPath, outside m_Dir, so it is deleted here.
        File.Delete(Path.Combine(Application.StartupPath, "data", "icons", "preset_" & key & ".png"))
        Assert.Equal(count + 1, New ClsDBPresets().Presets.Count)
        ' The PTZ page's presets are built from the same G_Presets.
        Dim ptz As New CtlCustomPresets()
        ' Init builds the preset buttons from G_Presets, each named after its preset; Find with
        ' False searches direct children only.
        ptz.Init()
        Assert.Single(ptz.Controls.Find(preset.PresetName, False))

        ' Removing the selected one and saving takes it out of the database again.
        Find(Of Button)(page, "BtnPresetAdd").PerformClick()
        Find(Of Button)(page, "BtnPresetRemove").PerformClick()
        Find(Of Button)(page, "BtnOK").PerformClick()
        Assert.Equal(count + 1, New ClsDBPresets().Presets.Count)
    End Sub

    <Fact>
    Public Sub ImageToolOpensPictureFilesIntoItsTiles()
        Dim tool = Show(New CtlImageTool())
        Dim files As New List(Of String)
        For i As Integer = 1 To 5
            ' Widths from 21 to 25 tell the pictures apart, so the width check below proves the
            ' order in which they were loaded.
            Using bmp As New Bitmap(20 + i, 10)
                files.Add(Path.Combine(m_Dir, "pic" & i & ".png"))
                bmp.Save(files.Last(), Imaging.ImageFormat.Png)
            End Using
        Next
        ' OpenFiles returns how many files it opened.
        Assert.Equal(5, tool.OpenFiles(files.ToArray()))
        Dim tiles = Find(Of CtlImages)(tool, "CtlImages1")
        Assert.Equal({21, 22, 23, 24, 25}, tiles.Images.Take(5).Select(Function(t) t.Image.Width).ToArray())
        ' Five pictures do not fit the four tiles shown, so nine are shown.
        Assert.Equal(9, tiles.ImageCount)
        ' The fifth tile is shown only after the switch to nine tiles.
        Assert.True(tiles.Images(4).Visible)
    End Sub

    ''' <summary>
    ''' Logs in to the simulated device with the user and password of devices.config.
    ''' </summary>
    Private Function LoginDevice(ByRef device As XmlNode) As Integer
        ' Takes the first Device of the devices.config next to the SDK assembly. The node is
        ' handed back ByRef, so callers can compare the page against the same entry.
        Dim doc As New XmlDocument
        doc.Load(Path.Combine(Path.GetDirectoryName(GetType(ClsHCNetSDK).Assembly.Location), "devices.config"))
        device = doc.SelectSingleNode("/Devices/Device")
        Dim info As ClsHCNetSDK.NET_DVR_DEVICEINFO_V40
        Dim errorMsg As String = ""
        ' A negative ID is a failed login, and the assertion then reports the SDK's error message.
        Dim loginID = HCLoginDevice(device("Address").InnerText, device("SdkPort").InnerText, device("User").InnerText, device("Password").InnerText, info, errorMsg)
        Assert.True(loginID >= 0, errorMsg)
        Return loginID
    End Function

    Private Function ShowDeviceConfig(loginID As Integer) As CtlDeviceConfig
        ' Clearing the form first leaves only one page, so Find's Single is not tripped by a
        ' second page with the same control names.
        m_Form.Controls.Clear()
        Dim page = Show(New CtlDeviceConfig())
        page.Init()
        ' The tests read the boxes right after this returns, so setting LoginID is what fills them
        ' from the device.
        page.LoginID = loginID
        Return page
    End Function

    ''' <summary>
    ''' Changes the name (with Chinese characters) and the number, then applies them. A fresh page
    ''' reads them back from the device, and the XML tab checks the same name. The name is then
    ''' restored so that other tests comparing against devices.config still pass.
    ''' </summary>
    <Fact>
    Public Sub DeviceInfoLoadsAndAppliesThroughTheSDK()
        Dim device As XmlNode = Nothing
        Dim loginID = LoginDevice(device)
        Dim page = ShowDeviceConfig(loginID)
        Assert.Equal(device("Name").InnerText, Find(Of CtlTextBox)(page, "CTxtDeviceName").Text)
        Assert.Equal(device("SerialNumber").InnerText, Find(Of CtlTextBox)(page, "CTxtSerialNumber").Text)
        Assert.Equal(device("FirmwareVersion").InnerText, Find(Of CtlTextBox)(page, "CTxtFirmwareVersion").Text)
        Assert.Equal(loginID, Find(Of CtlDeviceXML)(page, "CtlDeviceXML1").LoginID)

        Find(Of CtlTextBox)(page, "CTxtDeviceName").Text = "Gate 大门"
        Find(Of CtlTextBox)(page, "CTxtDeviceNo").Text = "12"
        Find(Of Button)(page, "BtnApply").PerformClick()

        ' A new page, so the values come back from the device and not from the old boxes.
        page = ShowDeviceConfig(loginID)
        Assert.Equal("Gate 大门", Find(Of CtlTextBox)(page, "CTxtDeviceName").Text)
        Assert.Equal("12", Find(Of CtlTextBox)(page, "CTxtDeviceNo").Text)
        ' The XML page's request gets the same name back, Chinese included.
        page.TabDeviceConfig.SelectedTab = page.TpDeviceXML
        Dim xml = Find(Of CtlDeviceXML)(page, "CtlDeviceXML1")
        Find(Of CtlTextBox)(xml, "CTxtCmd").Text = "GET /ISAPI/System/deviceInfo"
        Find(Of Button)(xml, "BtnXML").PerformClick()
        Assert.Contains("<deviceName>Gate 大门</deviceName>", Find(Of CtlTextBox)(xml, "CTxtOutputXML").Text)
        ' Apply is pressed with the info tab selected, as in the first apply.
        page.TabDeviceConfig.SelectedTab = page.TpDeviceInfo
        Find(Of CtlTextBox)(page, "CTxtDeviceName").Text = device("Name").InnerText
        Find(Of Button)(page, "BtnApply").PerformClick()
        ' Releases the login.
        HCLogoutDevice(loginID)
    End Sub

    <Fact>
    Public Sub DeviceNetworkLoadsAndAppliesThroughTheSDK()
        Dim device As XmlNode = Nothing
        Dim loginID = LoginDevice(device)
        Dim page = ShowDeviceConfig(loginID)
        Assert.Equal(device("Address").InnerText, Find(Of CtlTextBox)(page, "CTxtIPAddress").Text)
        Assert.Equal(device("Gateway").InnerText, Find(Of CtlTextBox)(page, "CTxtGateway").Text)
        ' devices.config writes the MAC with dashes and the page shows it in lower case with
        ' colons, so "AA-BB" is compared as "aa:bb".
        Assert.Equal(LCase(Replace(device("MAC").InnerText, "-", ":")), Find(Of CtlTextBox)(page, "CTxtMACAddress").Text)

        ' The network tab is selected before editing and applying.
        Find(Of TabControl)(page, "TabDeviceConfig").SelectedIndex = 1
        Find(Of CtlTextBox)(page, "CTxtGateway").Text = "127.0.0.253"
        Find(Of CtlTextBox)(page, "CTxtDNS1").Text = "127.0.0.9"
        Find(Of Button)(page, "BtnApply").PerformClick()

        ' A new page, so gateway and DNS are read back from the device.
        page = ShowDeviceConfig(loginID)
        Assert.Equal("127.0.0.253", Find(Of CtlTextBox)(page, "CTxtGateway").Text)
        Assert.Equal("127.0.0.9", Find(Of CtlTextBox)(page, "CTxtDNS1").Text)
        Find(Of TabControl)(page, "TabDeviceConfig").SelectedIndex = 1
        ' Puts the gateway and DNS of devices.config back.
        Find(Of CtlTextBox)(page, "CTxtGateway").Text = device("Gateway").InnerText
        Find(Of CtlTextBox)(page, "CTxtDNS1").Text = device("DNS1").InnerText
        Find(Of Button)(page, "BtnApply").PerformClick()
        HCLogoutDevice(loginID)
    End Sub

    ''' <summary>
    ''' FrmMain is never shown here. Its private LoadDeviceConfig is called with a device holding a
    ''' live login, and its device config page must get that login and load the device's name. The
    ''' form is disposed before the logout.
    ''' </summary>
    <Fact>
    Public Sub FrmMainHandsTheDeviceConfigPageTheLoginOfTheDevice()
        Dim device As XmlNode = Nothing
        ' DeviceID and DeviceName are set directly, while LoginID comes from a real login to the
        ' simulated device.
        Dim dev As New ClsDBDevices.DBDeviceInfo With {.DeviceID = 1, .DeviceName = "Gate", .LoginID = LoginDevice(device)}
        Using frm As New FrmMain()
            ' As the device tree's "device info" item calls it.
            GetType(FrmMain).GetMethod("LoadDeviceConfig", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, {dev})
            Dim page = Find(Of CtlDeviceConfig)(frm, "CtlDeviceConfig1")
            Assert.Equal(dev.LoginID, page.LoginID)
            Assert.Equal(device("Name").InnerText, Find(Of CtlTextBox)(page, "CTxtDeviceName").Text)
        End Using
        ' Logs out after the form is gone.
        HCLogoutDevice(dev.LoginID)
    End Sub
End Class
