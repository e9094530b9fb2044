' Shows the custom input and message dialogs modally. Each dialog is localized through G_LangWK
' and disposed via Using once its result is read.
Option Explicit On

Imports SysAppCtl
Imports SysAppCtl.Com_Panel_MessageBox
Imports SysLang
Imports SysUtility.ClsLog
Imports SysUtility.modUtility
Imports SysAppCtl.ModAppCtl

Module ModSys

    ''' <summary>
    ''' Returns the typed text only on OK. Cancel or close returns an empty string, the same as an
    ''' empty entry confirmed with OK.
    ''' </summary>
    Public Function SysInputBox(prompt As String, Optional title As String = "", Optional defaultResponse As String = "", Optional xPos As Integer = -1, Optional yPos As Integer = -1, Optional inputFormat As TextFormatEnum = TextFormatEnum.Normal) As String
        Using frm As New FrmInputBox()
        frm.Init(prompt, title, defaultResponse, xPos, yPos)
        frm.InputFormat = inputFormat
        frm.SetLang(G_LangWK)
        frm.ShowDialog()
        If frm.DialogResult = DialogResult.OK Then
            Return frm.InputText
        Else
            Return ""
        End If
        End Using
    End Function

    ''' <summary>
    ''' Returns the form's MsgBoxResult whichever button closed it. Buttons defaults to style value
    ''' 0.
    ''' </summary>
    Public Function SysMsgBox(prompt As String, Optional Buttons As FrmMsgBox.SysMsgBoxStyle = 0, Optional title As String = "") As FrmMsgBox.SysMsgBoxResult
        Using frm As New FrmMsgBox()
        frm.Init(prompt, Buttons, title)
        frm.SetLang(G_LangWK)
        frm.ShowDialog()
        Return frm.MsgBoxResult
        End Using
    End Function

End Module
