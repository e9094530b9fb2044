Imports System.ComponentModel
Public Class CtlImageColor
    ''' <summary>
    ''' GetVideoEffect assigns a new worker to this field on every read. Because it is WithEvents,
    ''' reassigning it moves the DoWork and RunWorkerCompleted handlers to the new worker, so only
    ''' the latest read updates the sliders.
    ''' </summary>
    Private WithEvents m_VideoEffectBW As BackgroundWorker

    Private m_PlayHandle As Integer

    ''' <summary>
    ''' The host sets the device before the view's handle, so a new handle reads the view's colour.
    ''' </summary>
    Public Property PlayHandle As Integer
        Get
            Return m_PlayHandle
        End Get
        Set(value As Integer)
            ' Setting the same handle again is ignored, so the device is not re-read.
            If value = m_PlayHandle Then Exit Property
            m_PlayHandle = value
            GetVideoEffect()
        End Set
    End Property

    Private Sub m_VideoEffectBW_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles m_VideoEffectBW.DoWork

        Dim Brightness As Integer = 0
        Dim Contrast As Integer = 0
        Dim Saturation As Integer = 0
        Dim Tone As Integer = 0
        ' The slot order is Brightness, Contrast, Saturation, Tone. RunWorkerCompleted unpacks the
        ' array by these same indexes.
        Dim ImageColor(3) As Integer


        ' If the call fails no result is set, so the sliders keep their current values.
        If Not ClsHCNetSDK.NET_DVR_ClientGetVideoEffect(PlayHandle, Brightness, Contrast, Saturation, Tone) Then
            Return
        End If

        ImageColor(0) = Brightness
        ImageColor(1) = Contrast
        ImageColor(2) = Saturation
        ImageColor(3) = Tone

        ' The result is set only after a successful read. A failed read leaves e.Result as
        ' Nothing.
        e.Result = ImageColor
    End Sub

    Private Sub m_VideoEffectBW_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_VideoEffectBW.RunWorkerCompleted
        ' When no result was set, the cast gives Nothing and the handler returns before touching
        ' the sliders.
        Dim ImageColor() As Integer = CType(e.Result, Integer())
        If ImageColor Is Nothing Then
            Return
        End If

        Dim Brightness As Integer = ImageColor(0)
        Dim Contrast As Integer = ImageColor(1)
        Dim Saturation As Integer = ImageColor(2)
        Dim Tone As Integer = ImageColor(3)

        '若不暂时解除事件绑定，则在SetTrackBarValue赋值(激活事件)的时候会再次调用显示事件进行保存
        RemoveHandler TbBrightness.Scroll, AddressOf TbBrightness_Scroll
        RemoveHandler TbContrast.Scroll, AddressOf TbBrightness_Scroll
        RemoveHandler TbSaturation.Scroll, AddressOf TbBrightness_Scroll
        RemoveHandler TbTone.Scroll, AddressOf TbBrightness_Scroll

        ' Each device value is clamped into its slider's range before it is shown.
        Call SetTrackBarValue(TbBrightness, Brightness)
        Call SetTrackBarValue(TbContrast, Contrast)
        Call SetTrackBarValue(TbSaturation, Saturation)
        Call SetTrackBarValue(TbTone, Tone)

        AddHandler TbBrightness.Scroll, AddressOf TbBrightness_Scroll
        AddHandler TbContrast.Scroll, AddressOf TbBrightness_Scroll
        AddHandler TbSaturation.Scroll, AddressOf TbBrightness_Scroll
        AddHandler TbTone.Scroll, AddressOf TbBrightness_Scroll

    End Sub

    Public Sub GetVideoEffect()
        ' A negative handle means nothing is read, and the sliders keep their values.
        If PlayHandle >= 0 Then
            m_VideoEffectBW = New BackgroundWorker
            m_VideoEffectBW.RunWorkerAsync()
        End If
    End Sub


    Private Sub SetTrackBarValue(tb As TrackBar, value As Integer)
        ' The value is clamped to the slider's range. For example, with a range of 0 to 10, 12
        ' becomes 10 and -3 becomes 0.
        If value < tb.Minimum Then
            value = tb.Minimum
        ElseIf value > tb.Maximum Then
            value = tb.Maximum
        End If
        tb.Value = value
    End Sub

    Private Sub TbBrightness_Scroll(sender As Object, e As EventArgs) Handles _
        TbBrightness.Scroll, TbContrast.Scroll, TbSaturation.Scroll, TbTone.Scroll


        ' A scroll on any one slider sends all four current slider values together.
        If PlayHandle >= 0 Then
            Dim Brightness As Integer = TbBrightness.Value
            Dim Contrast As Integer = TbContrast.Value
            Dim Saturation As Integer = TbSaturation.Value
            Dim Tone As Integer = TbTone.Value

            ClsHCNetSDK.NET_DVR_ClientSetVideoEffect(PlayHandle, Brightness, Contrast, Saturation, Tone)
        End If

    End Sub

    Private Sub CtlImageColor_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' This centres the panel. The "/" division gives a Double, which is rounded on assignment:
        ' a width of 301 and a panel of 200 give 50.5, which becomes 50.
        PlImageColor.Left = (Me.Width - PlImageColor.Width) / 2
    End Sub

    Public Sub SetLang()
        ' Each label's text is looked up under controls, then CtlImageColor, then the label's own
        ' name.
        LblBrightness.Text = G_LangWK.GetUnit("controls").GetUnit("CtlImageColor").GetUnit("LblBrightness").GetText()
        LblContrast.Text = G_LangWK.GetUnit("controls").GetUnit("CtlImageColor").GetUnit("LblContrast").GetText()
        LblSaturation.Text = G_LangWK.GetUnit("controls").GetUnit("CtlImageColor").GetUnit("LblSaturation").GetText()
        LblTone.Text = G_LangWK.GetUnit("controls").GetUnit("CtlImageColor").GetUnit("LblTone").GetText()
    End Sub

End Class
