' Lets the user place, edit and switch on-screen-display text boxes over the monitor, then applies
' them to the camera through ONVIF. Each box's Tag holds an OSDStructure whose position is
' normalised to -1..1 on both axes, with x growing rightward and y growing upward. One formula
' converts between that and pixels in VisibleChanged, Resize and the OK handler. The OK handler
' writes the on-screen layout back into the Tags and starts a BackgroundWorker; its DoWork
' creates, updates or deletes each OSD on the device and keeps unchecked ones in G_OSDs, and its
' completion reloads the OSD info and raises MonitorOSDReLoaded.
Imports SysAppCtl
Imports SysAppCtl.CtlCalendar
Imports System.Drawing.Imaging
Imports System.ComponentModel
Imports SysUtility

Imports SysLang

Imports SysONVIF
Imports Emgu.CV
Imports Emgu.CV.Util
Imports Emgu.CV.CvEnum
Imports Emgu.CV.Features2D
Imports Emgu.CV.Cvb
Imports Emgu.CV.UI
Imports System.Drawing.Text
Imports System.Runtime.ExceptionServices
Imports System.Web
Imports SysONVIF.MediaConf

Partial Public Class CtlMonitor
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Holds one set of callback arguments (a handle, a data type code, a byte buffer with its size
    ''' and a user pointer) together with a DateTime.
    ''' </summary>
    Private Structure RealDataCallBackStructure

        Friend dt As DateTime
        Friend lRealHandle As Integer
        Friend dwDataType As UInt32
        Friend pBuffer As Byte()
        Friend dwBufSize As UInt32
        Friend pUser As IntPtr


    End Structure

    ''' <summary>
    ''' When a box becomes visible and already has an OSDStructure in its Tag, it is moved to that
    ''' structure's pixel position: Left = (1 + x) / 2 * Width - CaptionLWidth and Top = (1 - y) / 2
    ''' * Height. On a 640x480 control, x = 0 and y = 0.5 give Left = 320 - CaptionLWidth and Top =
    ''' 120.
    ''' </summary>
    Private Sub CChkOSD_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim cChkOSD As CtlCheckBox = TryCast(sender, CtlCheckBox)

        If cChkOSD.Visible Then

            If cChkOSD.Tag IsNot Nothing Then

                Dim osdInfo As ClsOSD.OSDStructure = cChkOSD.Tag

                ' The date and time boxes share one structure. When its text type is Time, the
                ' stored point belongs to the time box and the date box goes to its left;
                ' otherwise the date box takes the point and the time box sits to its right.
                If cChkOSD Is m_CChkOSDDate Then
                    If UCase(osdInfo.TextString.Type) = UCase("Time") Then
                        m_CChkOSDTime.Left = CInt((1 + osdInfo.Position.Pos.x) / 2 * Me.Width) - m_CChkOSDDate.CaptionLWidth
                        m_CChkOSDTime.Top = CInt((1 - osdInfo.Position.Pos.y) / 2 * Me.Height)

                        m_CChkOSDDate.Left = m_CChkOSDTime.Left - m_CChkOSDDate.Width
                        m_CChkOSDDate.Top = m_CChkOSDTime.Top
                    Else
                        m_CChkOSDDate.Left = CInt((1 + osdInfo.Position.Pos.x) / 2 * Me.Width) - m_CChkOSDDate.CaptionLWidth
                        m_CChkOSDDate.Top = CInt((1 - osdInfo.Position.Pos.y) / 2 * Me.Height)

                        m_CChkOSDTime.Left = m_CChkOSDDate.Left + m_CChkOSDDate.Width
                        m_CChkOSDTime.Top = m_CChkOSDDate.Top
                    End If
                Else
                    ' The time box is skipped here because it is positioned together with the date
                    ' box.
                    If cChkOSD IsNot m_CChkOSDTime Then
                        cChkOSD.Left = CInt((1 + osdInfo.Position.Pos.x) / 2 * Me.Width) - cChkOSD.CaptionLWidth
                        cChkOSD.Top = CInt((1 - osdInfo.Position.Pos.y) / 2 * Me.Height)
                    End If
                End If


            End If

        End If

    End Sub

    ''' <summary>
    ''' Ends editing by hiding the boxes and disabling the menu item and panel. It then copies each
    ''' box's current position and text into its Tag and starts the worker that applies them to the
    ''' device.
    ''' </summary>
    Private Sub BtnOSDInfoOK_Click(sender As Object, e As EventArgs) Handles BtnOSDInfoOK.Click
        Dim osdNum As Integer = 0
        Dim osd As ClsOSD.OSDStructure

        SetOSDControl(False)
        TsmiOSDInfo.Enabled = False
        PlOSDInfo.Enabled = False

        If m_CChkOSD IsNot Nothing Then
            For Each cChkOSD As CtlCheckBox In m_CChkOSD
                ' A box without a Tag was added during editing, so it gets a new text OSD with a
                ' free token and a default font size and colour.
                If cChkOSD.Tag Is Nothing Then
                    osd = New ClsOSD.OSDStructure
                    ' osdNum starts at 000 and skips any token already held by a box, by G_OSDs
                    ' or by the camera, so a new box never takes an existing token.
                    osd.Token = "DORTELINOsd_" & CStr(osdNum).PadLeft(3, "0")
                    Do While OSDTokenInUse(osd.Token)
                        osdNum += 1
                        osd.Token = "DORTELINOsd_" & CStr(osdNum).PadLeft(3, "0")
                    Loop
                    osd.Type = "Text"
                    osd.Position.Type = "Custom"
                    osd.TextString.Type = "Plain"
                    osd.TextString.FontSize = 32
                    osd.TextString.FontColor.X = 16
                    osd.TextString.FontColor.Y = 128
                    osd.TextString.FontColor.Z = 128

                    ' Stepping past the token just taken makes the next new box start its search
                    ' one number higher.
                    osdNum += 1
                Else
                    osd = cChkOSD.Tag
                End If

                ' This inverts the placement formula: x = (Left + CaptionLWidth) / Width * 2 - 1
                ' and y = 1 - Top / Height * 2. For example, Left + CaptionLWidth = 480 on a
                ' 640-wide control gives x = 0.5.
                osd.Position.Pos.x = CDbl((cChkOSD.Left + cChkOSD.CaptionLWidth)) / CDbl(Me.Width) * 2 - 1
                osd.Position.Pos.y = 1 - CDbl(cChkOSD.Top) / CDbl(Me.Height) * 2

                ' A box dragged past an edge yields a value outside -1..1, so both coordinates are
                ' clamped.
                If osd.Position.Pos.x > 1 Then
                    osd.Position.Pos.x = 1
                ElseIf osd.Position.Pos.x < -1 Then
                    osd.Position.Pos.x = -1
                End If
                If osd.Position.Pos.y > 1 Then
                    osd.Position.Pos.y = 1
                ElseIf osd.Position.Pos.y < -1 Then
                    osd.Position.Pos.y = -1
                End If

                osd.TextString.PlainText = cChkOSD.Text

                cChkOSD.Tag = osd
            Next
        End If

        If m_CChkOSDDate IsNot Nothing Then

            ' One OSD with a fixed token carries both date and time, so it is built once and then
            ' shared by both boxes.
            If m_CChkOSDDate.Tag Is Nothing Then
                osd = New ClsOSD.OSDStructure
                osd.Token = "DORTELINOsd_DateAndTime"
                osd.Type = "Text"
                osd.Position.Type = "Custom"
                osd.TextString.FontSize = 32
                osd.TextString.FontColor.X = 16
                osd.TextString.FontColor.Y = 128
                osd.TextString.FontColor.Z = 128
            Else
                osd = m_CChkOSDDate.Tag
            End If

            osd.Position.Pos.x = CDbl((m_CChkOSDDate.Left + m_CChkOSDDate.CaptionLWidth)) / CDbl(Me.Width) * 2 - 1
            osd.Position.Pos.y = 1 - CDbl(m_CChkOSDDate.Top) / CDbl(Me.Height) * 2
            ' Both boxes checked gives DateAndTime, and one checked gives Date or Time. With only
            ' Time checked, the position is taken from the time box, matching how VisibleChanged
            ' and Resize place the pair. With neither checked, the type keeps its old value and
            ' DoWork removes the OSD from the device.
            If m_CChkOSDDate.Checked AndAlso m_CChkOSDTime.Checked Then
                osd.TextString.Type = "DateAndTime"
            ElseIf m_CChkOSDDate.Checked Then
                osd.TextString.Type = "Date"
            ElseIf m_CChkOSDTime.Checked Then
                osd.TextString.Type = "Time"
                osd.Position.Pos.x = CDbl((m_CChkOSDTime.Left + m_CChkOSDTime.CaptionLWidth)) / CDbl(Me.Width) * 2 - 1
                osd.Position.Pos.y = 1 - CDbl(m_CChkOSDTime.Top) / CDbl(Me.Height) * 2
            End If

            If osd.Position.Pos.x > 1 Then
                osd.Position.Pos.x = 1
            ElseIf osd.Position.Pos.x < -1 Then
                osd.Position.Pos.x = -1
            End If
            If osd.Position.Pos.y > 1 Then
                osd.Position.Pos.y = 1
            ElseIf osd.Position.Pos.y < -1 Then
                osd.Position.Pos.y = -1
            End If

            ' The text of each box is stored as the corresponding format string.
            osd.TextString.DateFormat = m_CChkOSDDate.Text
            osd.TextString.TimeFormat = m_CChkOSDTime.Text

            ' Both Tags receive this structure, so either box yields the same token, position and
            ' formats.
            m_CChkOSDDate.Tag = osd
            m_CChkOSDTime.Tag = osd

        End If

        ' The worker is created on first use. If an earlier run is still busy, the UI thread pumps
        ' messages until it ends, because RunWorkerAsync throws while the worker is busy.
        If m_SetOSDBW Is Nothing Then
            m_SetOSDBW = New BackgroundWorker
        Else
            Do While (m_SetOSDBW.IsBusy)
                Application.DoEvents()
            Loop
        End If
        m_SetOSDBW.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' A token counts as taken if any tagged box, the G_OSDs store for this device, or the device's
    ''' current OSD list already uses it.
    ''' </summary>
    Private Function OSDTokenInUse(ByVal token As String) As Boolean
        For Each cChkOSD As CtlCheckBox In m_CChkOSD
            If cChkOSD.Tag IsNot Nothing AndAlso DirectCast(cChkOSD.Tag, ClsOSD.OSDStructure).Token = token Then Return True
        Next
        If G_OSDs.ContainsOSD(Device.DeviceID, token) Then Return True
        Return Device.ONVIF.MediaConf.OSD.OSDs.ContainsKey(token)
    End Function

    ''' <summary>
    ''' Cancel only hides the editing controls and leaves every Tag as it was.
    ''' </summary>
    Private Sub BtnOSDInfoCancel_Click(sender As Object, e As EventArgs) Handles BtnOSDInfoCancel.Click
        SetOSDControl(False)
    End Sub


    ''' <summary>
    ''' Shows or hides every OSD box and the OK/Cancel panel together. Entering edit mode removes
    ''' the button panel and the context menu and brings the OK/Cancel panel to the front; leaving
    ''' restores the context menu. The editing events are raised only when m_PlayHandle is zero or
    ''' more.
    ''' </summary>
    Private Sub SetOSDControl(ByVal isVisible As Boolean)


        If m_CChkOSD IsNot Nothing Then
            For Each cChkOSD As CtlCheckBox In m_CChkOSD
                cChkOSD.Visible = isVisible
            Next
        End If
        m_CChkOSDDate.Visible = isVisible
        m_CChkOSDTime.Visible = isVisible

        PlOSDInfoButton.Visible = isVisible

        If isVisible Then
            PlButton.Visible = False
            Me.ContextMenuStrip = Nothing
            PlOSDInfoButton.BringToFront()

            If (m_PlayHandle >= 0) Then RaiseEvent MonitorOSDEditing(MonitorIndex, m_DevInfo)
        Else
            Me.ContextMenuStrip = CmsMonitor
            If (m_PlayHandle >= 0) Then RaiseEvent MonitorOSDEditingCompleted(MonitorIndex, m_DevInfo)

        End If


    End Sub


    ''' <summary>
    ''' Runs on the worker thread. Each tagged box is first removed from G_OSDs. A checked box is
    ''' then updated on the device if its token is already there, or created if not. An unchecked
    ''' box is stored in G_OSDs and deleted from the device, so it is kept locally while absent from
    ''' the camera.
    ''' </summary>
    Private Sub m_SetOSDBW_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles m_SetOSDBW.DoWork
        Dim bModified As Boolean = False
        Dim osd As ClsOSD.OSDStructure

        If m_CChkOSD IsNot Nothing Then

            For Each cChkOSD As CtlCheckBox In m_CChkOSD

                If cChkOSD.Tag IsNot Nothing Then
                    osd = cChkOSD.Tag

                    If G_OSDs.ContainsOSD(Device.DeviceID, osd.Token) Then
                        G_OSDs.Remove(Device.DeviceID, osd)
                    End If
                    If cChkOSD.Checked Then
                        If Device.ONVIF.MediaConf.OSD.OSDs.ContainsKey(osd.Token) Then
                            Device.ONVIF.MediaConf.OSD.SetOSD(osd)
                        Else
                            Device.ONVIF.MediaConf.OSD.CreateOSD(osd)
                        End If
                    Else
                        G_OSDs.Add(Device.DeviceID, osd)
                        If Device.ONVIF.MediaConf.OSD.OSDs.ContainsKey(osd.Token) Then
                            Device.ONVIF.MediaConf.OSD.DeleteOSD(osd)
                        End If
                    End If
                    bModified = True

                End If
            Next

        End If

        ' The shared date/time OSD follows the same rule and stays on the device while either of
        ' its two boxes is checked.
        If (m_CChkOSDDate IsNot Nothing) AndAlso (m_CChkOSDDate.Tag IsNot Nothing) Then
            osd = m_CChkOSDDate.Tag
            If G_OSDs.ContainsOSD(Device.DeviceID, osd.Token) Then
                G_OSDs.Remove(Device.DeviceID, osd)
            End If
            If m_CChkOSDDate.Checked OrElse m_CChkOSDTime.Checked Then
                If Device.ONVIF.MediaConf.OSD.OSDs.ContainsKey(osd.Token) Then
                    Device.ONVIF.MediaConf.OSD.SetOSD(osd)
                Else
                    Device.ONVIF.MediaConf.OSD.CreateOSD(osd)
                End If
            Else
                G_OSDs.Add(Device.DeviceID, osd)
                If Device.ONVIF.MediaConf.OSD.OSDs.ContainsKey(osd.Token) Then
                    Device.ONVIF.MediaConf.OSD.DeleteOSD(osd)
                End If
            End If
            bModified = True
        End If


        ' G_OSDs are saved and the device's OSD list is requested again only when at least one OSD
        ' was processed.
        If bModified Then
            G_OSDs.SaveOSDs()
            Device.ONVIF.MediaConf.OSD.GetOSDs()
        End If
    End Sub

    ''' <summary>
    ''' Runs back on the UI thread after DoWork. An exception from DoWork arrives in e.Error and is
    ''' shown as a prompt message, and the OSD info is reloaded whether or not the work failed.
    ''' </summary>
    Private Sub m_SetOSDBW_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_SetOSDBW.RunWorkerCompleted

        If e.Error IsNot Nothing Then
            RaiseEvent MonitorPromptMsgEvent(e.Error.Message)
        End If
        LoadOSDInfo()
        RaiseEvent MonitorOSDReLoaded(MonitorIndex, m_DevInfo)
    End Sub

    ''' <summary>
    ''' Keeps each visible OSD box at its stored normalised position when the control changes size.
    ''' It uses the same formula and the same date/time pairing as CChkOSD_VisibleChanged.
    ''' </summary>
    Private Sub CtlMonitor_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Dim osd As ClsOSD.OSDStructure

        If m_CChkOSD IsNot Nothing Then

            For Each cChkOSD As CtlCheckBox In m_CChkOSD

                If cChkOSD.Visible AndAlso (cChkOSD.Tag IsNot Nothing) Then
                    osd = cChkOSD.Tag
                    cChkOSD.Left = CInt((1 + osd.Position.Pos.x) / 2 * Me.Width) - cChkOSD.CaptionLWidth
                    cChkOSD.Top = CInt((1 - osd.Position.Pos.y) / 2 * Me.Height)
                End If
            Next
        End If

        If (m_CChkOSDDate IsNot Nothing) AndAlso m_CChkOSDDate.Visible AndAlso (m_CChkOSDDate.Tag IsNot Nothing) Then

            osd = m_CChkOSDDate.Tag
            If UCase(osd.TextString.Type) = UCase("Time") Then
                m_CChkOSDTime.Left = CInt((1 + osd.Position.Pos.x) / 2 * Me.Width) - m_CChkOSDDate.CaptionLWidth
                m_CChkOSDTime.Top = CInt((1 - osd.Position.Pos.y) / 2 * Me.Height)

                m_CChkOSDDate.Left = m_CChkOSDTime.Left - m_CChkOSDDate.Width
                m_CChkOSDDate.Top = m_CChkOSDTime.Top
            Else
                m_CChkOSDDate.Left = CInt((1 + osd.Position.Pos.x) / 2 * Me.Width) - m_CChkOSDDate.CaptionLWidth
                m_CChkOSDDate.Top = CInt((1 - osd.Position.Pos.y) / 2 * Me.Height)

                m_CChkOSDTime.Left = m_CChkOSDDate.Left + m_CChkOSDDate.Width
                m_CChkOSDTime.Top = m_CChkOSDDate.Top
            End If

        End If

        ' Pushes the OK/Cancel panel back inside the control after a shrink. Left and top are
        ' checked first, so if the panel is larger than the control, the right and bottom checks
        ' win and it can end at a negative position.
        If PlOSDInfoButton.Left < 0 Then PlOSDInfoButton.Left = 0
        If PlOSDInfoButton.Top < 0 Then PlOSDInfoButton.Top = 0
        If PlOSDInfoButton.Left + PlOSDInfoButton.Width > Me.Width Then PlOSDInfoButton.Left = Me.Width - PlOSDInfoButton.Width
        If PlOSDInfoButton.Top + PlOSDInfoButton.Height > Me.Height Then PlOSDInfoButton.Top = Me.Height - PlOSDInfoButton.Height

    End Sub

    ''' <summary>
    ''' Rejects the characters Windows forbids in file names. The typed character is replaced by
    ''' Chr(0) instead of being inserted, and a localised message from the language tree is raised.
    ''' </summary>
    Private Sub CTxtRecSaveAs_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles CTxtRecSaveAs.KeyPress

        If e.KeyChar = "\" OrElse
            e.KeyChar = "/" OrElse
            e.KeyChar = ":" OrElse
            e.KeyChar = "*" OrElse
            e.KeyChar = "?" OrElse
            e.KeyChar = "<" OrElse
            e.KeyChar = ">" OrElse
            e.KeyChar = "|" Then

            e.KeyChar = Chr(0)
            RaiseEvent MonitorPromptMsgEvent(G_LangWK.GetUnit("controls").GetUnit("ctlmonitor").GetUnit("msgs").GetUnit("006").GetText())
        End If

    End Sub


    ''' <summary>
    ''' Most of the delegates below take the monitor index and its device record, so a handler can
    ''' tell which monitor raised the event.
    ''' </summary>
    Public Delegate Sub AllMonitorsCloseEventHandler()

    Private Delegate Sub DrawOSDTextDelegate()

    Public Delegate Sub MonitorClosedEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Delegate Sub MonitorConnectedEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Delegate Sub MonitorDelayedEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Delegate Sub MonitorOSDEditingCompletedEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Delegate Sub MonitorOSDEditingEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Delegate Sub MonitorOSDReLoadedEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)

    Public Delegate Sub MonitorPictureCapturedEventEventHandler(ByVal picPath As String, ByVal msg As String)

    Public Delegate Sub MonitorPromptMsgEventEventHandler(ByVal msg As String)

    Public Delegate Sub MonitorRecSaveAsSettingUpCompletedEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Delegate Sub MonitorRecSaveAsSettingUpEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)

    Public Delegate Sub MonitorRecordSavedEventEventHandler(ByVal recFolder As String, ByVal msg As String)

    Public Delegate Sub MonitorStartRecordingEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)
    Public Delegate Sub MonitorStopRecordingEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo)

    ''' <summary>
    ''' Reports the outcome of a preset action on one preset index, with a success flag and an error
    ''' text.
    ''' </summary>
    Public Delegate Sub PTZPresetEventEventHandler(ByVal index As Integer, ByVal devInfo As ClsDBDevices.DBDeviceInfo, ByVal presetIndex As Integer, ByVal presetAction As CtlPTZ.PresetActionEnum, ByVal success As Boolean, ByVal errorMsg As String)

    Public Delegate Sub SetFullScreenEventEventHandler(ByVal index As Integer, ByVal isFullScreen As Boolean)
End Class
