Public Class CtlAbout
    Public Event ButtonConfirmEvent()
    ''' <summary>
    ''' Holds the last font the hover handlers created; it starts as Nothing, so these handlers
    ''' never dispose the label's first font.
    ''' </summary>
    Private FontUserManualPrev As Font
    Private Sub BtnConfirm_Click(sender As Object, e As EventArgs) Handles BtnConfirm.Click
        RaiseEvent ButtonConfirmEvent()
    End Sub

    Private Sub LblUserManual_MouseEnter(sender As Object, e As EventArgs) Handles LblUserManual.MouseEnter
        ' Only the style changes; the name and size are copied from the label's current font.
        Dim FontUserManual As Font = New Font(LblUserManual.Font.Name, LblUserManual.Font.Size, FontStyle.Bold)
        LblUserManual.Font = FontUserManual
        ' The old font is disposed only after the label has the new one, so the label never holds
        ' a disposed font.
        If FontUserManualPrev IsNot Nothing Then FontUserManualPrev.Dispose()
        FontUserManualPrev = FontUserManual
        LblUserManual.ForeColor = Color.Blue
    End Sub

    Private Sub LblUserManual_MouseLeave(sender As Object, e As EventArgs) Handles LblUserManual.MouseLeave
        ' This resets to Black, not to any color the label had before MouseEnter.
        Dim FontUserManual As Font = New Font(LblUserManual.Font.Name, LblUserManual.Font.Size, FontStyle.Regular)
        LblUserManual.Font = FontUserManual
        If FontUserManualPrev IsNot Nothing Then FontUserManualPrev.Dispose()
        FontUserManualPrev = FontUserManual
        LblUserManual.ForeColor = Color.Black
    End Sub

    ''' <summary>
    ''' Call again after a language change; the labels are AutoSize, so translated text resizes
    ''' them.
    ''' </summary>
    Public Sub SetLang()
        LblVersion.Text = "2.3.1.1"
        ' Each text is looked up along the path controls, then CtlAbout, then the label's own
        ' name.
        LblProductNameText.Text = G_LangWK.GetUnit("controls").GetUnit("CtlAbout").GetUnit("LblProductNameText").GetText
        LblVersionText.Text = G_LangWK.GetUnit("controls").GetUnit("CtlAbout").GetUnit("LblVersionText").GetText
        LblPhoneText.Text = G_LangWK.GetUnit("controls").GetUnit("CtlAbout").GetUnit("LblPhoneText").GetText
        LblEMailText.Text = G_LangWK.GetUnit("controls").GetUnit("CtlAbout").GetUnit("LblEMailText").GetText
        LblHomePageText.Text = G_LangWK.GetUnit("controls").GetUnit("CtlAbout").GetUnit("LblHomePageText").GetText
        LblUserManual.Text = G_LangWK.GetUnit("controls").GetUnit("CtlAbout").GetUnit("LblUserManual").GetText
        If G_LangWK.CurrentLangID = 0 Then
            ' The end year is read from the clock on each call, so it follows the current year.
            LblCopyright.Text = "2002-" + Format(Now, "yyyy") + " @ Example Company All rights reserved"
            LblHomePage.Text = "www.company.example"
        ElseIf G_LangWK.CurrentLangID = 1 Then
            LblCopyright.Text = "2002-" + Format(Now, "yyyy") + " @ 示例公司 版权所有"
            LblHomePage.Text = "www.company-cn.example"
        Else
            LblCopyright.Text = "2002-" + Format(Now, "yyyy") + " @ 示例公司 版权所有"
            LblHomePage.Text = "www.company.example"
        End If
    End Sub
End Class
