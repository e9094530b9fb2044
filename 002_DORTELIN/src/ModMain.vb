' Starts the application and holds its shared state in module fields. Main runs a fixed sequence:
' single-instance and administrator checks, an optional database reset, npf service setup,
' database creation or opening with table and upgrade scripts, configuration, language, login,
' background device SDK initialization, and finally the main form's message loop. The order
' matters because the configuration supplies the log folder and language ID, and the language
' worker supplies later messages. The login helpers wrap two device SDKs and return handles the
' caller must keep for logout. The npf helpers drive the sc command and parse its text output.
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports SysAppCtl.Com_Panel_MessageBox
Imports SysDBLib
Imports SysLang
Imports SysUtility.ClsLog
Imports SysUtility.modUtility

Public Module ModMain
    Public Const G_VERSION As String = "2.3.1.1" '当前版本号

    '消息框标题
    Public G_MSG_TITLE As String
    Public G_APP_NAME As String 'Application Name
    Public G_SuperUser As ClsDBUsers.DBUserInfo

    '登录窗口
    Public G_FormLogin As FrmLogin
    '主窗口
    Public G_FormMain As FrmMain
    '等待窗口
    Public G_FormWait As FrmWaiting
    '数据对象
    Public G_DBWorker As SysDBLib.ClsDBWorker
    Public G_Config As ClsDBConfig
    ''' <summary>
    ''' G_Points, G_Devices and G_Plans stay Nothing until LogIn succeeds in Main, whereas G_Config,
    ''' G_Users, G_Presets and G_OSDs already exist when the login dialog opens.
    ''' </summary>
    Public G_Points As ClsDBPoints 'Points
    Public G_Devices As ClsDBDevices 'Devices
    Public G_Users As ClsDBUsers 'Users
    Public G_Presets As ClsDBPresets 'Presets
    Public G_OSDs As ClsDBOSDs 'OSDs
    '多语言数据对象
    Public G_LangWK As SysLang.ClsLangWorker
    '布防计划数组
    Public G_Plans As ClsPlans
    '正在连接的设备
    Public G_ConnectingDevices As Dictionary(Of Integer, Integer)
    Public G_RecordingDevices As Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo)
    '所有播放窗口及树视图正在显示的设备信息，用于保持播放与树状图中设备正确的连接关系（断线重连或登录失败重新登录时需要用到）
    Public G_DisDeviceInfos As Dictionary(Of Integer, ClsDBDevices.DBDeviceInfo)
    '正在编辑的OSD的通道ID，可多通道同时编辑OSD
    Public G_OSDEditing As Dictionary(Of Integer, Integer)
    '正在设置录像另存数据的通道ID，可多通道同时设置录像另存数据
    Public G_RecSaveAsSettingUp As Dictionary(Of Integer, Integer) 'Key=ChannelID, Value=RecSaveAs

    '-------------------------------------------------------------------------------
    '函数定义
    Public Sub Main()
        ' Times only the construction of FrmMain, and is released once that measurement is logged.
        Dim watch As New Stopwatch

        Dim wid = System.Security.Principal.WindowsIdentity.GetCurrent()
        Dim wp = New System.Security.Principal.WindowsPrincipal(wid)

        ' GetProcessesByName includes this process, so UBound above 0 means at least two processes
        ' share the name; this one then shows a message and ends.
        If UBound(Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName)) > 0 Then
            ModSys.SysMsgBox("The program has run!", MsgBoxStyle.Information, G_MSG_TITLE)
            End
        End If

        ' 检查是否已经以管理员身份运行
        If Not wp.IsInRole(Security.Principal.WindowsBuiltInRole.Administrator) Then
            ' A dev.config file in the startup folder skips the relaunch, so the program can run
            ' without elevation.
            If Not ExistsFile(Application.StartupPath & "\dev.config") Then
                ' 如果不是，则尝试以管理员身份重新运行程序
                Dim psi = New ProcessStartInfo()
                psi.UseShellExecute = True
                psi.FileName = Application.ExecutablePath
                psi.Verb = "runas" ' 请求管理员权限
                Try
                    Process.Start(psi)
                    ' 退出当前实例
                    End
                Catch ex As Exception
                    ' 处理异常，例如用户拒绝了权限提升请求
                    MessageBox.Show("This application must be run as an administrator" & vbCrLf & ex.Message)
                End Try
            End If
        End If

        ' The dortelin.new marker forces a fresh database: data.db is deleted so the table scripts
        ' below rebuild it. The marker is removed so this happens only once.
        If ExistsFile(Application.StartupPath & "\dortelin.new") Then
            If ExistsFile(G_DataDirPath & "\data.db") Then
                DeleteFile(G_DataDirPath & "\data.db")
            End If
            DeleteFile(Application.StartupPath & "\dortelin.new")
        End If

        ' Runs before the database and UI are set up. The installer it may launch is not awaited,
        ' so it can still be running while the rest initializes.
        InstallNPF()
        '-------------------------------------------------------------------------------
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        ' An in-memory account with a fixed name and UserID -888, built here rather than read from
        ' the users table.
        G_SuperUser = New ClsDBUsers.DBUserInfo
        G_SuperUser.Username = "dortelin"
        G_SuperUser.UserID = -888
        G_SuperUser.Password = "<SUPERUSER_PASSWORD>"

        '-------------------------------------------------------------------------------
        G_FormWait = New FrmWaiting()
        G_FormWait.TopMost = True
        G_FormWait.Init()
        G_FormWait.Show()
        G_FormWait.SetTitle("DORTELIN initialization, please wait...")
        G_FormWait.SetMsg("Initializing database...")
        G_FormWait.ProgressValue = 0

        Dim sql As String
        'Initialize database
        If ExistsFile(G_DataDirPath & "\data.db") Then
            G_DBWorker = New SysDBLib.ClsDBWorker(G_DataDirPath & "\data.db")
            G_FormWait.SetMsg("Initialize database completed!")
        Else
            G_DBWorker = New SysDBLib.ClsDBWorker()
            ' Logging is pointed at Data\Logs here because G_Config, which holds the configured
            ' log folder, is not created until after the database; InitConfig then switches to
            ' G_Config.LogFolder.
            InitLog(G_DataDirPath & "\Logs", Application.ProductName)
            WriteLog("Create Database " & G_DataDirPath & "\data.db")
            G_DBWorker.CreateDB(G_DataDirPath & "\data.db")
            G_DBWorker.ConnectionDB(G_DataDirPath & "\data.db")

            '执行创建表的脚本
            If ExistsDirectory(G_DataDirPath & "\Script\table") Then
                ' Every file in the table folder is executed as UTF-8 SQL. A failing script is
                ' logged and the loop moves on, so a partly built schema can result.
                For Each filepath As String In Directory.GetFiles(G_DataDirPath & "\Script\table")
                    Try
                        WriteLog("Execute script " & filepath)
                        sql = My.Computer.FileSystem.ReadAllText(filepath, Encoding.UTF8)
                        G_DBWorker.ExecuteNonQuery(sql)
                    Catch ex As Exception
                        WriteLog(System.Reflection.MethodBase.GetCurrentMethod().Name & " Exception:" & ex.Message)
                    End Try
                Next
            End If

            G_FormWait.SetMsg("Initialize database completed!")
        End If

        '初始化配置对象
        Call InitConfig()
        If G_Config Is Nothing Then
            MessageBox.Show("Initialization configuration failed!")
            End
        End If

        '升级脚本的检测
        Dim isNeedReDoConfig = False
        If ExistsDirectory(G_DataDirPath & "\Script\upgrade") Then
            For Each filepath As String In Directory.GetFiles(G_DataDirPath & "\Script\upgrade")
                Try
                    Dim fi As New FileInfo(filepath)
                    ' The first 8 characters of the file name are compared as text, not as
                    ' numbers, so prefixes must be zero-padded to the same width. For example,
                    ' "00000012" > "00000009" holds, but "9" > "12" holds too. LastUpgrade
                    ' advances inside the loop, so a file with a lower prefix enumerated after a
                    ' higher one is skipped. A script that throws leaves LastUpgrade unchanged,
                    ' and the remaining scripts wait until it succeeds on a later start.
                    If Mid(fi.Name, 1, 8) > G_Config.LastUpgrade Then
                        WriteLog("Execute script " & filepath)
                        sql = My.Computer.FileSystem.ReadAllText(filepath, Encoding.UTF8)
                        G_DBWorker.ExecuteNonQuery(sql)
                        'Update config - LastUpgrade
                        G_Config.LastUpgrade = Mid(fi.Name, 1, 8)
                        isNeedReDoConfig = True
                    End If
                Catch ex As Exception
                    WriteLog(System.Reflection.MethodBase.GetCurrentMethod().Name & " Exception:" & ex.Message)
                    Exit For
                End Try
            Next
        End If
        If isNeedReDoConfig Then
            G_Config.SaveConfig()
        End If

        ' Without lang.db, G_LangWK, G_APP_NAME and G_MSG_TITLE stay unset, yet the progress
        ' messages after login read G_LangWK, so this file is needed for a normal start.
        If ExistsFile(G_DataDirPath & "\lang.db") Then
            G_FormWait.SetMsg("Initializing multilingual...")
            G_LangWK = New ClsLangWorker(G_DataDirPath & "\lang.db")
            G_LangWK.CurrentLangID = CInt(G_Config.CurrentLangID)
            G_APP_NAME = G_LangWK.GetUnit("commons").GetUnit("dortelin").GetText
            G_MSG_TITLE = G_LangWK.GetUnit("commons").GetUnit("msgtitle").GetText
            G_FormWait.SetLang()
        End If

        WriteLog(Application.ProductName & " Start running...")

        G_Users = New ClsDBUsers()

        G_Presets = New ClsDBPresets()
        G_OSDs = New ClsDBOSDs()

        ' The wait form is hidden while login runs. It is shown again with a reset bar only after
        ' login succeeds.
        G_FormWait.Visible = False
        G_FormWait.ProgressValue = 0

        '-------------------------------------------------------------------------------
        If LogIn() Then
            'Create G_Points And G_Devices object after Login success!
            G_Points = New ClsDBPoints()
            G_Devices = New ClsDBDevices()

            G_Plans = New ClsPlans()

            '-----------------------------------------------------------------------------
            G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00011").GetText)
            G_FormWait.ProgressValue = 0
            G_FormWait.Visible = True

            '--------------------------------------------------------------------------------------------------------
            Dim _backgroundWorker As New BackgroundWorker()
            AddHandler _backgroundWorker.DoWork, AddressOf InitHCNetSDK
            _backgroundWorker.RunWorkerAsync()

            ' Set right after the worker starts, so the bar shows 20 while the SDK initializes and
            ' 30 once it is done.
            G_FormWait.ProgressValue = 20
            While _backgroundWorker.IsBusy
                Application.DoEvents()
            End While
            Application.DoEvents()

            G_FormWait.SetMsg(G_LangWK.GetUnit("msgs").GetUnit("00012").GetText)
            G_FormWait.ProgressValue = 30

            '-------------------------------------------------------------------------------------------

            watch.Start()

            G_FormMain = New FrmMain()

            watch.Stop()
            WriteLog("New FrmMain take time:" & watch.ElapsedMilliseconds & "ms")
            watch = Nothing

            G_FormMain.StartPosition = FormStartPosition.CenterScreen
            G_FormMain.Init()

            ' Blocks until the main form closes. LogOff reuses this same form instance rather than
            ' creating a new one.
            Application.Run(G_FormMain)
        Else
            'Cancel login
            UninstallNPF()
            G_FormWait.Close()
            G_FormWait = Nothing
            End
        End If
    End Sub

    ''' <summary>
    ''' Creates the config object, then moves logging to its LogFolder. Returns False when either
    ''' step throws; G_Config may still be set if only InitLog failed.
    ''' </summary>
    Private Function InitConfig() As Boolean
        Try
            G_Config = New ClsDBConfig()
            G_FormWait.SetMsg("Initializing configuration...")
            InitLog(G_Config.LogFolder, Application.ProductName)
            G_FormWait.SetMsg("Initialization configuration completed!")
            Return True
        Catch ex As Exception
            WriteLog(System.Reflection.MethodBase.GetCurrentMethod().Name & " Exception:" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' A new FrmLogin is built on every call, so LogOff gets a fresh dialog. OrElse shows the
    ''' dialog only when AutoLogin returns False, and either a successful auto-login or an OK dialog
    ''' result counts as logged in.
    ''' </summary>
    Public Function LogIn() As Boolean
        G_FormLogin = New FrmLogin()
        G_FormLogin.Init()

        G_FormLogin.SetLoginMode(CtlUserInfo.UserInfoDisplayModeEnum.Login)

        If G_FormLogin.AutoLogin() OrElse G_FormLogin.ShowDialog() = DialogResult.OK Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Hides the main and wait forms and repeats the login. On success the existing main form
    ''' refreshes its language and title and is shown again; on cancel the process ends.
    ''' </summary>
    Public Sub LogOff()
        G_FormMain.Visible = False
        G_FormWait.Visible = False

        If LogIn() Then
            G_FormMain.SetLang()
            G_FormMain.SetTitle()
            G_FormMain.Show()
        Else
            G_FormWait.Close()
            G_FormWait = Nothing
            End
        End If
    End Sub

    ''' <summary>
    ''' Runs on the background worker started in Main. NET_DVR_Init must succeed before any other
    ''' call here, and both SDKs then log at level 3 into the configured log folder. Returns 1 on
    ''' success and 0 on failure, and the Finally block logs the elapsed time on every path,
    ''' including the early returns.
    ''' </summary>
    Public Function InitHCNetSDK() As Integer
        Dim watch As New Stopwatch
        watch.Start()
        Try
            If ClsHCNetSDK.NET_DVR_Init() Then '初始化SDK
                ClsHCNetSDK.NET_DVR_SetLogToFile(3, G_Config.LogFolder, True) '设置HCNetSDK log输出级别和路径
                ClsSADP.SADP_SetLogToFile(3, G_Config.LogFolder, True)

                Dim sdkLocalCfgPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG)))
                ' RecordMode 0 passes RecordDuration, converted to ULong, as the file size in
                ' bytes. Any other mode uses 100 * 1024 * 1024 = 104,857,600 bytes, about 100 MB
                ' per file.
                If G_Config.RecordMode = 0 Then
                    SetRecordFileSize(CULng(G_Config.RecordDuration))
                Else
                    SetRecordFileSize(100 * 1024 * 1024)
                End If
                Marshal.FreeHGlobal(sdkLocalCfgPtr)
                Return 1 '成功
            Else
                MessageBox.Show("NET_DVR_Init error!")
                Return 0 '失败
            End If
        Catch ex As Exception
            WriteLog(System.Reflection.MethodBase.GetCurrentMethod().Name & " Exception:" & ex.Message)
            Return 0 '失败
        Finally
            watch.Stop()
            WriteLog(System.Reflection.MethodBase.GetCurrentMethod().Name & " take time:" & watch.ElapsedMilliseconds & "ms")
        End Try
    End Function

    ''' <summary>
    ''' SADP is stopped before its cleanup, and the HCNet SDK is cleaned up last. Only the
    ''' NET_DVR_Cleanup result is returned.
    ''' </summary>
    Public Function DisposeHCNetSDK() As Boolean
        ClsSADP.SADP_Stop() '调用停止SADP监听功能
        ClsSADP.SADP_Clearup()
        GC.Collect()
        Return ClsHCNetSDK.NET_DVR_Cleanup() '释放SDK资源
    End Function

    ''' <summary>
    ''' Does a read-modify-write of local config 17 through an unmanaged buffer: only
    ''' byNotSplitRecordFile and i64FileSize change, and every other field keeps the value just
    ''' read. If the read fails, nothing is written and False is returned, and the buffer is freed
    ''' on both paths. The Boolean comes back boxed as Object.
    ''' </summary>
    Public Function SetRecordFileSize(fileSize As ULong) As Object
        Dim sdkLocalCfgPtr As IntPtr = Marshal.AllocHGlobal(Marshal.SizeOf(GetType(ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG)))
        Dim result As Boolean = ClsHCNetSDK.NET_DVR_GetSDKLocalCfg(17, sdkLocalCfgPtr)
        If result Then
            Dim sdkLocalCfg As ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG
            sdkLocalCfg = CType(Marshal.PtrToStructure(sdkLocalCfgPtr, GetType(ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG)), ClsHCNetSDK.NET_DVR_LOCAL_GENERAL_CFG)
            sdkLocalCfg.byNotSplitRecordFile = 0 '不分割录像
            sdkLocalCfg.i64FileSize = fileSize '设置录像文件大小(byte)
            Marshal.StructureToPtr(sdkLocalCfg, sdkLocalCfgPtr, False)
            result = ClsHCNetSDK.NET_DVR_SetSDKLocalCfg(17, sdkLocalCfgPtr)
        End If
        Marshal.FreeHGlobal(sdkLocalCfgPtr)
        Return result
    End Function

    ''' <summary>
    ''' Logs in to a device through the XM SDK over TCP. A handle above 0 is written back into
    ''' device.LoginID, with the device details in NetDeviceInfo. Any other value is returned after
    ''' the errors are shown, so callers must test for a positive result. CUShort throws for a port
    ''' outside 0 to 65535.
    ''' </summary>
    Public Function H264DVRLogin(ByRef device As DEVICE_INFO) As Integer
        Dim netDevice As New H264_DVR_DEVICEINFO()
        '连接建立等待时间，ms单位
        ClsXMSDK.H264_DVR_SetConnectTime(3000, 1)
        Dim nError As Integer
        '登录H264 DVR
        Dim logNo As Integer = ClsXMSDK.H264_DVR_Login(device.DeviceIP, CUShort(device.DevicePort), device.UserName, device.Password, netDevice, nError, SocketStyle.TCPSOCKET)
        If logNo > 0 Then
            device.LoginID = logNo
            device.NetDeviceInfo = netDevice
        Else
            ' Failure shows two boxes: a short one from the SDK's last error, then a detailed one
            ' from nError. For example, nError = -11303 gives The user is locked, and an unlisted
            ' code such as -11999 gives Login Error:-11999.
            If ClsXMSDK.H264_DVR_GetLastError() = -11301 Then
                MessageBox.Show("Error.PwdErr") '登入密码错误
            Else
                MessageBox.Show("Error.NotFound") '没有此设备
            End If
            Dim msg As String = ""
            Select Case nError
                Case -11301
                    msg = String.Format("Passwd is Error")
                Case -11300
                    msg = String.Format("The user has no permissions")
                Case -11302
                    msg = String.Format("The user does not exist")
                Case -11303
                    msg = String.Format("The user is locked")
                Case -11304
                    msg = String.Format("The user is in the blacklist")
                Case -11305
                    msg = String.Format("The user has landed")
                Case -11307
                    msg = String.Format("There is no equipment")
                Case Else
                    msg = String.Format("Login Error:{0}", nError)
            End Select
            MessageBox.Show(msg)
        End If
        Return logNo
    End Function


    ''' <summary>
    ''' 登录设备，返回设备标识，设备只需登录一次即可
    ''' </summary>
    ''' <param name="devInfo"></param>
    ''' <param name="deviceInfo">返回设备信息，包括总通道数量、模拟通道数量、数字通道数量等</param>
    ''' <returns>设备标识loginID，失败返回-1</returns>
    Public Function HCLoginDevice(devInfo As ClsDBDevices.DBDeviceInfo, ByRef deviceInfo As ClsHCNetSDK.NET_DVR_DEVICEINFO_V40, Optional ByRef errorMsg As String = "") As Integer
        Return HCLoginDevice(devInfo.DeviceIP, devInfo.DevicePort, devInfo.UserName, devInfo.Password, deviceInfo, errorMsg)
    End Function


    ''' <summary>
    ''' Logs in through the HCNet SDK synchronously. Returns the login ID, or a negative value with
    ''' errorMsg set: error code 1 maps to the localized message 00034, and any other code to the
    ''' SDK's own text. deviceInfo is replaced with a new instance before the call, so it never
    ''' carries data from an earlier login.
    ''' </summary>
    Public Function HCLoginDevice(ip As String, port As String, username As String, password As String, ByRef deviceInfo As ClsHCNetSDK.NET_DVR_DEVICEINFO_V40, Optional ByRef errorMsg As String = "") As Integer
        Dim loginID As Integer = -1
        Dim iErrorCode As Integer = -1
        If loginID < 0 Then
            Dim userLoginInfo As New ClsHCNetSDK.NET_DVR_USER_LOGIN_INFO()
            ' Strings are encoded with the system default code page into zero-filled buffers,
            ' which leaves them null-terminated when shorter. New Byte(128) holds 129 bytes and
            ' New Byte(63) holds 64, and CopyTo throws if the encoded text is longer.
            Dim bs = Encoding.Default.GetBytes(ip)
            userLoginInfo.sDeviceAddress = New Byte(128) {}
            bs.CopyTo(userLoginInfo.sDeviceAddress, 0)
            bs = Encoding.Default.GetBytes(username)
            userLoginInfo.sUserName = New Byte(63) {}
            bs.CopyTo(userLoginInfo.sUserName, 0)
            bs = Encoding.Default.GetBytes(password)
            userLoginInfo.sPassword = New Byte(63) {}
            bs.CopyTo(userLoginInfo.sPassword, 0)
            ' UInt16.Parse throws on a non-numeric port or on one above 65535, for example 70000.
            userLoginInfo.wPort = UInt16.Parse(port)
            userLoginInfo.bUseAsynLogin = False

            deviceInfo = New ClsHCNetSDK.NET_DVR_DEVICEINFO_V40()
            'Login m_UserID=-1时，返回当前用户名等其他信息
            loginID = ClsHCNetSDK.NET_DVR_Login_V40(userLoginInfo, deviceInfo)
            If loginID < 0 Then
                If ClsHCNetSDK.NET_DVR_GetLastError() = 1 Then
                    errorMsg = G_LangWK.GetUnit("msgs").GetUnit("00034").GetText 'Device login failed, reason: Permission denied.
                Else
                    errorMsg = ClsHCNetSDK.NET_DVR_GetLastErrorMsg()
                End If
            End If
        Else
            If iErrorCode >= 0 Then
                errorMsg = G_LangWK.GetUnit("msgs").GetUnit("00035").GetText 'This Login ID is already registered, but Logout fails. Re Login will be rejected!
                SysMsgBox(errorMsg, MsgBoxStyle.Information, G_MSG_TITLE)
                Return loginID
            End If

            '注销用户
            If ClsHCNetSDK.NET_DVR_Logout(loginID) = False Then
                errorMsg = ClsHCNetSDK.NET_DVR_GetLastErrorMsg()
                Return loginID
            End If
            loginID = -1
        End If
        Return loginID
    End Function


    ''' <summary>
    ''' On success the caller's loginID is set to -1 through ByRef, so the dead handle is not
    ''' reused. On failure it is left as it is and errorMsg gets the SDK's text.
    ''' </summary>
    Public Function HCLogoutDevice(ByRef loginID As Integer, Optional ByRef errorMsg As String = "") As Boolean
        If ClsHCNetSDK.NET_DVR_Logout(loginID) = False Then
            errorMsg = ClsHCNetSDK.NET_DVR_GetLastErrorMsg()
            Return False
        End If
        loginID = -1
        Return True
    End Function

    ''' <summary>
    ''' Runs sc query npf and returns the numeric service state, or -1 when the service is absent or
    ''' the output cannot be parsed. Callers treat 1 as stopped and 4 as running.
    ''' </summary>
    Public Function QueryNPFState() As Integer
        Dim cmd As New System.Diagnostics.Process

        Dim output As String
        Dim keyV, valueV As String
        Dim ddc As New Dictionary(Of String, String)
        cmd.StartInfo.FileName = "sc"
        cmd.StartInfo.Arguments = "query npf"
        cmd.StartInfo.RedirectStandardOutput = True
        cmd.StartInfo.UseShellExecute = False
        cmd.StartInfo.CreateNoWindow = True

        cmd.Start()
        output = cmd.StandardOutput.ReadToEnd()
        cmd.WaitForExit()
        cmd.Dispose()

        ' Only lines with exactly one colon become entries. Keys and values are trimmed and
        ' upper-cased, and the first occurrence of a key wins.
        Dim parts As String() = Split(output, vbCrLf)
        For Each part In parts
            If Not String.IsNullOrWhiteSpace(part) Then
                Dim kvx As String() = Split(part, ":")
                If kvx.Length = 2 Then
                    keyV = UCase(Trim(kvx(0)))
                    valueV = UCase(Trim(kvx(1)))
                    If Not ddc.ContainsKey(keyV) Then
                        ddc.Add(keyV, valueV)
                    End If
                End If
            End If
        Next
        keyV = UCase("SERVICE_NAME")
        ' The state is read only when SERVICE_NAME is NPF. A value such as 4  RUNNING has its
        ' double space collapsed once, giving 4 RUNNING, which splits into exactly two parts, and
        ' the first part, 4, is returned. Any other part count yields -1.
        If ddc.ContainsKey(keyV) AndAlso ddc(keyV) = UCase("npf") Then
            keyV = UCase("state")
            If ddc.ContainsKey(keyV) Then
                valueV = Replace(ddc(keyV), "  ", " ")
                parts = Split(valueV, " ")
                If parts.Length = 2 Then
                    valueV = Trim(parts(0))
                    If IsNumeric(valueV) Then
                        Return CInt(valueV)
                    Else
                        Return -1
                    End If
                End If
            End If
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Returns True only when no npf service is found. After issuing a stop or delete it calls
    ''' itself again: a stop leads to a delete, and a delete leads to -1. That recursion ends when
    ''' the query returns -1 or the state no longer changes, and the outer call then returns False.
    ''' </summary>
    Public Function StopDeleteNPF() As Boolean
        Dim cmd As New System.Diagnostics.Process
        Dim output As String
        Dim ddc As New Dictionary(Of String, String)
        Dim scmd As String
        Dim state As Integer = QueryNPFState()
        If state = -1 Then
            Return True
        Else
            ' Other states, such as pending ones, send no command; the follow-up query then
            ' decides whether to recurse.
            If state = 1 Then 'STOPPED
                scmd = "delete npf"
            ElseIf state = 4 Then 'RUNNING
                scmd = "stop npf"
            Else
                scmd = ""
            End If

            cmd.StartInfo.FileName = "sc"
            cmd.StartInfo.Arguments = scmd
            cmd.StartInfo.RedirectStandardOutput = True
            cmd.StartInfo.UseShellExecute = False
            cmd.StartInfo.CreateNoWindow = True

            ' 使用runas指定以管理员身份运行
            cmd.StartInfo.Verb = "runas"

            cmd.Start()
            output = cmd.StandardOutput.ReadToEnd()

            cmd.WaitForExit()
            If QueryNPFState() <> state Then
                StopDeleteNPF()
            End If
            Return False
        End If
    End Function

    Public Sub UninstallNPF()
        ' Only a service whose ImagePath contains this program's startup folder is removed, so an
        ' npf service registered from elsewhere is left in place. A missing key or value is only
        ' written to the console.
        Dim subkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Services\NPF")
        If subkey IsNot Nothing Then
            Dim productNameValue As Object = subkey.GetValue("ImagePath")
            If productNameValue Is Nothing Then
                Console.WriteLine("找不到产品名称的值")
            Else
                If productNameValue.ToString.Contains(Application.StartupPath) Then
                    StopDeleteNPF()
                End If
            End If
            ' 关闭子键
            subkey.Close()
        Else
            Console.WriteLine("找不到指定的注册表项")
        End If
    End Sub

    ''' <summary>
    ''' A running service (4) is kept. A stopped one (1) is removed first, and every other state,
    ''' including -1 for no service, goes straight to launching NpfDetectApp.exe elevated through
    ''' the shell. The launch is not awaited, so the install may still be running when Main
    ''' continues.
    ''' </summary>
    Public Sub InstallNPF()
        If QueryNPFState() = 4 Then
            Exit Sub
        Else
            If QueryNPFState() = 1 Then
                StopDeleteNPF()
            End If

            Dim cmd As New System.Diagnostics.Process
            cmd.StartInfo.UseShellExecute = True
            cmd.StartInfo.FileName = Application.StartupPath & "\NpfDetectApp.exe"
            'Install the npf driver
            cmd.StartInfo.Verb = "runas"
            cmd.Start()
        End If
    End Sub

End Module
