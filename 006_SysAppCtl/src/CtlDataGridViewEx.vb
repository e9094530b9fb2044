' Turns a read-only, full-row-select grid into a cell editor by laying one hidden child control
' (text box, combo box, date box, time box or check box) over a clicked cell of a column whose
' type name is DataGridViewTextBoxColumnEx. The display text goes into the cell's Value and the
' underlying value into its Tag. A click or a navigation key leads to DisplayInput, which captures
' the cell's original Value and Tag, positions and focuses one editor. ProcessCmdKey sends
' navigation keys to the shared KeyDown handler, which moves the editor or commits. InputOK and
' InputCancel end the edit and raise CellInputCompleted, after which the grid's LostFocus handler
' is reattached. Option Compare Text makes every string comparison here case-insensitive,
' including the change checks in InputOK.
Option Compare Text
Imports System.Data
Imports SysUtility.clsUtility
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class CtlDataGridViewEx
    Inherits DataGridView
    ''' <summary>
    ''' Raised when an edit ends. cancelled is True only from InputCancel; changed is False when the
    ''' editor's value matched the cell's.
    ''' </summary>
    Public Shadows Event CellInputCompleted(ByVal cell As DataGridViewCell, ByVal cancelled As Boolean, ByVal changed As Boolean)
    Private WithEvents InputTextBox As CtlTextBox
    Private WithEvents InputComboBox As CtlComboBox
    Private WithEvents InputDateTimeBox As CtlDateTimeBox
    Private WithEvents InputTimeBox As CtlDateTimeBox
    Private WithEvents InputCheckBox As CheckBox
    Private WithEvents OKButton As Button
    Private WithEvents CancalButton As Button
    ''' <summary>
    ''' Delays the commit after an editor loses focus by 100 ms. This gives the OK or cancel button
    ''' time to take focus and stop it first.
    ''' </summary>
    Private WithEvents m_Timer As Timer
    ''' <summary>
    ''' Set by DisplayInput for every shown editor. RowsAdded uses it to follow the cell when rows
    ''' shift.
    ''' </summary>
    Private m_InputCell As DataGridViewCell
    ''' <summary>
    ''' Pre-edit Value and Tag of the cell being edited. InputCancel restores them, and InputOK
    ''' compares the date editor against the Tag copy.
    ''' </summary>
    Private m_InputCellOrigValue As Object
    Private m_InputCellOrigTag As Object
    Public Property AllowUserToEditRows As Boolean
    ''' <summary>
    ''' Master switch checked first in DisplayInput. Each column also has its own AllowDisplayInput.
    ''' </summary>
    Public Property AllowDisplayInput As Boolean
    ''' <summary>
    ''' When True, Enter or Tab moves the editor to the next editable column or row instead of
    ''' committing through InputOK.
    ''' </summary>
    Public Property AllowContinueInput As Boolean
    Dim m_AllowEdit As Boolean
    ''' <summary>
    ''' Needs the editor controls to exist, which the constructor ensures. It pushes read-only state
    ''' to every editor. RemoveRow tests InputTextBox.IsReadOnly, so setting this False also stops
    ''' row removal.
    ''' </summary>
    Public Property AllowEdit As Boolean
        Set(value As Boolean)
            m_AllowEdit = value
            InputTextBox.IsReadOnly = Not value
            InputComboBox.IsReadOnly = Not value
            InputDateTimeBox.IsReadOnly = Not value
            InputTimeBox.IsReadOnly = Not value
            InputCheckBox.Enabled = value
        End Set
        Get
            Return m_AllowEdit
        End Get
    End Property

    ''' <summary>
    ''' Defaults give a grid the user cannot edit directly. The overlay editors are created hidden
    ''' and added as child controls, so their coordinates are relative to the grid and match
    ''' GetCellDisplayRectangle.
    ''' </summary>
    Public Sub New()
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.AllowUserToResizeRows = False
        Me.AllowUserToAddRows = False
        Me.AllowUserToDeleteRows = False
        Me.AllowUserToEditRows = False
        Me.AllowDisplayInput = False
        Me.AllowContinueInput = False
        ' The grid's own edit mode never starts. All changes arrive through the overlay editors
        ' writing Value and Tag.
        Me.ReadOnly = True
        Me.RowHeadersVisible = False
        Me.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
        Me.DefaultCellStyle.WrapMode = DataGridViewTriState.False
        InputTextBox = New CtlTextBox
        InputTextBox.CaptionLWidth = 0
        InputTextBox.Visible = False
        Me.Controls.Add(InputTextBox)
        InputComboBox = New CtlComboBox
        InputComboBox.DropDownStyle = ComboBoxStyle.DropDownList
        InputComboBox.CaptionLWidth = 0
        InputComboBox.Visible = False
        Me.Controls.Add(InputComboBox)
        InputDateTimeBox = New CtlDateTimeBox
        InputDateTimeBox.CaptionLWidth = 0
        InputDateTimeBox.Visible = False
        Me.Controls.Add(InputDateTimeBox)
        InputTimeBox = New CtlDateTimeBox
        InputTimeBox.TimeFormat = DateTimePickerFormat.Time
        InputTimeBox.TimeShowUpDown = True
        InputTimeBox.Visible = False
        InputCheckBox = New CheckBox()
        InputCheckBox.AutoSize = True
        InputCheckBox.Text = ""
        InputCheckBox.Visible = False
        Me.Controls.Add(InputCheckBox)

        Me.Controls.Add(InputTimeBox)
        OKButton = New Button
        OKButton.Text = "✓"
        ' The two 20-pixel buttons are subtracted from the text or date editor's width in the
        ' VisibleChanged handlers, which removes 40 pixels in total.
        OKButton.Width = 20
        OKButton.Visible = False
        Me.Controls.Add(OKButton)
        CancalButton = New Button
        CancalButton.Text = "✗"
        CancalButton.Width = 20
        CancalButton.Visible = False
        Me.Controls.Add(CancalButton)
        m_Timer = New Timer()
        m_Timer.Interval = 100
        ' These three handlers have no Handles clause, so they are wired here and stay attached
        ' for the control's life.
        AddHandler InputTextBox.VisibleChanged, AddressOf InputTextBox_VisibleChanged
        AddHandler InputDateTimeBox.VisibleChanged, AddressOf InputDateTimeBox_VisibleChanged
        AddHandler OKButton.VisibleChanged, AddressOf OKButton_VisibleChanged
    End Sub
    ''' <summary>
    ''' Handled is set so the default painting is skipped. Only the background, including selection
    ''' highlight because of the True argument, and the content are drawn; other parts of the cell
    ''' are not drawn by this handler.
    ''' </summary>
    Private Sub CtlDataGridViewEx_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles Me.CellPainting
        e.Handled = True
        e.PaintBackground(e.CellBounds, True)
        e.PaintContent(e.CellBounds)
    End Sub
    ''' <summary>
    ''' Header clicks arrive with row index -1. DisplayInput's r &gt;= 0 test ignores them.
    ''' </summary>
    Private Sub CtlDataGridViewEx_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles Me.CellMouseClick
        DisplayInput(e.RowIndex, e.ColumnIndex)
    End Sub
    ''' <summary>
    ''' Shows the editor for cell (r, c). A commit still waiting on the timer is finished first, so
    ''' an earlier edit is never lost when jumping to a new cell. The grid's LostFocus handler is
    ''' removed because focusing the editor takes focus from the grid, and that would otherwise call
    ''' InputOK at once. InputOK, InputCancel or InputTimeBox_LostFocus reattach it. With
    ''' anyfristdisp, an ineligible column makes the call retry one column to the right: if column 0
    ''' is a plain column and column 1 qualifies, DisplayInput(3, 0, True) ends up as
    ''' DisplayInput(3, 1, True).
    ''' </summary>
    Sub DisplayInput(ByVal r As Integer, ByVal c As Integer, Optional ByVal anyfristdisp As Boolean = False)
        If m_Timer.Enabled Then InputOK()
        RemoveHandler LostFocus, AddressOf CtlDataGridViewEx_LostFocus
        ' The column type is matched by class name, case-insensitively. An out-of-range c, such as
        ' -1 from Left-arrow navigation, fails here and does nothing unless anyfristdisp is set.
        If AllowDisplayInput AndAlso c >= 0 AndAlso c <= Me.Columns.Count - 1 AndAlso Me.Columns(c).GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
            Dim dc As DataGridViewTextBoxColumnEx
            dc = Me.Columns(c)

            If r >= 0 AndAlso dc.AllowDisplayInput Then
                ' Scrolls only when the row is below the fully shown rows. With first displayed
                ' row 10 and 5 rows shown, r = 15 makes row 15 the top row; rows above the view
                ' are not scrolled to.
                If r >= Me.FirstDisplayedScrollingRowIndex + Me.DisplayedRowCount(False) Then
                    Me.FirstDisplayedScrollingRowIndex = r
                End If
                Dim cell As DataGridViewCell
                cell = Me.Rows(r).Cells(c)
                m_InputCell = cell
                m_InputCellOrigValue = cell.Value
                m_InputCellOrigTag = cell.Tag
                Me.ClearSelection()
                Me.Rows(r).Selected = True
                ' Hiding first ensures the Visible = True below is a real change. That change
                ' raises the VisibleChanged handlers that place the OK and cancel buttons.
                InputTextBox.Visible = False
                InputComboBox.Visible = False
                InputDateTimeBox.Visible = False
                InputTimeBox.Visible = False
                Select Case dc.InputMode
                    ' This mode shows no editor; the row is only selected and the originals
                    ' captured.
                    Case DataGridViewTextBoxColumnEx.InputModeEnum.DataGridViewEx
                    Case DataGridViewTextBoxColumnEx.InputModeEnum.TextBox
                        ' LostFocus is detached so the focus moves during setup cannot start the
                        ' commit timer. It is reattached after Focus.
                        RemoveHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
                        InputTextBox.Tag = cell
                        Select Case dc.TextAlignment
                            Case DataGridViewContentAlignment.BottomRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.TopRight
                                InputTextBox.TextAlign = HorizontalAlignment.Right
                            Case DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.TopCenter
                                InputTextBox.TextAlign = HorizontalAlignment.Center
                            Case Else
                                InputTextBox.TextAlign = HorizontalAlignment.Left
                        End Select
                        InputTextBox.TextFormat = dc.TextFormat
                        InputTextBox.Decimals = dc.Decimals
                        InputTextBox.Left = Me.GetCellDisplayRectangle(c, r, False).X
                        InputTextBox.Top = Me.GetCellDisplayRectangle(c, r, False).Y
                        ' Full column width here. InputTextBox_VisibleChanged then takes off 40
                        ' pixels for the buttons, so a 120-pixel column gives an 80-pixel text box
                        ' with OK at +80 and cancel at +100.
                        InputTextBox.Width = Me.Columns(c).Width
                        ' A missing value shows as empty text.
                        If cell Is Nothing OrElse cell.Value = Nothing Then
                            InputTextBox.Text = ""
                        Else
                            InputTextBox.Text = cell.Value.ToString()
                        End If
                        InputTextBox.Visible = True
                        InputTextBox.Focus()
                        AddHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
                    Case DataGridViewTextBoxColumnEx.InputModeEnum.ComboBox
                        ' The column's DataTable supplies the list using its TEXT and VALUE
                        ' columns. CtlDataGridViewEx_CellValueChanged relies on the same names.
                        InputComboBox.FillData(dc.DataTable, "TEXT", "VALUE")
                        InputComboBox.Tag = cell
                        InputComboBox.Left = Me.GetCellDisplayRectangle(c, r, False).X
                        InputComboBox.Top = Me.GetCellDisplayRectangle(c, r, False).Y
                        InputComboBox.Width = Me.Columns(c).Width
                        InputComboBox.DropDownWidth = InputComboBox.Width
                        ' With no stored key, the cell takes the combo's current selection.
                        ' Otherwise the stored key selects the item. The combo is still hidden
                        ' here, so the SelectedIndexChanged this may raise is ignored and does not
                        ' commit.
                        If String.IsNullOrEmpty(cell.Tag) Then
                            cell.Tag = InputComboBox.SelectedValue
                            cell.Value = InputComboBox.SelectedText
                        Else
                            InputComboBox.SelectedValue = cell.Tag
                        End If
                        InputComboBox.Visible = True
                        ' Opens the list at once so one click picks a value. Picking an item
                        ' raises SelectedIndexChanged, which commits.
                        InputComboBox.DroppedDown = True
                        InputComboBox.Focus()
                    Case DataGridViewTextBoxColumnEx.InputModeEnum.DateBox, DataGridViewTextBoxColumnEx.InputModeEnum.DateTimeBox
                        ' ValueChanged writes straight into the cell. It is detached so loading
                        ' the initial value below does not overwrite the cell's Value and Tag.
                        RemoveHandler InputDateTimeBox.ValueChanged, AddressOf InputDateTimeBox_ValueChanged
                        InputDateTimeBox.Tag = cell
                        InputDateTimeBox.Left = Me.GetCellDisplayRectangle(c, r, False).X
                        InputDateTimeBox.Top = Me.GetCellDisplayRectangle(c, r, False).Y
                        If dc.InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.DateTimeBox Then
                            InputDateTimeBox.DateTimeStyle = CtlDateTimeBox.DateTimeStyleEnum.DateTime
                            ' Date-and-time needs more room. A 100-pixel column gives 200 pixels,
                            ' and 160 after the button strip is removed.
                            InputDateTimeBox.Width = Me.Columns(c).Width * 2
                        Else
                            InputDateTimeBox.DateTimeStyle = CtlDateTimeBox.DateTimeStyleEnum.DateOnly
                            InputDateTimeBox.Width = Me.Columns(c).Width
                        End If
                        ' Missing or non-date values open the picker at the current date and time.
                        If cell Is Nothing OrElse cell.Value = Nothing Then
                            InputDateTimeBox.Value = Now
                        ElseIf IsDate(cell.Value) Then
                            InputDateTimeBox.Value = cell.Value
                        Else
                            InputDateTimeBox.Value = Now
                        End If
                        InputDateTimeBox.Visible = True
                        InputDateTimeBox.Focus()
                        AddHandler InputDateTimeBox.ValueChanged, AddressOf InputDateTimeBox_ValueChanged
                    Case DataGridViewTextBoxColumnEx.InputModeEnum.TimeBox
                        ' The time box has no VisibleChanged handler, so it gets no OK or cancel
                        ' buttons. It commits through its own LostFocus handler instead.
                        RemoveHandler InputTimeBox.ValueChanged, AddressOf InputTimeBox_ValueChanged
                        InputTimeBox.Tag = cell
                        InputTimeBox.Left = Me.GetCellDisplayRectangle(c, r, False).X
                        InputTimeBox.Top = Me.GetCellDisplayRectangle(c, r, False).Y
                        InputTimeBox.Width = Me.Columns(c).Width
                        If cell Is Nothing OrElse cell.Value = Nothing Then
                            InputTimeBox.Value = Now
                        ElseIf IsDate(cell.Value) Then
                            ' Only the time of day is kept. For a cell holding 9:05:30, "090530"
                            ' is appended to today's yyyyMMdd and passed to yyyyMMddHHmmss2Date.
                            Dim strTime As String = Format(CType(cell.Value, Date), "HHmmss")
                            InputTimeBox.Value = yyyyMMddHHmmss2Date(Format(Now, "yyyyMMdd") + strTime)
                        Else
                            InputTimeBox.Value = Now
                        End If
                        InputTimeBox.Visible = True
                        InputTimeBox.Focus()
                        AddHandler InputTimeBox.ValueChanged, AddressOf InputTimeBox_ValueChanged
                    Case DataGridViewTextBoxColumnEx.InputModeEnum.CheckBox
                        ' CheckedChanged writes into the cell, so it is detached while Checked is
                        ' loaded from the cell.
                        RemoveHandler InputCheckBox.CheckedChanged, AddressOf InputCheckBox_CheckedChanged
                        InputCheckBox.Tag = cell

                        ' Set the location based on the TextAlignment of the column
                        Select Case dc.TextAlignment
                            Case DataGridViewContentAlignment.BottomRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.TopRight
                                ' Align to the right
                                InputCheckBox.Left = Me.GetCellDisplayRectangle(c, r, False).X + Me.Columns(c).Width - InputCheckBox.Width
                            Case DataGridViewContentAlignment.BottomCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.TopCenter
                                ' Align to the center
                                InputCheckBox.Left = Me.GetCellDisplayRectangle(c, r, False).X + CInt((Me.Columns(c).Width - InputCheckBox.Width) / 2)
                            Case Else
                                ' Default to left alignment
                                InputCheckBox.Left = Me.GetCellDisplayRectangle(c, r, False).X
                        End Select

                        ' Set the top location based on the row height and checkbox height
                        InputCheckBox.Top = Me.GetCellDisplayRectangle(c, r, False).Y + CInt((Me.Rows(r).Height - InputCheckBox.Height) / 2)
                        InputCheckBox.Width = Me.Columns(c).Width

                        If cell Is Nothing OrElse cell.Value = Nothing Then
                            InputCheckBox.Checked = False
                        Else
                            ' The check state comes from Tag, not Value. VB converts a Tag of 1,
                            ' 0, "1" or "0" to Boolean.
                            InputCheckBox.Checked = cell.Tag
                        End If

                        InputCheckBox.Visible = True
                        InputCheckBox.Focus()
                        AddHandler InputCheckBox.CheckedChanged, AddressOf InputCheckBox_CheckedChanged
                End Select
            End If
        ElseIf anyfristdisp Then
            If Me.Columns.Count > c + 1 Then
                DisplayInput(r, c + 1, anyfristdisp)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared key handler for the editors. ProcessCmdKey also calls it directly, which is why
    ''' sender can be InputTimeBox. The cell being edited is read from sender.Tag, which
    ''' DisplayInput set.
    ''' </summary>
    Private Sub InputTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles InputTextBox.KeyDown, InputComboBox.KeyDown, InputDateTimeBox.KeyDown, InputCheckBox.KeyDown
        If e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Enter Then
            Dim row As DataGridViewRow
            Dim cell As DataGridViewCell = CType(sender.Tag, DataGridViewCell)
            Dim lastdtecolidx As Integer = -1
            If sender Is InputTextBox Then
                ' Typed text is written before moving on, because DisplayInput on the next cell
                ' does not call InputOK unless the timer is running.
                cell.Value = InputTextBox.Text
            End If
            If Me.AllowContinueInput Then
                ' Finds the rightmost column of the Ex type whose AllowEdit is True. Reaching it
                ' wraps to the next row.
                For i As Integer = Me.Columns.Count - 1 To 0 Step -1
                    Dim c As DataGridViewColumn = Me.Columns(i)
                    If c.GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
                        If TryCast(c, DataGridViewTextBoxColumnEx).AllowEdit Then
                            lastdtecolidx = c.Index
                            Exit For
                        End If
                    End If
                Next
                ' Example with editable columns 1, 3 and 4: Enter in column 4 of row 2 moves to
                ' row 3, column 1. Enter in column 1 moves to column 3 of the same row. On the
                ' last row, a new row is appended only if AllowUserToAddRows is True; otherwise
                ' the editor moves to the first editable column of that last row.
                If cell.ColumnIndex = lastdtecolidx Then
                    If cell.RowIndex = Me.RowCount - 1 Then
                        If Me.AllowUserToAddRows Then
                            row = AddNewRow()
                        Else
                            row = Me.Rows(Me.RowCount - 1)
                        End If
                    Else
                        row = Me.Rows(cell.RowIndex + 1)
                    End If
                    Dim fdtecolidx As Integer = -1
                    For i As Integer = 0 To Me.Columns.Count - 1
                        Dim c As DataGridViewColumn = Me.Columns(i)
                        If c.GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
                            If TryCast(c, DataGridViewTextBoxColumnEx).AllowEdit Then
                                fdtecolidx = c.Index
                                Exit For
                            End If
                        End If
                    Next
                    cell = row.Cells(fdtecolidx)
                Else
                    Dim c As DataGridViewColumn = Me.Columns(cell.ColumnIndex)
                    For i As Integer = cell.ColumnIndex + 1 To Me.Columns.Count - 1
                        c = Me.Columns(i)
                        If c.GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
                            If TryCast(c, DataGridViewTextBoxColumnEx).AllowEdit Then
                                cell = Me.Rows(cell.RowIndex).Cells(i)
                                Exit For
                            End If
                        End If
                    Next
                End If
                DisplayInput(cell.RowIndex, cell.ColumnIndex)
            Else
                ' Without continue mode, Enter or Tab simply commits and hides the editor.
                InputOK()
            End If
        ElseIf (e.KeyCode And Keys.KeyCode) = Keys.C AndAlso e.Modifiers = Keys.Control Then
            If InputTextBox.Focused Then
                Clipboard.SetText(InputTextBox.SelectedText)
            End If
        ElseIf (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) Then
            If InputTextBox.Focused OrElse InputDateTimeBox.Focused OrElse InputTimeBox.Focused Then
                Dim cell As DataGridViewCell = CType(sender.Tag, DataGridViewCell)
                If e.KeyCode = Keys.Up AndAlso cell.RowIndex > 0 Then
                    DisplayInput(cell.RowIndex - 1, cell.ColumnIndex)
                ElseIf e.KeyCode = Keys.Down AndAlso cell.RowIndex < Me.Rows.Count - 1 Then
                    DisplayInput(cell.RowIndex + 1, cell.ColumnIndex)
                End If
            ElseIf InputComboBox.Visible Then
                If e.KeyCode = Keys.Up AndAlso InputComboBox.SelectedIndex > 0 Then
                    InputComboBox.SelectedIndex = InputComboBox.SelectedIndex - 1
                ElseIf e.KeyCode = Keys.Down AndAlso InputComboBox.SelectedIndex < InputComboBox.Items.Count - 1 Then
                    InputComboBox.SelectedIndex = InputComboBox.SelectedIndex + 1
                End If
            End If
        ElseIf e.KeyCode = Keys.Left OrElse e.KeyCode = Keys.Right Then
            If InputTextBox.Focused Then
                Dim cell As DataGridViewCell = CType(sender.Tag, DataGridViewCell)
                ' Any selection is first collapsed to its end, so arrows move a plain caret.
                InputTextBox.SelectionStart = InputTextBox.SelectionStart + InputTextBox.SelectionLength
                If e.KeyCode = Keys.Left Then
                    If InputTextBox.SelectionStart > 0 Then
                        InputTextBox.SelectionStart = InputTextBox.SelectionStart - 1
                    Else
                        ' At caret 0, Left moves to the previous column. At column 0 this passes
                        ' -1, which DisplayInput ignores; likewise Right past the last column does
                        ' nothing.
                        DisplayInput(cell.RowIndex, cell.ColumnIndex - 1)
                    End If
                ElseIf e.KeyCode = Keys.Right Then
                    If InputTextBox.SelectionStart < InputTextBox.Text.Length Then
                        InputTextBox.SelectionStart = InputTextBox.SelectionStart + 1
                    Else
                        DisplayInput(cell.RowIndex, cell.ColumnIndex + 1)
                    End If
                End If
            ElseIf InputComboBox.Visible Then
                Dim cell As DataGridViewCell = CType(sender.Tag, DataGridViewCell)
                If e.KeyCode = Keys.Left AndAlso cell.ColumnIndex > 0 Then
                    DisplayInput(cell.RowIndex, cell.ColumnIndex - 1)
                ElseIf e.KeyCode = Keys.Right AndAlso cell.ColumnIndex < Me.Columns.Count - 1 Then
                    DisplayInput(cell.RowIndex, cell.ColumnIndex + 1)
                End If
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            ' Escape reaches here through the editor's own KeyDown. ProcessCmdKey does not
            ' intercept it.
            InputCancel()
        End If
    End Sub
    ''' <summary>
    ''' Adds a column of the Ex type and returns it, so the caller can set InputMode, DataTable and
    ''' similar properties.
    ''' </summary>
    Public Function AddColumn(ByVal columnName As String, ByVal headerText As String) As DataGridViewTextBoxColumnEx
        Dim n As New DataGridViewTextBoxColumnEx
        n.Name = columnName
        n.HeaderText = headerText
        Dim c As Integer = Me.Columns.Add(n)
        Return Me.Columns(c)
    End Function
    ''' <summary>
    ''' Appends a row, scrolls it into view and writes the 1-based position into serial-number
    ''' columns; for example, new row index 4 gets 5. Adding the row raises RowsAdded, which
    ''' re-shows an open editor at its cell.
    ''' </summary>
    Public Function AddNewRow() As DataGridViewRow
        Dim r As Integer = Me.Rows.Add()
        Dim row As DataGridViewRow = Me.Rows(r)
        Me.FirstDisplayedScrollingRowIndex = r
        For i As Integer = 0 To Me.Columns.Count - 1
            Dim c As DataGridViewColumn = Me.Columns(i)
            If c.GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
                If TryCast(c, DataGridViewTextBoxColumnEx).IsSerialNumber Then
                    Me.Rows(r).Cells(c.Name).Value = r + 1
                End If
            End If
        Next

        Return row
    End Function
    ''' <summary>
    ''' Inserts one blank row at rowIndex and writes rowIndex + 1 into its serial-number columns.
    ''' Serials of the rows after it are not rewritten here.
    ''' </summary>
    Public Function InsertNewRow(ByVal rowIndex As Integer) As DataGridViewRow
        Me.Rows.Insert(rowIndex, 1)
        Dim row As DataGridViewRow = Me.Rows(rowIndex)
        For i As Integer = 0 To Me.Columns.Count - 1
            Dim c As DataGridViewColumn = Me.Columns(i)
            If c.GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
                If TryCast(c, DataGridViewTextBoxColumnEx).IsSerialNumber Then
                    Me.Rows(rowIndex).Cells(c.Name).Value = rowIndex + 1
                End If
            End If
        Next

        Return row
    End Function
    ''' <summary>
    ''' Does nothing while the text editor is read-only, that is, while AllowEdit is False.
    ''' Otherwise it removes the selected rows and renumbers from 1. If more than one column is
    ''' flagged IsSerialNumber, only the last one found is renumbered. Removing the third of five
    ''' rows leaves serials 1, 2, 3, 4.
    ''' </summary>
    Public Sub RemoveRow()
        If Not InputTextBox.IsReadOnly Then
            Dim serialNumberFieldName As String = ""
            For Each r As DataGridViewRow In Me.SelectedRows
                Me.Rows.Remove(r)
            Next
            For i As Integer = 0 To Me.Columns.Count - 1
                Dim c As DataGridViewColumn = Me.Columns(i)
                If c.GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
                    If TryCast(c, DataGridViewTextBoxColumnEx).IsSerialNumber Then
                        serialNumberFieldName = c.Name
                    End If
                End If
            Next
            If Not String.IsNullOrEmpty(serialNumberFieldName) Then
                For Each r As DataGridViewRow In Me.Rows
                    r.Cells(serialNumberFieldName).Value = r.Index + 1
                Next
            End If
        End If
    End Sub
    Private Sub InputTextBox_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTextBox.GotFocus
    End Sub
    ''' <summary>
    ''' Starting the timer instead of committing lets a click on OK or cancel take focus and stop
    ''' the timer first. Otherwise the editor would be committed and hidden before the click
    ''' arrived.
    ''' </summary>
    Private Sub InputTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        m_Timer.Start()
    End Sub
    Private Sub InputComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputComboBox.LostFocus
        m_Timer.Start()
    End Sub

    Private Sub InputDateTimeBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputDateTimeBox.LostFocus
        m_Timer.Start()
    End Sub
    ''' <summary>
    ''' Commits at once, with no timer or buttons. The cell is already up to date through
    ''' InputTimeBox_ValueChanged, so only the event's changed flag depends on comparing Tag with
    ''' the original.
    ''' </summary>
    Private Sub InputTimeBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTimeBox.LostFocus
        Dim cell As DataGridViewCell = CType(InputTimeBox.Tag, DataGridViewCell)
        InputTimeBox.Visible = False
        If CDate(cell.Tag) = m_InputCellOrigTag Then
            RaiseEvent CellInputCompleted(cell, False, False)
        Else
            cell.Value = Format(InputTimeBox.Value, "HH:mm:ss")
            cell.Tag = InputTimeBox.Value
            RaiseEvent CellInputCompleted(cell, False, True)
        End If
        ' Attached once at most (Handles attaches it too), so that DisplayInput's one RemoveHandler
        ' detaches it.
        RemoveHandler LostFocus, AddressOf CtlDataGridViewEx_LostFocus
        AddHandler LostFocus, AddressOf CtlDataGridViewEx_LostFocus
    End Sub
    Private Sub InputCheckBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles InputCheckBox.LostFocus
    End Sub
    ''' <summary>
    ''' Runs before the grid's own key handling. While the text box has focus, or the combo or date
    ''' editor is shown, Enter, Tab and the arrow keys go to the shared KeyDown handler. Returning
    ''' True stops the grid from also moving its selection.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
        If keyData = Keys.Enter OrElse keyData = Keys.Tab OrElse keyData = Keys.Up OrElse keyData = Keys.Down OrElse keyData = Keys.Left OrElse keyData = Keys.Right Then
            If InputTextBox.Focused OrElse InputComboBox.Visible OrElse InputDateTimeBox.Visible Then
                Dim e As New KeyEventArgs(keyData)
                If InputTextBox.Focused Then
                    InputTextBox_KeyDown(InputTextBox, e)
                ElseIf InputComboBox.Visible Then
                    InputTextBox_KeyDown(InputComboBox, e)
                ElseIf InputDateTimeBox.Visible Then
                    InputTextBox_KeyDown(InputDateTimeBox, e)
                ElseIf InputTimeBox.Visible Then
                    InputTextBox_KeyDown(InputTimeBox, e)
                ElseIf InputCheckBox.Visible Then
                    InputTextBox_KeyDown(InputCheckBox, e)
                End If
                Return True
            End If
        End If
        ' Ctrl+C and message number 770 are forwarded only when the text box has focus. True is
        ' still returned in every case, so the grid's own handling of them is suppressed.
        If (keyData = (Keys.Control Or Keys.C)) Or (msg.Msg = 770) Then
            Dim e As New KeyEventArgs(keyData)
            If InputTextBox.Focused Then
                InputTextBox_KeyDown(InputTextBox, e)
            End If
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Acts only while the combo is visible, so selections made while it is hidden during setup do
    ''' not commit. A visible change commits at once, hides the combo and raises CellInputCompleted.
    ''' </summary>
    Private Sub InputComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputComboBox.SelectedIndexChanged
        If InputComboBox.Visible Then
            Dim cell As DataGridViewCell = CType(InputComboBox.Tag, DataGridViewCell)
            InputComboBox.Visible = False
            If cell.Tag = InputComboBox.SelectedValue Then
                RaiseEvent CellInputCompleted(cell, False, False)
            Else
                cell.Tag = InputComboBox.SelectedValue
                cell.Value = InputComboBox.SelectedText
                RaiseEvent CellInputCompleted(cell, False, True)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Writes into the cell on every change: Tag gets the Date and Value gets the display text
    ''' formatted for the column's mode. Because of this, InputOK compares against the original Tag,
    ''' and InputCancel must restore both Value and Tag.
    ''' </summary>
    Private Sub InputDateTimeBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputDateTimeBox.ValueChanged
        Dim cell As DataGridViewCell = CType(InputDateTimeBox.Tag, DataGridViewCell)
        Dim c As DataGridViewTextBoxColumnEx = Me.Columns(cell.ColumnIndex)
        cell.Tag = InputDateTimeBox.Value
        If c.InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.DateBox Then
            cell.Value = Date2yyyyMMddDisplay(InputDateTimeBox.Value)
        Else
            cell.Value = Date2yyyyMMddHHmmssDisplay(InputDateTimeBox.Value)
        End If
    End Sub
    ''' <summary>
    ''' Like the date editor, each change is written straight to the cell, as HH:mm:ss text with the
    ''' Date in Tag.
    ''' </summary>
    Private Sub InputTimeBox_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputTimeBox.ValueChanged
        Dim cell As DataGridViewCell = CType(InputTimeBox.Tag, DataGridViewCell)
        cell.Value = Format(InputTimeBox.Value, "HH:mm:ss")
        cell.Tag = InputTimeBox.Value
    End Sub
    ''' <summary>
    ''' Writes the symbol to Value and "1" or "0" to Tag on every toggle.
    ''' CtlDataGridViewEx_CellValueChanged maps the same symbols back to Tag.
    ''' </summary>
    Private Sub InputCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles InputCheckBox.CheckedChanged
        Dim cell As DataGridViewCell = CType(InputCheckBox.Tag, DataGridViewCell)
        cell.Value = IIf(InputCheckBox.Checked, "☑", "☐")
        cell.Tag = IIf(InputCheckBox.Checked, "1", "0")
    End Sub
    Private Sub CtlDataGridViewEx_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        RowHeightColWidthSizeChanged()
    End Sub
    ''' <summary>
    ''' After a resize, the open editor's content is first saved into its cell. DisplayInput is then
    ''' run again for that cell, and it rebuilds the editor from the cell with the new position and
    ''' size. Without the save, typed text would be replaced by the old cell value.
    ''' </summary>
    Private Sub RowHeightColWidthSizeChanged()
        Dim cell As DataGridViewCell = Nothing
        If InputTextBox.Visible Then
            cell = CType(InputTextBox.Tag, DataGridViewCell)
            cell.Value = InputTextBox.Text
        ElseIf InputComboBox.Visible Then
            cell = CType(InputComboBox.Tag, DataGridViewCell)
            cell.Tag = InputComboBox.SelectedValue
            cell.Value = InputComboBox.SelectedText
        ElseIf InputDateTimeBox.Visible Then
            cell = CType(InputDateTimeBox.Tag, DataGridViewCell)
            If CType(Me.Columns(cell.ColumnIndex), DataGridViewTextBoxColumnEx).InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.DateBox Then
                cell.Value = Format(InputDateTimeBox.Value, "yyyy/MM/dd")
            Else
                cell.Value = InputDateTimeBox.Value
            End If
        ElseIf InputTimeBox.Visible Then
            cell = CType(InputTimeBox.Tag, DataGridViewCell)
            cell.Value = InputTimeBox.Value.ToLongTimeString
            cell.Tag = InputTimeBox.Value
        ElseIf InputCheckBox.Visible Then
            cell = CType(InputCheckBox.Tag, DataGridViewCell)
            cell.Value = IIf(InputCheckBox.Checked, "☑", "☐")
            cell.Tag = IIf(InputCheckBox.Checked, "1", "0")
        End If
        If cell IsNot Nothing Then
            DisplayInput(cell.RowIndex, cell.ColumnIndex)
        End If
    End Sub
    Private Sub CtlDataGridViewEx_RowHeightChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles Me.RowHeightChanged
        RowHeightColWidthSizeChanged()
    End Sub
    Private Sub CtlDataGridViewEx_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles Me.ColumnWidthChanged
        RowHeightColWidthSizeChanged()
    End Sub
    ''' <summary>
    ''' Normalizes values written to Ex columns. The handler detaches itself so its own writes below
    ''' do not re-enter, and reattaches at the end. In combo mode a written value is treated as a
    ''' VALUE key, with quotes doubled so a'b becomes a''b; when it matches, Tag gets the key and
    ''' Value the TEXT. In check-box mode a number becomes the symbol, and a symbol sets Tag to 1 or
    ''' 0.
    ''' </summary>
    Private Sub CtlDataGridViewEx_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellValueChanged
        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso Me.Columns(e.ColumnIndex).GetType.Name.ToUpper = UCase("DataGridViewTextBoxColumnEx") Then
            RemoveHandler CellValueChanged, AddressOf CtlDataGridViewEx_CellValueChanged
            Dim row As DataGridViewRow = Me.Rows(e.RowIndex)
            Dim cell As DataGridViewCell = row.Cells(e.ColumnIndex)
            Dim cellvalue As Object = cell.Value
            If cellvalue IsNot Nothing Then
                If cellvalue.GetType Is GetType(String) OrElse IsNumeric(cellvalue) Then
                    If TryCast(Me.Columns(e.ColumnIndex), DataGridViewTextBoxColumnEx).InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.ComboBox Then
                        Dim drs As DataRow() = TryCast(Me.Columns(e.ColumnIndex), DataGridViewTextBoxColumnEx).DataTable.Select("VALUE='" & Replace(CStr(cellvalue), "'", "''") & "'")
                        If drs.Length > 0 Then
                            cell.Tag = drs(0).Item("VALUE")
                            cell.Value = drs(0).Item("TEXT")
                        End If
                    ElseIf TryCast(Me.Columns(e.ColumnIndex), DataGridViewTextBoxColumnEx).InputMode = DataGridViewTextBoxColumnEx.InputModeEnum.CheckBox Then
                        If IsNumeric(cellvalue) Then
                            cell.Tag = cellvalue
                            cell.Value = IIf(cellvalue = 1, "☑", "☐")
                        ElseIf cellvalue = "☑" Then
                            cell.Tag = 1
                        ElseIf cellvalue = "☐" Then
                            cell.Tag = 0
                        End If
                    End If
                    ' A serial value unequal to the row index moves the row. With 5 rows, setting
                    ' row 1 to 3 sets rows 2 to 4 to 1, 2, 3 and moves the row to index 3. Setting
                    ' row 3 to 1 sets rows 1 to 2 to 2 and 3 and moves the row to index 1. A value
                    ' of 9 is clamped to 4, and the row is not moved.
                    If TryCast(Me.Columns(e.ColumnIndex), DataGridViewTextBoxColumnEx).IsSerialNumber AndAlso CInt(cellvalue) <> e.RowIndex Then
                        If CInt(cellvalue) > Me.Rows.Count - 1 Then
                            cell.Value = Me.Rows.Count - 1
                        Else
                            If CInt(cellvalue) > e.RowIndex Then
                                For i As Integer = e.RowIndex + 1 To Me.Rows.Count - 1
                                    Me.Rows(i).Cells(e.ColumnIndex).Value = i - 1
                                Next
                            Else
                                For i As Integer = CInt(cellvalue) To e.RowIndex - 1
                                    Me.Rows(i).Cells(e.ColumnIndex).Value = i + 1
                                Next
                            End If

                            Me.Rows.Remove(row)

                            Me.Rows.Insert(CInt(cellvalue), row)
                            ' The row object was removed and inserted again, so the text editor's
                            ' cell reference is pointed at the cell in its new position.
                            InputTextBox.Tag = Me.Rows(CInt(cellvalue)).Cells(e.ColumnIndex)
                        End If
                    End If
                End If
            End If
            AddHandler CellValueChanged, AddressOf CtlDataGridViewEx_CellValueChanged
        End If
    End Sub
    ''' <summary>
    ''' When the text box is shown, OKButton.Tag records the cell for InputOK and InputCancel.
    ''' CancalButton.Tag records the pre-edit text, and its being non-Nothing tells InputCancel an
    ''' edit is open. The buttons are placed in the 40 pixels taken from the right of the text box.
    ''' </summary>
    Private Sub InputTextBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If InputTextBox.Visible Then

            RemoveHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
            OKButton.Tag = InputTextBox.Tag
            CancalButton.Tag = InputTextBox.Text
            InputTextBox.Width = InputTextBox.Width - OKButton.Width - CancalButton.Width
            OKButton.Left = InputTextBox.Left + InputTextBox.Width
            CancalButton.Left = OKButton.Left + OKButton.Width
            OKButton.Height = InputTextBox.Height
            CancalButton.Height = InputTextBox.Height
            OKButton.Top = InputTextBox.Top
            CancalButton.Top = InputTextBox.Top
            ' Setting OK visible also shows cancel through OKButton_VisibleChanged.
            OKButton.Visible = InputTextBox.Visible
            CancalButton.Visible = InputTextBox.Visible
            InputTextBox.Focus()
            AddHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
        End If
    End Sub
    ''' <summary>
    ''' Same layout as the text box. Here CancalButton.Tag holds the pre-edit Date.
    ''' </summary>
    Private Sub InputDateTimeBox_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        If InputDateTimeBox.Visible Then

            RemoveHandler InputDateTimeBox.LostFocus, AddressOf InputDateTimeBox_LostFocus
            OKButton.Tag = InputDateTimeBox.Tag
            CancalButton.Tag = InputDateTimeBox.Value
            InputDateTimeBox.Width = InputDateTimeBox.Width - OKButton.Width - CancalButton.Width
            OKButton.Left = InputDateTimeBox.Left + InputDateTimeBox.Width
            CancalButton.Left = OKButton.Left + OKButton.Width
            OKButton.Height = InputDateTimeBox.Height
            CancalButton.Height = InputDateTimeBox.Height
            OKButton.Top = InputDateTimeBox.Top
            CancalButton.Top = InputDateTimeBox.Top
            OKButton.Visible = InputDateTimeBox.Visible
            CancalButton.Visible = InputDateTimeBox.Visible
            InputDateTimeBox.Focus()
            AddHandler InputDateTimeBox.LostFocus, AddressOf InputDateTimeBox_LostFocus
        End If
    End Sub
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.Click
        InputOK()
    End Sub
    Private Sub CancalButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancalButton.Click
        InputCancel()
    End Sub
    ''' <summary>
    ''' Focus landing on either button stops the commit that the editor's LostFocus started. The
    ''' button's Click then decides between InputOK and InputCancel.
    ''' </summary>
    Private Sub OKButton_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles OKButton.GotFocus, CancalButton.GotFocus
        m_Timer.Stop()
    End Sub
    ''' <summary>
    ''' Editor LostFocus handlers are detached so hiding the editors and focusing the grid cannot
    ''' restart the timer. The cell comes from OKButton.Tag, which only the text and date
    ''' VisibleChanged handlers set. When it is Nothing, no event is raised and the editors are just
    ''' hidden.
    ''' </summary>
    Public Sub InputOK()

        RemoveHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
        RemoveHandler InputDateTimeBox.LostFocus, AddressOf InputDateTimeBox_LostFocus
        m_Timer.Stop()
        Dim cell As DataGridViewCell = CType(OKButton.Tag, DataGridViewCell)
        Dim datachanged As Boolean
        If cell IsNot Nothing Then
            ' Text is compared case-insensitively under Option Compare Text, so "ABC" over "abc"
            ' counts as unchanged.
            If InputTextBox.Visible AndAlso InputTextBox.Text = cell.Value Then
                datachanged = False
            ElseIf InputComboBox.Visible AndAlso InputComboBox.SelectedValue = cell.Tag Then
                datachanged = False
            ElseIf InputDateTimeBox.Visible AndAlso InputDateTimeBox.Value = CDate(m_InputCellOrigTag) Then
                datachanged = False
            Else
                datachanged = True
                If InputTextBox.Visible Then
                    cell.Value = InputTextBox.Text
                ElseIf InputComboBox.Visible Then
                    cell.Value = InputComboBox.SelectedText
                    cell.Tag = InputComboBox.SelectedValue
                End If
            End If
            ' The text box is cleared before the event, so handlers see only the cell's value.
            InputTextBox.Text = ""
            RaiseEvent CellInputCompleted(cell, False, datachanged)
        End If
        InputTextBox.Visible = False
        InputComboBox.Visible = False
        InputDateTimeBox.Visible = False
        InputTimeBox.Visible = False
        InputCheckBox.Visible = False
        OKButton.Visible = False
        OKButton.Tag = Nothing
        CancalButton.Tag = Nothing
        Me.Focus()
        AddHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
        AddHandler InputDateTimeBox.LostFocus, AddressOf InputDateTimeBox_LostFocus
        ' Remove-then-add leaves exactly one grid LostFocus subscription besides the Handles one.
        RemoveHandler LostFocus, AddressOf CtlDataGridViewEx_LostFocus
        AddHandler LostFocus, AddressOf CtlDataGridViewEx_LostFocus

    End Sub
    ''' <summary>
    ''' Only text and date cells are restored to their captured originals, and only when an edit
    ''' session set CancalButton.Tag. The event is raised with cancelled True and changed False in
    ''' every case.
    ''' </summary>
    Private Sub InputCancel()
        RemoveHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
        m_Timer.Stop()
        Dim cell As DataGridViewCell = CType(OKButton.Tag, DataGridViewCell)
        If CancalButton.Tag IsNot Nothing Then
            If InputTextBox.Visible Then
                cell.Value = m_InputCellOrigValue
            ElseIf InputDateTimeBox.Visible Then
                cell.Value = m_InputCellOrigValue
                cell.Tag = m_InputCellOrigTag
            End If
            OKButton.Tag = Nothing
            CancalButton.Tag = Nothing
        End If
        InputTextBox.Visible = False
        InputComboBox.Visible = False
        InputDateTimeBox.Visible = False
        InputTimeBox.Visible = False
        InputCheckBox.Visible = False
        OKButton.Visible = False
        RaiseEvent CellInputCompleted(cell, True, False)
        Me.Focus()
        AddHandler InputTextBox.LostFocus, AddressOf InputTextBox_LostFocus
        RemoveHandler LostFocus, AddressOf CtlDataGridViewEx_LostFocus
        AddHandler LostFocus, AddressOf CtlDataGridViewEx_LostFocus
    End Sub
    ''' <summary>
    ''' Fires only while a text or date edit with buttons is open. InputOK stops the timer.
    ''' </summary>
    Private Sub m_Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_Timer.Tick
        If OKButton.Visible Then
            InputOK()
        End If
    End Sub
    ''' <summary>
    ''' Keeps cancel's visibility tied to OK's, since InputOK and InputCancel only hide OKButton.
    ''' </summary>
    Private Sub OKButton_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        CancalButton.Visible = OKButton.Visible
    End Sub
    ''' <summary>
    ''' The stored cell's RowIndex already reflects the new rows. Re-running DisplayInput moves the
    ''' open editor back over its cell after rows shift.
    ''' </summary>
    Private Sub CtlDataGridViewEx_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles Me.RowsAdded
        If IsDisplayingInput() AndAlso m_InputCell IsNot Nothing Then
            DisplayInput(m_InputCell.RowIndex, m_InputCell.ColumnIndex)
        End If
    End Sub
    Function IsDisplayingInput() As Boolean
        If InputTextBox.Visible OrElse InputComboBox.Visible OrElse InputDateTimeBox.Visible OrElse InputTimeBox.Visible OrElse InputCheckBox.Visible Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Focus leaving the grid commits any waiting or open edit.
    ''' </summary>
    Private Sub CtlDataGridViewEx_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        If m_Timer.Enabled OrElse IsDisplayingInput() Then
            InputOK()
        End If
    End Sub
End Class
