Imports System.Reflection
Imports SysAppCtl
Imports Xunit

''' <summary>
''' The program's own controls and dialogs (006_SysAppCtl), driven as the screens drive them.
''' Needs a display: run under xvfb-run.
''' </summary>
Public Class SysAppCtlTests

    ' As ModSys.SysMsgBox does it; the user's press is made once the box is on screen.
    Private Shared Function MsgBoxAnswer(style As FrmMsgBox.SysMsgBoxStyle, press As Func(Of Form, IButtonControl)) As FrmMsgBox.SysMsgBoxResult
        Dim frm As New FrmMsgBox()
        frm.Init("Delete plan 'Night'?", style, "Test")
        frm.SetLang(Nothing)
        ' The press is attached to Shown because ShowDialog blocks until the box closes, so it
        ' must run inside the modal loop. With no press, the box has to close by itself or by the
        ' guard.
        If press IsNot Nothing Then AddHandler frm.Shown, Sub() press(frm).PerformClick()
        ' A box that never closes ends the test instead of hanging it.
        Dim guard As New Timer With {.Interval = 10000}
        ' Tick runs on the UI thread during ShowDialog's loop. Stopping first makes it fire only
        ' once, and Close then ends ShowDialog with whatever result the box holds.
        AddHandler guard.Tick, Sub()
                                   guard.Stop()
                                   frm.Close()
                               End Sub
        guard.Start()
        frm.ShowDialog()
        guard.Dispose()
        ' The result is read after the dialog has closed, so it reflects the button pressed, or
        ' the box's own result when the guard closed it.
        Return frm.MsgBoxResult
    End Function

    <Fact>
    Public Sub MsgBoxGivesBackTheButtonPressed()
        Dim yes = MsgBoxAnswer(FrmMsgBox.SysMsgBoxStyle.vbYesNo, Function(f) f.AcceptButton)
        ' This passes VB's own MsgBoxStyle.YesNo rather than SysMsgBoxStyle, so both enums must
        ' produce the same Yes/No buttons with No as the cancel button.
        Dim no = MsgBoxAnswer(MsgBoxStyle.YesNo, Function(f) f.CancelButton)
        Assert.Equal(FrmMsgBox.SysMsgBoxResult.vbYes, yes)
        Assert.Equal(FrmMsgBox.SysMsgBoxResult.No, no)
        ' Callers compare with VB's own MsgBoxResult.
        Assert.True(yes = MsgBoxResult.Yes AndAlso no = MsgBoxResult.No)
        ' The style flags are combined with Or. On an OK-only box, the accept button must give OK.
        Assert.Equal(FrmMsgBox.SysMsgBoxResult.OK, MsgBoxAnswer(FrmMsgBox.SysMsgBoxStyle.vbInformation Or FrmMsgBox.SysMsgBoxStyle.vbOKOnly, Function(f) f.AcceptButton))
    End Sub

    <Fact>
    Public Sub AutoCloseNoticeClosesByItself()
        Dim sw = Stopwatch.StartNew()
        Dim answer = MsgBoxAnswer(FrmMsgBox.SysMsgBoxStyle.SysMsgBoxIsAutoClose, Nothing)
        ' Nothing is pressed, so only auto-close can end the box. The 8000 ms upper bound sits
        ' below the guard's 10000 ms, so a box closed by the guard fails here instead of passing.
        Assert.InRange(sw.ElapsedMilliseconds, 500, 8000)
        Assert.Equal(FrmMsgBox.SysMsgBoxResult.OK, answer)
    End Sub

    <Fact>
    Public Sub InputBoxGivesBackTypedTextOnOK()
        Dim frm As New FrmInputBox()
        frm.Init("Interval (s):", "Test", 0, -1, -1)
        frm.InputFormat = ModAppCtl.TextFormatEnum.Numeric
        frm.SetLang(Nothing)
        ' The typing and the OK press happen once the box is on screen. The form must hold exactly
        ' one CtlTextBox among its direct controls.
        AddHandler frm.Shown, Sub()
                                  frm.Controls.OfType(Of CtlTextBox)().Single().Text = "15"
                                  frm.AcceptButton.PerformClick()
                              End Sub
        frm.ShowDialog()
        ' Clicking the accept button must set DialogResult to OK, and InputText must return the
        ' typed text unchanged.
        Assert.Equal(DialogResult.OK, frm.DialogResult)
        Assert.Equal("15", frm.InputText)
    End Sub

    <Fact>
    Public Sub DigitsOnlyTextBoxRefusesLetters()
        Dim box As New CtlTextBox With {.TextFormat = ModAppCtl.TextFormatEnum.PositiveIntegerTextFormat}
        Dim inner = box.Controls.OfType(Of TextBox)().Single()
        ' OnKeyPress is protected on Control, so reflection is used to raise KeyPress on the inner
        ' TextBox exactly as a keystroke would. That lets CtlTextBox's filtering run.
        Dim onKeyPress = GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic)
        Dim typed = Function(c As Char) As Char
                        Dim e As New KeyPressEventArgs(c)
                        onKeyPress.Invoke(inner, {e})
                        Return e.KeyChar
                    End Function
        ' A refused key comes back as ChrW(0), while an accepted digit is returned as typed.
        Assert.Equal(ChrW(0), typed("a"c))
        Assert.Equal("7"c, typed("7"c))
        ' Setting Text directly skips key handling. The format still has to drop the letter,
        ' though only the absence of "a" is checked.
        box.Text = "12a"
        Assert.DoesNotContain("a", box.Text)
    End Sub

    ' A shown grid with one editable column of the given kind and one row holding value.
    Private Shared Function NewGrid(frm As Form, mode As DataGridViewTextBoxColumnEx.InputModeEnum, value As Object) As CtlDataGridViewEx
        Dim grid As New CtlDataGridViewEx With {.Dock = DockStyle.Fill, .AllowDisplayInput = True}
        frm.Controls.Add(grid)
        grid.AddColumn("PlanName", "Plan").SetColumnProperty(mode, ModAppCtl.TextFormatEnum.AllText, HorizontalAlignment.Left, True, True)
        grid.Columns(0).Width = 150
        grid.AddNewRow().Cells(0).Value = value
        frm.Show()
        ' DoEvents lets the shown form process its pending messages, so the grid is laid out
        ' before DisplayInput opens an editor over a cell.
        Application.DoEvents()
        Return grid
    End Function

    <Fact>
    Public Sub GridTextEditRaisesCellInputCompletedWithNewValue()
        Using frm As New Form()
            Dim grid = NewGrid(frm, DataGridViewTextBoxColumnEx.InputModeEnum.MinWidth, "Plan 1")
            Dim got As New List(Of Object)
            ' The handler appends the cell value, then cancelled, then changed, which fixes the
            ' order of the expected array.
            AddHandler grid.CellInputCompleted, Sub(cell, cancelled, changed) got.AddRange({cell.Value, cancelled, changed})
            grid.DisplayInput(0, 0)
            grid.Controls.OfType(Of CtlTextBox)().Single().Text = "Plan 2"
            ' The ✓ button commits the edit. Changing "Plan 1" to "Plan 2" must report not
            ' cancelled and changed.
            grid.Controls.OfType(Of Button)().Single(Function(b) b.Text = "✓").PerformClick()
            Assert.Equal(New Object() {"Plan 2", False, True}, got)
        End Using
    End Sub

    <Fact>
    Public Sub GridDateEditorWritesOnlyWhatTheUserPicks()
        Using frm As New Form()
            Dim grid = NewGrid(frm, DataGridViewTextBoxColumnEx.InputModeEnum.Date, Nothing)
            grid.DisplayInput(0, 0)
            ' Opening the editor (at today's date) leaves the empty cell alone.
            Assert.Null(grid.Rows(0).Cells(0).Value)
            ' The grid may hold several CtlDateTimeBox controls, so the visible one is the open
            ' editor.
            grid.Controls.OfType(Of CtlDateTimeBox)().Single(Function(d) d.Visible).Value = #3/5/2024#
            ' Picking 5 March 2024 must write the string "2024/03/05" into the cell, not a Date.
            Assert.Equal("2024/03/05", grid.Rows(0).Cells(0).Value)
        End Using
    End Sub

    ''' <summary>
    ''' After earlier edits were committed (InputOK, as leaving the grid does), the focus passing from
    ''' the grid to a list still leaves the list open, so the pick reaches CellInputCompleted.
    ''' </summary>
    <Fact>
    Public Sub GridListPickAfterEarlierEditsReachesCellInputCompleted()
        Using frm As New Form()
            Dim grid = NewGrid(frm, DataGridViewTextBoxColumnEx.InputModeEnum.Combox, Nothing)
            Dim types As New DataTable()
            types.Columns.Add("text")
            types.Columns.Add("value")
            types.Rows.Add("Daily", "0")
            types.Rows.Add("Weekly", "1")
            DirectCast(grid.Columns(0), DataGridViewTextBoxColumnEx).DataTable = types
            Dim picked As New List(Of Object)
            AddHandler grid.CellInputCompleted, Sub(cell, cancelled, changed) picked.Add(cell.Tag)
            ' InputOK is called twice with no editor open, standing in for earlier committed edits
            ' before the list is opened.
            grid.InputOK()
            grid.InputOK()
            grid.DisplayInput(0, 0)
            Raise(grid, "OnLostFocus", EventArgs.Empty)
            ' Selecting value "1" (Weekly) must put the value column, not the text "Weekly", into
            ' the cell's Tag.
            grid.Controls.OfType(Of CtlComboBox)().Single().SelectedValue = "1"
            Assert.Equal(New Object() {"1"}, picked)
        End Using
    End Sub

    <Fact>
    Public Sub BoxesWithTooltipAreCreatedOffAForm()
        Dim box As New CtlTextBox With {.Tooltip = "Device name"}
        ' The boxes are created with no parent form. An empty tooltip must read back as empty.
        Dim masked As New CtlMaskedTextBox With {.Tooltip = ""}
        Assert.Equal("Device name", box.Tooltip)
        Assert.Equal("", masked.Tooltip)
    End Sub
End Class
