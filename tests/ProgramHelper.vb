Imports System.IO
Imports DORTELIN
Imports Xunit

''' <summary>
''' Starts the program through its own Sub Main on a fresh data folder and works its windows as a
''' user would: each step runs on the UI thread from a timer, again on every tick until it returns
''' True. Steps that open a modal window post their click (Click), so that the next steps run
''' inside that window's loop. Needs a display (xvfb-run) and the stand-ins of stubs/.
''' </summary>
Public Module ProgramHelper
    Private ReadOnly m_Bin As String = AppContext.BaseDirectory

    ''' <summary>
    ''' The repository's folder, found upward from the test output.
    ''' </summary>
    Public Function RepoDir() As String
        Dim dir = New DirectoryInfo(m_Bin)
        While Not Directory.Exists(Path.Combine(dir.FullName, "stubs"))
            dir = dir.Parent
        End While
        Return dir.FullName
    End Function

    ''' <summary>
    ''' A fresh copy of the Data folder that ships with the program (table scripts, lang.db), set as
    ''' the folder where Main looks; data.db does not exist yet, as on a first start.
    ''' </summary>
    Public Function NewDataDir() As String
        Dim src = Path.Combine(RepoDir(), "002_DORTELIN", "src", "bin", "Debug", "Data")
        Dim dir = Path.Combine(Path.GetTempPath(), "dortelin-tests", Guid.NewGuid().ToString("N"), "Data")
        For Each f In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
            Dim rel = f.Substring(src.Length + 1)
            ' What a run of the program left there (its database, logs, pictures, recordings) is not copied.
            If rel = "data.db" OrElse {"Logs", "Pictures", "Records"}.Contains(rel.Split(Path.DirectorySeparatorChar)(0)) Then Continue For
            Dim target = Path.Combine(dir, rel)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        G_DataDirPath = dir
        Return dir
    End Function

    ''' <summary>
    ''' Runs Main until its main window closes (or the login is cancelled), working through the steps;
    ''' fails when a step waits longer than the timeout.
    ''' </summary>
    Public Sub RunMain(timeoutSeconds As Integer, ParamArray steps() As Func(Of Boolean))
        Dim scDir = Path.Combine(RepoDir(), "stubs", "sc", "bin", "Debug")
        If Not Environment.GetEnvironmentVariable("PATH").StartsWith(scDir) Then
            Environment.SetEnvironmentVariable("PATH", scDir & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        End If
        ' The npf driver is installed and running in this run's own service state (the sc stand-in
        ' reads SC_STATE_FILE), so Main keeps it and starts no installer, on every machine alike.
        Dim scState = Path.Combine(Path.GetDirectoryName(G_DataDirPath), "services.state")
        File.WriteAllText(scState, "npf" & vbTab & "4" & vbLf)
        Environment.SetEnvironmentVariable("SC_STATE_FILE", scState)
        Dim i = 0
        Dim busy = False
        Dim failure As String = Nothing
        Dim started = Date.Now
        Dim tmr As New Timer With {.Interval = 150}
        AddHandler tmr.Tick,
            Sub()
                ' Under Mono the loop's quit can be taken by a nested loop (the closing questions,
                ' the wait window's DoEvents), so Main's loop may outlive its last window: it is
                ' ended again once no window has been shown for a few seconds after the last step.
                If i >= steps.Length AndAlso Application.OpenForms.Cast(Of Form).Any(Function(f) f.Visible) Then started = Date.Now
                If i >= steps.Length AndAlso (Date.Now - started).TotalSeconds > 3 Then Application.ExitThread()
                If busy OrElse i >= steps.Length Then Return
                busy = True
                Try
                    If steps(i)() Then
                        i += 1
                        started = Date.Now
                    ElseIf (Date.Now - started).TotalSeconds > timeoutSeconds Then
                        failure = "step " & i & " timed out"
                    End If
                Catch ex As Exception
                    failure = "step " & i & ": " & ex.ToString()
                Finally
                    If failure IsNot Nothing AndAlso i < steps.Length Then
                        ' Ends Main: its windows go without their closing questions.
                        Console.WriteLine("    " & failure)
                        i = steps.Length
                        For Each f In Application.OpenForms.Cast(Of Form).Reverse().ToList()
                            f.Dispose()
                        Next
                        Application.ExitThread()
                    End If
                    busy = False
                End Try
            End Sub
        tmr.Start()
        ' Main's start-up worker reports back through the thread's context, which a previous run's
        ' message loop has taken down.
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Try
            ModMain.Main()
        Finally
            tmr.Dispose()
            ' The wait window and its clock outlive Main in this process; the next run makes its own.
            If G_FormWait IsNot Nothing Then G_FormWait.Dispose()
            ' The main window checks its storage plans over and over until the process ends; this
            ' process goes on, so its worker is let go before the next run.
            If G_FormMain IsNot Nothing Then
                GetType(FrmMain).GetProperty("m_StoPlanBW", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(G_FormMain, Nothing)
            End If
        End Try
        Assert.True(failure Is Nothing, failure)
        Assert.True(i = steps.Length, "Main ended before step " & i)
    End Sub

    ''' <summary>
    ''' Joins groups of steps into one list for RunMain.
    ''' </summary>
    Public Function Steps(ParamArray parts()() As Func(Of Boolean)) As Func(Of Boolean)()
        Return parts.SelectMany(Function(p) p).ToArray()
    End Function

    ''' <summary>
    ''' Raises an event as a user's mouse or keyboard does, through the control's own protected
    ''' On... method (OnNodeMouseClick, OnCellDoubleClick, OnScroll, ...).
    ''' </summary>
    Public Sub Raise(ctl As Control, method As String, e As EventArgs)
        ctl.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ctl, {e})
    End Sub

    ''' <summary>
    ''' The topmost open window of that type, Nothing when none is shown.
    ''' </summary>
    Public Function Top(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault(Function(f) f.Visible)
    End Function

    Public Function Find(Of T As Control)(parent As Control, name As String) As T
        Return CType(parent.Controls.Find(name, True).First(), T)
    End Function

    ''' <summary>
    ''' Clicks the named control once the window's loop runs again, so that a modal window it opens
    ''' does not block the steps.
    ''' </summary>
    Public Function Click(form As Form, name As String) As Boolean
        Return Click(form.Controls.Find(name, True).First())
    End Function

    Public Function Click(ctl As Control) As Boolean
        Dim onClick = GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ctl.BeginInvoke(Sub() onClick.Invoke(ctl, {EventArgs.Empty}))
        Return True
    End Function

    ''' <summary>
    ''' Answers the program's message box (SysMsgBox) with its first (OK/Yes) or second (No) button,
    ''' once one is shown, and hands its prompt to the check.
    ''' </summary>
    Public Function Answer(yes As Boolean, Optional check As Action(Of String) = Nothing) As Func(Of Boolean)
        Return Function()
                   Dim box = Top(Of SysAppCtl.FrmMsgBox)()
                   If box Is Nothing Then Return False
                   If check IsNot Nothing Then check(Find(Of Label)(box, "LblPrompt").Text)
                   Return Click(box, If(yes, "BtnOK", "BtnCancel"))
               End Function
    End Function

    ''' <summary>
    ''' Closes a plain message box (VB's MsgBox) once one is shown, handing its text to the check;
    ''' with a button text (e.g. "Yes") it presses that button instead.
    ''' </summary>
    Public Function CloseMessage(Optional check As Action(Of String) = Nothing, Optional button As String = Nothing) As Func(Of Boolean)
        Return Function()
                   Dim box = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible)
                   If box Is Nothing Then Return False
                   If check IsNot Nothing Then
                       check(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(box)))
                   End If
                   If button Is Nothing Then
                       box.BeginInvoke(Sub() box.Close())
                   Else
                       Dim btn = box.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = button)
                       box.BeginInvoke(Sub() btn.PerformClick())
                   End If
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' Types a user and password into the login window and confirms.
    ''' </summary>
    Public Function LogInAs(user As String, password As String) As Func(Of Boolean)
        Return Function()
                   Dim login = Top(Of FrmLogin)()
                   If login Is Nothing Then Return False
                   Find(Of SysAppCtl.CtlTextBox)(login, "CTxtUsername").Text = user
                   Find(Of SysAppCtl.CtlTextBox)(login, "CTxtPassword").Text = password
                   Return Click(login, "BtnConfirm")
               End Function
    End Function

    ''' <summary>
    ''' The pan, tilt and zoom of a logged-in device as its ISAPI PTZ status gives them.
    ''' </summary>
    Public Function DevicePosition(loginID As Integer) As String
        Dim out As String = "", status As String = ""
        ClsSTDXMLConfig.LoginID = loginID
        Assert.True(ClsSTDXMLConfig.STDXMLConfig("GET /ISAPI/PTZCtrl/channels/1/status", "", out, status))
        Return XDocument.Parse(out).Root.Elements().First().ToString()
    End Function

    ''' <summary>
    ''' Runs the action once the main window is shown.
    ''' </summary>
    Public Function OnMain(action As Action(Of FrmMain)) As Func(Of Boolean)
        Return Function()
                   Dim main = Top(Of FrmMain)()
                   If main Is Nothing Then Return False
                   action(main)
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' Closes the main window and confirms the sign-out, which ends Main.
    ''' </summary>
    Public Function CloseMain() As Func(Of Boolean)()
        Return {OnMain(Sub(m) m.BeginInvoke(Sub() m.Close())), Answer(True)}
    End Function
End Module
