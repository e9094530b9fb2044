Imports System.IO
Imports System.Drawing.Imaging

''' <summary>
''' FrmMain's client settings page. It shows the settings ClsDBConfig holds and saves them through
''' G_Config on OK, and it edits the custom presets through CtlCustomPresets in config mode.
''' </summary>
Public Class CtlConfig

    ''' <summary>
    ''' Raised after the settings and presets are saved.
    ''' </summary>
    Public Event OKButtonClicked()

    ''' <summary>
    ''' True while the preset boxes are filled from the selected preset, so their change events do
    ''' not write the same values back.
    ''' </summary>
    Private m_PresetLoading As Boolean

    Public Sub Init()
        ' Values are the ones ClsDBConfig stores; SetLang gives the texts that depend on the
        ' language.
        CCboPictureFormat.Items.Clear()
        CCboPictureFormat.AddItem("JPG", "JPG")
        CCboPictureFormat.AddItem("BMP", "BMP")
        CCboPictureQuality.Items.Clear()
        CCboPictureQuality.AddItem("0", "0")
        CCboPictureQuality.AddItem("1", "1")
        CCboPictureQuality.AddItem("2", "2")
        CCboRecordFormat.Items.Clear()
        CCboRecordFormat.AddItem("MP4", "MP4")
        CCboRecordFormat.AddItem("AVI", "AVI")
        CCboRecordMode.Items.Clear()
        CCboRecordMode.AddItem("0", "0")
        CCboRecordMode.AddItem("1", "1")

        LoadConfig()

        ' Config mode must be set before the preset buttons are built.
        CtlCustomPresets1.DisplayMode = CtlCustomPresets.DisplayModeEnum.ConfigMode
        CtlCustomPresets1.Init()
        m_PresetLoading = True
        CCboPresetImage.Items.Clear()
        For Each key In CtlCustomPresets1.PresetImages.Keys
            CCboPresetImage.AddItem(CStr(key), CStr(key))
        Next
        m_PresetLoading = False
        LoadSelectedPreset(Nothing)
    End Sub

    Public Sub SetLang()
        GrpClient.Text = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("GrpClient").GetText
        CTxtLogFolder.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtLogFolder").GetText
        CTxtPictureFolder.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtPictureFolder").GetText
        CTxtRecordFolder.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtRecordFolder").GetText
        CTxtRecordSaveAs.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtRecordSaveAs").GetText
        CCboPictureFormat.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CCboPictureFormat").GetText
        CCboPictureQuality.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CCboPictureQuality").GetText
        For i As Integer = 0 To 2
            CCboPictureQuality.UpdateItemText(CStr(i), G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CCboPictureQuality").GetUnit(CStr(i)).GetText)
        Next
        CCboRecordFormat.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CCboRecordFormat").GetText
        CCboRecordMode.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CCboRecordMode").GetText
        For i As Integer = 0 To 1
            CCboRecordMode.UpdateItemText(CStr(i), G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CCboRecordMode").GetUnit(CStr(i)).GetText)
        Next
        SetRecordDurationCaption()
        ChkRecordOverwrite.Text = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("ChkRecordOverwrite").GetText
        GrpPresets.Text = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("GrpPresets").GetText
        BtnPresetAdd.Text = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("BtnPresetAdd").GetText
        BtnPresetRemove.Text = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("BtnPresetRemove").GetText
        CTxtPresetValue.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtPresetValue").GetText
        CTxtPresetTooltip.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtPresetTooltip").GetText
        CCboPresetImage.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CCboPresetImage").GetText
        BtnOK.Text = G_LangWK.GetUnit("commons").GetUnit("confirm").GetText
        CtlCustomPresets1.SetLang()
    End Sub

    ''' <summary>
    ''' Shows the settings as G_Config gives them: a folder that no longer exists reads as its
    ''' default, and the record duration as its getter bounds it for the mode.
    ''' </summary>
    Private Sub LoadConfig()
        CTxtLogFolder.Text = G_Config.LogFolder
        CTxtPictureFolder.Text = G_Config.PictureFolder
        CTxtRecordFolder.Text = G_Config.RecordFolder
        CTxtRecordSaveAs.Text = G_Config.RecordSaveAs
        CCboPictureFormat.SelectedValue = G_Config.PictureFormat
        CCboPictureQuality.SelectedValue = CStr(G_Config.PictureQuality)
        CCboRecordFormat.SelectedValue = G_Config.RecordFormat
        CCboRecordMode.SelectedValue = CStr(G_Config.RecordMode)
        ' Mode 0 cuts recordings by size, kept in bytes and shown in MB; mode 1 by time in seconds.
        If G_Config.RecordMode = 0 Then
            CTxtRecordDuration.Text = CStr(G_Config.RecordDuration \ (1024 * 1024))
        Else
            CTxtRecordDuration.Text = CStr(G_Config.RecordDuration)
        End If
        ChkRecordOverwrite.Checked = (G_Config.RecordOverwrite = 1)
    End Sub

    Private Sub SaveConfig()
        ' A typed folder that does not exist yet is created, since the config getters replace a
        ' missing folder by the default one.
        For Each folder In New SysAppCtl.CtlTextBox() {CTxtLogFolder, CTxtPictureFolder, CTxtRecordFolder, CTxtRecordSaveAs}
            If folder.Text.Trim <> "" AndAlso Not Directory.Exists(folder.Text.Trim) Then
                Directory.CreateDirectory(folder.Text.Trim)
            End If
        Next
        G_Config.LogFolder = CTxtLogFolder.Text.Trim
        G_Config.PictureFolder = CTxtPictureFolder.Text.Trim
        G_Config.RecordFolder = CTxtRecordFolder.Text.Trim
        G_Config.RecordSaveAs = CTxtRecordSaveAs.Text.Trim
        G_Config.PictureFormat = CCboPictureFormat.SelectedValue
        G_Config.PictureQuality = CInt(Val(CCboPictureQuality.SelectedValue))
        G_Config.RecordFormat = CCboRecordFormat.SelectedValue
        G_Config.RecordMode = CInt(Val(CCboRecordMode.SelectedValue))
        If G_Config.RecordMode = 0 Then
            G_Config.RecordDuration = CLng(Val(CTxtRecordDuration.Text)) * 1024 * 1024
        Else
            G_Config.RecordDuration = CLng(Val(CTxtRecordDuration.Text))
        End If
        G_Config.RecordOverwrite = IIf(ChkRecordOverwrite.Checked, 1, 0)
        G_Config.SaveConfig()

        ' The SDK cuts recordings at the size it was given at start-up; give it the new one as
        ' InitHCNetSDK does.
        If G_Config.RecordMode = 0 Then
            SetRecordFileSize(CULng(G_Config.RecordDuration))
        Else
            SetRecordFileSize(100 * 1024 * 1024)
        End If
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        SaveConfig()
        CtlCustomPresets1.SavePresets()
        LoadConfig()
        RaiseEvent OKButtonClicked()
    End Sub

    Private Sub CTxtFolder_CaptionRClick(sender As Object, e As EventArgs) Handles CTxtLogFolder.CaptionRClick, CTxtPictureFolder.CaptionRClick, CTxtRecordFolder.CaptionRClick, CTxtRecordSaveAs.CaptionRClick
        Dim txt As SysAppCtl.CtlTextBox = CType(sender, SysAppCtl.CtlTextBox)
        Dim dlg As New FolderBrowserDialog()
        dlg.Description = txt.CaptionL
        dlg.SelectedPath = txt.Text
        If dlg.ShowDialog(Me) = DialogResult.OK Then
            txt.Text = dlg.SelectedPath
        End If
    End Sub

    Private Sub CCboRecordMode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CCboRecordMode.SelectedIndexChanged
        SetRecordDurationCaption()
    End Sub

    ''' <summary>
    ''' The duration box reads MB in mode 0 and seconds in mode 1.
    ''' </summary>
    Private Sub SetRecordDurationCaption()
        If G_LangWK Is Nothing Then Exit Sub
        Dim unit As String = IIf(CCboRecordMode.SelectedValue = "1", "time", "size")
        CTxtRecordDuration.CaptionL = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtRecordDuration").GetUnit(unit).GetText
        CTxtRecordDuration.CaptionR = G_LangWK.GetUnit("controls").GetUnit("ctlconfig").GetUnit("CTxtRecordDuration").GetUnit(unit & "unit").GetText
    End Sub

#Region "Custom presets"
    Private Sub BtnPresetAdd_Click(sender As Object, e As EventArgs) Handles BtnPresetAdd.Click
        ' The new preset is selected, which fills the boxes through PresetSelectedEvent.
        CtlCustomPresets1.AddPreset()
    End Sub

    Private Sub BtnPresetRemove_Click(sender As Object, e As EventArgs) Handles BtnPresetRemove.Click
        If CtlCustomPresets1.SelectedIndex >= 0 Then
            CtlCustomPresets1.RemovePreset()
            LoadSelectedPreset(Nothing)
        End If
    End Sub

    Private Sub CtlCustomPresets1_PresetSelectedEvent(preset As ClsDBPresets.DBPresetInfo, checked As Boolean) Handles CtlCustomPresets1.PresetSelectedEvent
        LoadSelectedPreset(IIf(checked, preset, Nothing))
    End Sub

    ''' <summary>
    ''' Fills the preset boxes from the selected preset; Nothing empties them and disables editing.
    ''' </summary>
    Private Sub LoadSelectedPreset(preset As ClsDBPresets.DBPresetInfo)
        m_PresetLoading = True
        If preset Is Nothing Then
            CTxtPresetValue.Text = ""
            CTxtPresetTooltip.Text = ""
            CCboPresetImage.SelectedIndex = -1
            PicPresetImage.Image = Nothing
        Else
            CTxtPresetValue.Text = CStr(preset.PresetValue)
            CTxtPresetTooltip.Text = preset.PresetTooltip
            If CtlCustomPresets1.PresetImages.ContainsKey(preset.PresetImage) Then
                CCboPresetImage.SelectedValue = CStr(preset.PresetImage)
                PicPresetImage.Image = CtlCustomPresets1.PresetImages(preset.PresetImage)
            Else
                CCboPresetImage.SelectedIndex = -1
                PicPresetImage.Image = Nothing
            End If
        End If
        BtnPresetRemove.Enabled = (preset IsNot Nothing)
        CTxtPresetValue.Enabled = (preset IsNot Nothing)
        CTxtPresetTooltip.Enabled = (preset IsNot Nothing)
        CCboPresetImage.Enabled = (preset IsNot Nothing)
        m_PresetLoading = False
    End Sub

    Private Sub CTxtPresetValue_TextChanged(sender As Object, e As EventArgs) Handles CTxtPresetValue.TextChanged
        If m_PresetLoading OrElse CtlCustomPresets1.SelectedIndex < 0 Then Exit Sub
        CtlCustomPresets1.SelectedPresetValue = CInt(Val(CTxtPresetValue.Text))
    End Sub

    Private Sub CTxtPresetTooltip_TextChanged(sender As Object, e As EventArgs) Handles CTxtPresetTooltip.TextChanged
        If m_PresetLoading OrElse CtlCustomPresets1.SelectedIndex < 0 Then Exit Sub
        CtlCustomPresets1.SelectedPresetToolTip = CTxtPresetTooltip.Text
    End Sub

    ''' <summary>
    ''' The images are CtlCustomPresets' own set; the one chosen is written to data\icons as
    ''' preset_&lt;n&gt;.png when missing there, which is where the preset buttons load it from.
    ''' </summary>
    Private Sub CCboPresetImage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CCboPresetImage.SelectedIndexChanged
        If m_PresetLoading OrElse CtlCustomPresets1.SelectedIndex < 0 OrElse CCboPresetImage.SelectedValue = "" Then Exit Sub
        Dim key As Integer = CInt(CCboPresetImage.SelectedValue)
        Dim iconDir As String = Application.StartupPath & "\data\icons"
        Dim fileName As String = "preset_" & key & ".png"
        If Not File.Exists(iconDir & "\" & fileName) Then
            Directory.CreateDirectory(iconDir)
            Using fs As New FileStream(iconDir & "\" & fileName, FileMode.Create)
                CtlCustomPresets1.PresetImages(key).Save(fs, ImageFormat.Png)
            End Using
        End If
        CtlCustomPresets1.SelectedPresetImage = fileName
        PicPresetImage.Image = CtlCustomPresets1.PresetImages(key)
    End Sub
#End Region

End Class
