Imports System.IO
Imports DORTELIN
Imports Xunit

''' <summary>
''' Local playback (CtlLocalPlayBackList, CtlLocalPlayBack) and storage plans (CtlStoragePlan,
''' FrmPlanActionInfo, FrmMain's m_StoPlanBW) from Sub Main, on the simulated device of
''' stubs/DeviceSDK/devices.config shown live through the menu's tree.
''' </summary>
<Collection("DeviceSDK")>
Public Class PlaybackPlanTests
    ''' <summary>
    ''' Both tests log in with this superuser password through LogInAs before ShowLive adds the
    ''' device.
    ''' </summary>
    Private Const SUPER_PASSWORD As String = "<SUPERUSER_PASSWORD>"

    ''' <summary>
    ''' Puts the stand-in camera into the tree (as the points editor saves it, FrmMain then rebuilds
    ''' the trees) with its record and picture folders, and shows it live from the menu's tree.
    ''' </summary>
    Private Shared Function ShowLive(data As String) As Func(Of Boolean)()
        ' Runs on the main form: it points the record and picture folders into the test's data
        ' directory, so each run starts with empty folders.
        Return {OnMain(Sub(m)
                           G_Config.RecordFolder = Directory.CreateDirectory(Path.Combine(data, "Records")).FullName
                           G_Config.PictureFolder = Directory.CreateDirectory(Path.Combine(data, "Pictures")).FullName
                           Dim cfg = XDocument.Load(Path.Combine(AppContext.BaseDirectory, "devices.config")).Root.Element("Device")
                           G_Points.Add("Area", New ClsDBPoints.DBPointInfo With {.PointID = 1, .PointName = "Area"})
                           ' LoginID -1 and Channel 1 are passed as given; the other fields come
                           ' from the Device element of devices.config, so the device matches the
                           ' simulated one.
                           G_Devices.Add(New ClsDBDevices.DBDeviceInfo With {.DeviceID = 1, .DeviceName = "Cam", .PointID = 1, .LoginID = -1,
                               .DeviceIP = cfg.Element("Address").Value, .DevicePort = CInt(cfg.Element("SdkPort").Value),
                               .UserName = cfg.Element("User").Value, .Password = cfg.Element("Password").Value, .Channel = 1})
                           ' Points are saved before devices, the same order PTZTests uses; both
                           ' are saved before either tree is rebuilt from them.
                           G_Points.SavePoints()
                           G_Devices.SaveDevices()
                           m.CtlMenus1.InitMonitorPoints()
                           ' The storage-plan page keeps its own tree. It is rebuilt here too so
                           ' the later plan test can find its Device_Cam node.
                           m.CtlStoragePlan1.InitMonitorPoints()
                           Dim tree = m.CtlMenus1.CtlMonitorPoints1.TvMonitorPoints
                           Dim leaf = tree.Nodes.Find("RealTime_TsmiStreamType0", True)(0)
                           tree.SelectedNode = leaf
                           ' The main-stream leaf is selected before the double-click is raised,
                           ' so the handler gets the node both as its argument and as the
                           ' selection. The following step waits until the selected tile has a
                           ' play handle.
                           Raise(tree, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(leaf, MouseButtons.Left, 2, 0, 0))
                       End Sub),
                Function() G_FormMain.CtlMonitors1.SelectedMonitor.PlayHandle >= 0}
    End Function

    <Fact>
    Public Sub RecordingIsListedByDateAndPlayedBack()
        ' NewDataDir returns the test's data path, which ShowLive uses for the Records and
        ' Pictures folders.
        Dim data = NewDataDir()
        Dim m As FrmMain = Nothing
        Dim list As CtlLocalPlayBackList = Nothing
        Dim player As CtlLocalPlayBack = Nothing
        Dim buttons As SysAppCtl.CtlPicButton() = Nothing
        Dim dayFolder = ""
        Dim started As Date
        RunMain(60, Steps({LogInAs("dortelin", SUPER_PASSWORD)}, ShowLive(data), {
            OnMain(Sub(main)
                       m = main
                       list = m.CtlLocalPlayBackList1
                       player = m.CtlLocalPlayBack1
                       ' Expected folder: today's yyyyMMdd folder under RecordFolder, then a fixed
                       ' per-device subfolder. That subfolder name must match the one the program
                       ' builds for this device.
                       dayFolder = Path.Combine(G_Config.RecordFolder, Now.ToString("yyyyMMdd"), "127.0.0.1_8000_1")
                       m.CtlMonitors1.SelectedMonitor.SaveRecord()
                       ' The start time is taken right after recording begins. The next step waits
                       ' 3.5 s, so the listed duration must fall between 3 and 5.
                       started = Now
                   End Sub),
            Function() (Now - started).TotalSeconds >= 3.5,
            OnMain(Sub(main) m.CtlMonitors1.SelectedMonitor.StopRecord()),
            Function() Directory.Exists(dayFolder) AndAlso Directory.GetFiles(dayFolder, "*.mp4").Length = 1,
            OnMain(Sub(main)
                       ' The playback page lists the device's day folders; a click on the day lists its
                       ' recordings and a double-click plays one.
                       m.CtlMenus1.BtnPlayBack.PerformClick()
                       ' The player's buttons are hovered (their hover picture fills them) while it starts.
                       buttons = player.PlLocalPlayerButton.Controls.OfType(Of SysAppCtl.CtlPicButton)().Concat({player.PicOpenFile}).ToArray()
                       ' Each button's inner PictureBox2 gets a mouse-enter while playback starts.
                       ' The later size check proves hovering did not resize any button.
                       For Each b In buttons
                           Raise(b.Controls.Find("PictureBox2", False)(0), "OnMouseEnter", EventArgs.Empty)
                       Next
                       Dim tree = m.CtlMenus1.CtlMonitorPoints1.TvMonitorPoints
                       ' The root is selected first so that selecting Device_Cam is a real change
                       ' of selection, which is what fills the playback list.
                       tree.SelectedNode = tree.Nodes(0)
                       tree.SelectedNode = tree.Nodes.Find("Device_Cam", True)(0)
                       ' The first child of the first node is taken to be today's day folder. It
                       ' is the only one, because the data directory is new.
                       Dim day = list.TvLocalPlayBackList.Nodes(0).Nodes(0)
                       Assert.Equal(Now.ToString("yyyyMMdd"), day.Text)
                       ' A click on the day fills the grid. Exactly one row is expected, the
                       ' single mp4 waited for above.
                       Raise(list.TvLocalPlayBackList, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(day, MouseButtons.Left, 1, 0, 0))
                       Assert.Equal(1, list.CDgvLocalPlayBackList.Rows.Count)
                       Assert.InRange(CInt(list.CDgvLocalPlayBackList.Rows(0).Cells("colVideoDuration").Value), 3, 5)
                       ' The double-click on row 0 starts playback and enables the seek bar. Its
                       ' maximum is only checked to lie in a plausible 25 to 60 range.
                       Raise(list.CDgvLocalPlayBackList, "OnCellDoubleClick", New DataGridViewCellEventArgs(0, 0))
                       Assert.True(player.TbLocalPlayBack.Enabled)
                       Assert.InRange(player.TbLocalPlayBack.Maximum, 25, 60)
                   End Sub),
            Function() player.TbLocalPlayBack.Value > 0,
            Function()
                ' Hovered, each button kept its designed size, so the clicks hit the buttons they name.
                Assert.All(buttons, Sub(b) Assert.Equal(New Size(48, 48), b.Size))
                ' Fast doubles the speed; a frame step pauses it; the seek bar moves it.
                Raise(player.PicFast, "OnClick", EventArgs.Empty)
                ' One click on Fast from normal speed gives this label text.
                Assert.Equal("X 2", player.LblCurrentPlaySpeed.Text)
                Raise(player.PicForward, "OnClick", EventArgs.Empty)
                ' Integer division: with a maximum of 41 the bar goes to 20. The check below then
                ' accepts 19 to 21, allowing one frame step of drift.
                player.TbLocalPlayBack.Value = player.TbLocalPlayBack.Maximum \ 2
                Raise(player.TbLocalPlayBack, "OnScroll", EventArgs.Empty)
                Raise(player.PicForward, "OnClick", EventArgs.Empty)
                Assert.InRange(player.TbLocalPlayBack.Value, player.TbLocalPlayBack.Maximum \ 2 - 1, player.TbLocalPlayBack.Maximum \ 2 + 1)
                ' Play resumes after the frame steps. The last step waits until the seek bar is
                ' disabled, which shows that playback ended on its own.
                Raise(player.PicPlay, "OnClick", EventArgs.Empty)
                ' The sound button turns the file's sound on, then off again.
                Raise(player.PicSonic, "OnClick", EventArgs.Empty)
                ' Each click flips the tooltip between two texts, so two clicks return it to where
                ' it started.
                Assert.Equal("静音 关", player.PicSonic.ToolTip)
                Raise(player.PicSonic, "OnClick", EventArgs.Empty)
                Assert.Equal("静音 开", player.PicSonic.ToolTip)
                Return True
            End Function,
            Function() Not player.TbLocalPlayBack.Enabled}, CloseMain(), {Answer(True)}))
    End Sub

    <Fact>
    Public Sub PlanWithDateAndCaptureActionIsSavedAndCapturesAtItsTime()
        Dim data = NewDataDir()
        Dim m As FrmMain = Nothing
        Dim plan As CtlStoragePlan = Nothing
        Dim start As Date
        Dim stored As String = Nothing
        Dim icon = Path.Combine(Application.StartupPath, "data", "icons", "preset_1.png")
        RunMain(60, Steps({LogInAs("dortelin", SUPER_PASSWORD)}, ShowLive(data), {
            OnMain(Sub(main)
                       m = main
                       plan = m.CtlStoragePlan1
                       ' The device's preset 4, and a custom preset calling it with an icon as the
                       ' client settings write it; then the device is moved away.
                       Dim login = m.CtlMonitors1.SelectedMonitor.Device.LoginID
                       ' Preset 4 is stored at the current position, and that position is kept.
                       ' The capture action must later bring the device back to it.
                       Assert.True(ClsHCNetSDK.NET_DVR_PTZPreset_Other(login, 1, ClsHCNetSDK.SET_PRESET, 4))
                       stored = DevicePosition(login)
                       ' A stop flag of 0 starts the right pan at speed 7 and 1 stops it. The 300
                       ' ms run in between moves the device away from the preset.
                       ClsHCNetSDK.NET_DVR_PTZControlWithSpeed_Other(login, 1, ClsHCNetSDK.PAN_RIGHT, 0, 7)
                       Threading.Thread.Sleep(300)
                       ClsHCNetSDK.NET_DVR_PTZControlWithSpeed_Other(login, 1, ClsHCNetSDK.PAN_RIGHT, 1, 7)
                       Assert.NotEqual(stored, DevicePosition(login))
                       Directory.CreateDirectory(Path.GetDirectoryName(icon))
                       ' An 8x8 blank PNG is written as the icon file that PresetImage 1 refers
                       ' to. It lies under the startup folder, so the test deletes it at the end.
                       Using bmp As New Bitmap(8, 8)
                           bmp.Save(icon, Imaging.ImageFormat.Png)
                       End Using
                       G_Presets.Add(New ClsDBPresets.DBPresetInfo With {.PresetName = "custom0", .PresetValue = 4, .PresetTooltip = "Gate", .PresetImage = 1})
                       G_Presets.SavePresets()
                       ' System, Storage: the device picked in the page's tree gets a new plan, enabled
                       ' by its check box; a daily plan has one date.
                       m.CtlMenus1.BtnSystem.PerformClick()
                       ' This system-menu button opens the storage-plan tab, as the assertion
                       ' below checks.
                       Raise(m.CtlMenus1.CtlSystemMenus1.CtlPicButton5, "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
                       Assert.True(m.TabMain.TabPages.Contains(m.TpStoPlans))
                       Dim tree = plan.CtlMonitorPoints1.TvMonitorPoints
                       tree.SelectedNode = tree.Nodes.Find("Device_Cam", True)(0)
                       plan.BtnPlanAdd.PerformClick()
                       ' A click on the PlanEnabled cell of the new row 0 enables the plan. The
                       ' saved plan_enabled of 1 confirms it.
                       Raise(plan.CDgvPlans, "OnCellClick", New DataGridViewCellEventArgs(plan.CDgvPlans.Columns("PlanEnabled").Index, 0))
                       Assert.Equal(1, plan.CDgvPlanDates.Rows.Count)
                       ' BeginInvoke lets this step return before the modal dialog opens;
                       ' otherwise ShowDialog would block it. The next step polls Top until the
                       ' dialog is there.
                       plan.BeginInvoke(Sub() plan.BtnActionAdd0.PerformClick())
                   End Sub),
            Function()
                ' A capture action from a few seconds ahead, going to the custom preset first.
                Dim dlg = Top(Of FrmPlanActionInfo)()
                If dlg Is Nothing Then Return False
                ' Single throws unless the order list holds exactly one item, the custom preset.
                dlg.CtlPlanActionInfo1.LvOrders.Items.Cast(Of ListViewItem).Single().Checked = True
                ' Starting 6 s ahead leaves time to save and to check that no picture exists yet
                ' before the action fires.
                start = Now.AddSeconds(6)
                dlg.CtlPlanActionInfo1.CDtActStartTime.Value = start
                dlg.CtlPlanActionInfo1.CDtActEndTime.Value = start.AddMinutes(5)
                Return Click(dlg, "BtnOK")
            End Function,
            Function() Top(Of FrmPlanActionInfo)() Is Nothing,
            Function()
                ' device_id 1 is the device ShowLive added. Below, act_order 4 is the custom
                ' preset's PresetValue and the times are saved as HHmmss.
                Assert.Equal({"Storage Plan|0|1|1"}, Saved("select plan_name, plan_type, plan_enabled, device_id from dt_plans"))
                Assert.Equal({"00000000|111"}, Saved("select plan_date, plan_date_status from dt_plan_dates"))
                Assert.Equal({"0|" & start.ToString("HHmmss") & "|" & start.AddMinutes(5).ToString("HHmmss") & "|0|4"},
                             Saved("select act_type, act_start_time, act_end_time, act_interval, act_order from dt_plan_acts"))
                Assert.Equal(1, plan.CDgvActions0.Rows.Count)
                Assert.Empty(Directory.GetFiles(G_Config.PictureFolder))
                Return True
            End Function,
            Function() Directory.GetFiles(G_Config.PictureFolder, "*.jpg").Length > 0,
            Function()
                ' The capture time is the part after the last underscore of the first picture's
                ' name, parsed as yyyyMMddHHmmssfff. It must fall between 1 s before and 10 s
                ' after the planned start.
                Dim taken = Date.ParseExact(Path.GetFileNameWithoutExtension(Directory.GetFiles(G_Config.PictureFolder)(0)).Split("_"c).Last(), "yyyyMMddHHmmssfff", Nothing)
                Assert.InRange(taken, start.AddSeconds(-1), start.AddSeconds(10))
                Assert.Equal(stored, DevicePosition(m.CtlMonitors1.SelectedMonitor.Device.LoginID))
                ' The slot's end is edited twice before one save, as the slot grid does.
                Dim act As ClsPlanActions.PlanActionInfo = plan.CDgvActions0.Rows(0).Tag
                ' The end time is updated to 6 and then 7 minutes under the same date, type and
                ' start keys before one save. The single saved row with the 7-minute end shows the
                ' second update replaced the first.
                For Each minutes In {6, 7}
                    act.ActionEndTime = start.AddMinutes(minutes).ToString("HHmmss")
                    Assert.True(G_Plans.PlanDates.Actions.UpdateAction(act.PlanDateID, act.ActionType, act.ActionStartTime, act))
                Next
                Assert.True(G_Plans.PlanDates.Actions.SavePlanActions())
                Assert.Equal({start.AddMinutes(7).ToString("HHmmss")}, Saved("select act_end_time from dt_plan_acts"))
                Return True
            End Function}, CloseMain(), {Answer(True)}))
        File.Delete(icon)
    End Sub

    ''' <summary>
    ''' Runs the query, and for each row of the first table joins all column values with "|".
    ''' </summary>
    Private Shared Function Saved(sql As String) As String()
        Return G_DBWorker.GetDataSet(sql).Tables(0).Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function
End Class
