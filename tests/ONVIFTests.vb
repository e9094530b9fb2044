Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Threading
Imports SysONVIF
Imports SysONVIF.MediaConf
Imports Xunit

''' <summary>
''' SysONVIF against the stand-in camera (stubs/OnvifCamera, started by tests/run or .ci/run). Its
''' address, port, user and password come from the camera's own OnvifCamera.config.
''' </summary>
Public Class ONVIFTests

    Private Shared Function Camera(ByVal name As String) As String
        Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "OnvifCamera.config")
        If Not IO.File.Exists(file) Then
            file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "stubs", "OnvifCamera", "OnvifCamera.config")
        End If
        Return XDocument.Load(file).Root.Element(name).Value.Trim()
    End Function

    ''' <summary>
    ''' The device's "ip" as the program gives it; a port other than 80 is added as ip:port. Waits up
    ''' to 10 s for the camera to listen.
    ''' </summary>
    Private Shared Function Host() As String
        For i = 1 To 50
            Try
                Using tcp As New TcpClient(Camera("Address"), CInt(Camera("Port")))
                End Using
                Exit For
            Catch ex As SocketException
                Thread.Sleep(200)
            End Try
        Next
        Return Camera("Address") & If(Camera("Port") = "80", "", ":" & Camera("Port"))
    End Function

    Private Shared Function Login(Optional ByVal password As String = Nothing) As ClsONVIF
        Return New ClsONVIF(Host(), Camera("User"), If(password, Camera("Password")))
    End Function

    Private Shared Function TextOSD(ByVal token As String, ByVal text As String) As ClsOSD.OSDStructure
        Dim osd As New ClsOSD.OSDStructure
        osd.Token = token
        osd.Type = "Text"
        osd.Position.Type = "Custom"
        osd.Position.Pos.x = 0.454545
        osd.Position.Pos.y = -0.777778
        osd.TextString.Type = "Plain"
        osd.TextString.FontSize = 32
        osd.TextString.FontColor.X = 16
        osd.TextString.FontColor.Y = 128
        osd.TextString.FontColor.Z = 128
        osd.TextString.PlainText = text
        Return osd
    End Function

    <Fact>
    Public Sub ReadsClockIdentityAndNetwork()
        Dim dm = Login().DeviceManagement
        Assert.InRange(dm.SystemDateAndTime.UTCDateTime, DateTime.UtcNow.AddMinutes(-1), DateTime.UtcNow.AddMinutes(1))
        Assert.InRange(dm.SystemDateAndTime.LocalDateTime, DateTime.Now.AddMinutes(-1), DateTime.Now.AddMinutes(1))
        Assert.Equal(Camera("Model"), dm.DeviceInformation.Model)
        Assert.Equal(Camera("SerialNumber"), dm.DeviceInformation.SerialNumber)
        Assert.Equal(Camera("Address"), dm.NetworkInterfaces.IPv4.Address)
        Assert.Equal(Camera("HwAddress"), dm.NetworkInterfaces.Info.HwAddress)
        Assert.Equal(Camera("Hostname"), dm.HostnameInformation.Name)
        Assert.Equal(Camera("Gateway"), dm.NetworkGateway.IPv4Address)
        Assert.Equal(Camera("DNS"), dm.DNSInformation.DNSManual.IPv4Address)
        Assert.Equal(CInt(Camera("Port")), dm.NetworkProtocols("HTTP").Port)
    End Sub

    ''' <summary>
    ''' Create, read back, change and delete one overlay, under a culture whose decimal separator
    ''' is a comma (positions must still go over the wire as 0.45).
    ''' </summary>
    <Fact>
    Public Sub OSDIsCreatedChangedAndDeleted()
        Dim saved = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            Dim osd = Login().MediaConf.OSD
            Dim token = "TestOsd_" & Guid.NewGuid().ToString("N").Substring(0, 8)
            Assert.Equal(token, osd.CreateOSD(TextOSD(token, "Gate <A> & B")))
            Assert.False(osd.OSDs.ContainsKey(token))
            osd.GetOSDs()
            Dim got = osd.OSDs(token)
            Assert.Equal("Gate <A> & B", got.TextString.PlainText)
            Assert.Equal(0.454545, got.Position.Pos.x)
            Assert.Equal(-0.777778, got.Position.Pos.y)
            Assert.Equal(128.0, got.TextString.FontColor.Y)

            got.TextString.PlainText = "Changed"
            Assert.True(osd.SetOSD(got))
            osd.GetOSDs()
            Assert.Equal("Changed", osd.OSDs(token).TextString.PlainText)

            Assert.True(osd.DeleteOSD(got))
            osd.GetOSDs()
            Assert.False(osd.OSDs.ContainsKey(token))
        Finally
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub

    ''' <summary>
    ''' An empty token lets the camera choose one, as FrmLogin does; the date/time overlay keeps its
    ''' formats.
    ''' </summary>
    <Fact>
    Public Sub CameraNamesAnOSDCreatedWithoutToken()
        Dim onvif = Login()
        Dim osd = TextOSD("", "")
        osd.TextString.Type = "DateAndTime"
        osd.TextString.DateFormat = "yyyy-MM-dd"
        osd.TextString.TimeFormat = "HH:mm:ss"
        Dim token = onvif.MediaConf.OSD.CreateOSD(osd)
        Assert.NotEqual("", token)
        onvif.MediaConf.OSD.GetOSDs()
        Assert.Equal("yyyy-MM-dd", onvif.MediaConf.OSD.OSDs(token).TextString.DateFormat)
        Assert.Equal("HH:mm:ss", onvif.MediaConf.OSD.OSDs(token).TextString.TimeFormat)
        Assert.True(onvif.MediaConf.OSD.DeleteOSD(onvif.MediaConf.OSD.OSDs(token)))
    End Sub

    ''' <summary>
    ''' A wrong password gets nothing and throws nothing, and does not spoil another login's
    ''' credentials.
    ''' </summary>
    <Fact>
    Public Sub WrongPasswordGetsNoData()
        Dim good = Login()
        Dim bad = Login(Camera("Password") & "x")
        Assert.Null(bad.DeviceManagement.DeviceInformation.Model)
        Assert.Empty(bad.MediaConf.OSD.OSDs)
        Assert.Equal("", bad.MediaConf.OSD.CreateOSD(TextOSD("TestOsd_bad", "bad")))

        Dim token = good.MediaConf.OSD.CreateOSD(TextOSD("", "good"))
        good.MediaConf.OSD.GetOSDs()
        Assert.True(good.MediaConf.OSD.OSDs.ContainsKey(token))
        Assert.False(good.MediaConf.OSD.OSDs.ContainsKey("TestOsd_bad"))
        good.MediaConf.OSD.DeleteOSD(good.MediaConf.OSD.OSDs(token))
    End Sub
End Class
