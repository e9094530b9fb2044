Imports System.IO
Imports DORTELIN
Imports Xunit

''' <summary>
''' The PTZ page (CtlPTZ with its preset grid and custom presets) and the colour page (CtlImageColor)
''' of the menu, from Sub Main, on the simulated device of stubs/DeviceSDK/devices.config shown live
''' from the menu's tree. The device's position is read back through the program's ISAPI call.
''' </summary>
<Collection("DeviceSDK")>
Public Class PTZTests
    Private ReadOnly m_Cfg As XElement = XDocument.Load(Path.Combine(AppContext.BaseDirectory, "devices.config")).Root.Element("Device")
    Private m As FrmMain

    ''' <summary>
    ''' Logs in, adds an area and the device through ClsDBPoints/ClsDBDevices, rebuilds the menu's tree
    ''' as FrmMain does after a save and double-clicks the device's main stream.
    ''' </summary>
    Private Function ShowDeviceLive() As Func(Of Boolean)()
        Return {LogInAs("dortelin", "<SUPERUSER_PASSWORD>"),
            OnMain(Sub(main)
                       m = main
                       G_Points.Add("PTZ area", New ClsDBPoints.DBPointInfo With {.PointID = 901, .PointName = "PTZ area"})
                       G_Points.SavePoints()
                       G_Devices.Add(New ClsDBDevices.DBDeviceInfo With {.DeviceID = 901, .PointID = 901, .DeviceName = "PTZ cam", .LoginID = -1,
                           .DeviceIP = m_Cfg.Element("Address").Value, .DevicePort = CInt(m_Cfg.Element("SdkPort").Value),
                           .UserName = m_Cfg.Element("User").Value, .Password = m_Cfg.Element("Password").Value})
                       G_Devices.SaveDevices()
                       m.CtlMenus1.InitMonitorPoints()
                   End Sub),
            AddressOf DoubleClickMainStream,
            Function() m.CtlMonitors1.SelectedMonitor.PlayHandle >= 0}
    End Function

    ''' <summary>
    ''' Double-clicks the device's main stream in the menu's tree: shown live in the selected tile.
    ''' </summary>
    Private Function DoubleClickMainStream() As Boolean
        Dim tv = m.CtlMenus1.CtlMonitorPoints1.TvMonitorPoints
        tv.SelectedNode = tv.Nodes.Find("RealTime_TsmiStreamType0", True).First()
        Raise(tv, "OnNodeMouseDoubleClick", New TreeNodeMouseClickEventArgs(tv.SelectedNode, MouseButtons.Left, 2, 0, 0))
        Return True
    End Function

    Private Function Position() As String
        Return DevicePosition(m.CtlMonitors1.SelectedMonitor.Device.LoginID)
    End Function

    ''' <summary>
    ''' Presses a button of the PTZ page with the mouse for a moment.
    ''' </summary>
    Private Shared Function Press(btn As Control) As Boolean
        Dim e As New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0)
        Raise(btn, "OnMouseDown", e)
        Threading.Thread.Sleep(400)
        Raise(btn, "OnMouseUp", e)
        Return True
    End Function

    <Fact>
    Public Sub MovesAndPresetsReachTheDeviceAndTheStatusBar()
        NewDataDir()
        Dim ptz As CtlPTZ = Nothing
        Dim stored As String = Nothing
        RunMain(60, ShowDeviceLive().Concat({
            Function()
                ptz = m.CtlMenus1.CtlPTZ1
                m.CtlMenus1.BtnPTZ.PerformClick()
                Return ptz.CDgvPresets.Rows.Count = CInt(m_Cfg.Element("Presets").Value)
            End Function,
            Function()
                ' A click on a plain picture button keeps its highlight colour.
                Raise(ptz.PictureBox1.Controls.Find("PictureBox2", False)(0), "OnClick", EventArgs.Empty)
                Assert.Equal(SystemColors.Highlight, ptz.PictureBox1.Controls.Find("PictureBox1", False)(0).BackColor)
                Dim before = Position()
                Press(ptz.PicPTZRight)
                Assert.NotEqual(before, Position())
                stored = Position()
                Raise(ptz.CDgvPresets, "OnCellMouseEnter", New DataGridViewCellEventArgs(1, 2))
                Return Click(m, "PicSetPresetSet")
            End Function,
            CloseMessage(button:="Yes"),
            Function() m.TsslblMsg.Text = "Preset 3 set successfully.",
            Function()
                Press(ptz.PicPTZTop)
                Press(ptz.PicPTZZoonIn)
                Assert.NotEqual(stored, Position())
                Return Click(m, "PicGotoPresetSet")
            End Function,
            Function() m.TsslblMsg.Text = "Preset 3 called successfully." AndAlso Position() = stored,
            Function()
                ' A custom preset (set up in the client settings) calls its preset value.
                Press(ptz.PicPTZLeft)
                G_Presets.Add(New ClsDBPresets.DBPresetInfo With {.PresetName = "custom0", .PresetValue = 3, .PresetTooltip = "Gate", .PresetImage = -1})
                G_Presets.SavePresets()
                m.CtlMenus1.InitCustomPresets()
                m.TsslblMsg.Text = ""
                Return Click(m, "custom0")
            End Function,
            Function() m.TsslblMsg.Text = "Preset 3 called successfully." AndAlso Position() = stored
        }).Concat(CloseMain()).Concat({Answer(True)}).ToArray())
    End Sub

    <Fact>
    Public Sub ColourOfTheSelectedLiveViewIsReadAndChanged()
        NewDataDir()
        Dim colour As CtlImageColor = Nothing
        RunMain(60, ShowDeviceLive().Concat({
            Function()
                colour = m.CtlMenus1.CtlImageColor1
                m.CtlMenus1.BtnPicColor.PerformClick()
                Return colour.TbBrightness.Value = 6 AndAlso colour.TbTone.Value = 6
            End Function,
            Function()
                colour.TbContrast.Value = 9
                Raise(colour.TbContrast, "OnScroll", EventArgs.Empty)
                Dim b, c, s, h As Integer
                Assert.True(ClsHCNetSDK.NET_DVR_ClientGetVideoEffect(m.CtlMonitors1.SelectedMonitor.PlayHandle, b, c, s, h))
                Assert.Equal({6, 9, 6, 6}, {b, c, s, h})
                ' The same device shown in the empty next tile: its own colour is read.
                Raise(m.CtlMonitors1.Monitors(1), "OnClick", EventArgs.Empty)
                Return DoubleClickMainStream()
            End Function,
            Function() m.CtlMonitors1.Monitors(1).PlayHandle >= 0 AndAlso colour.TbContrast.Value = 6
        }).Concat(CloseMain()).Concat({Answer(True)}).ToArray())
    End Sub
End Class
