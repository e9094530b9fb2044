' Extends the grid's text box column with settings that describe how the cells of a column are
' entered: editor kind, text format, decimals, a lookup table, and flags for input display,
' editing and serial numbers. The column only stores these values and does not act on most of them
' itself. It applies only the alignment, through its default cell style. SetColumnProperty sets
' most of them in one call.
Option Strict On
Option Explicit On

Public Class DataGridViewTextBoxColumnEx
    Inherits System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' Aliases share values with TextBox, ComboBox and DateBox, so code that compares InputMode
    ''' cannot tell IsInteger from Normal, for example; both are stored as 1.
    ''' </summary>
    Public Enum InputModeEnum
        None = 0
        TextBox = 1
        ComboBox = 2
        DateBox = 3
        TimeBox = 4
        DateTimeBox = 5
        CheckBox = 6
        DataGridViewEx = 7
        ' Names the screens use for the same editors.
        MinWidth = TextBox
        Normal = TextBox
        IsInteger = TextBox
        General = TextBox
        Alphanumeric = TextBox
        Combox = ComboBox
        [Date] = DateBox
    End Enum
    ''' <summary>
    ''' Created on first use of TextAlignment and then installed as the column's DefaultCellStyle;
    ''' until then the column keeps whatever default style it had.
    ''' </summary>
    Dim m_Style As System.Windows.Forms.DataGridViewCellStyle
    Private _AllowDisplayInput As Boolean
    Private _AllowEdit As Boolean
    Private _InputMode As InputModeEnum
    Private _TextFormat As ModAppCtl.TextFormatEnum
    Private _Decimals As Integer

    Private _DataTable As DataTable
    Private _IsSerialNumber As Boolean
    Public Property AllowDisplayInput() As Boolean
        Get
            Return _AllowDisplayInput
        End Get
        Set(ByVal value As Boolean)
            _AllowDisplayInput = value
        End Set
    End Property

    Public Property AllowEdit() As Boolean
        Get
            Return _AllowEdit
        End Get
        Set(ByVal value As Boolean)
            _AllowEdit = value
        End Set
    End Property

    Public Property InputMode() As InputModeEnum
        Get
            Return _InputMode
        End Get
        Set(ByVal value As InputModeEnum)

            _InputMode = value
        End Set
    End Property

    Public Property TextAlignment() As System.Windows.Forms.DataGridViewContentAlignment
        Get
            ' Even reading TextAlignment installs a new style the first time it runs. Any default
            ' cell style set on the column before that, with its colors, format and font, is
            ' replaced, and the alignment returned is the new style's default.
            If m_Style Is Nothing Then
                m_Style = New System.Windows.Forms.DataGridViewCellStyle
                Me.DefaultCellStyle = m_Style
            End If
            Return m_Style.Alignment
        End Get
        Set(ByVal Value As System.Windows.Forms.DataGridViewContentAlignment)
            If m_Style Is Nothing Then
                m_Style = New System.Windows.Forms.DataGridViewCellStyle
                Me.DefaultCellStyle = m_Style
            End If
            m_Style.Alignment = Value
        End Set
    End Property

    Public Property TextFormat() As ModAppCtl.TextFormatEnum
        Set(ByVal Value As ModAppCtl.TextFormatEnum)
            _TextFormat = Value
        End Set
        Get
            Return _TextFormat
        End Get
    End Property

    Public Property Decimals() As Integer
        Get
            Return _Decimals
        End Get
        Set(ByVal value As Integer)
            _Decimals = value
        End Set
    End Property

    Public Property DataTable() As DataTable
        Get
            Return _DataTable
        End Get
        Set(ByVal value As DataTable)
            _DataTable = value
        End Set
    End Property

    Public Property IsSerialNumber() As Boolean
        Get
            Return _IsSerialNumber
        End Get
        Set(ByVal value As Boolean)
            _IsSerialNumber = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the form-style HorizontalAlignment to the grid's middle alignments: Right becomes
    ''' MiddleRight, Center becomes MiddleCenter, and Left or any other value becomes MiddleLeft.
    ''' Decimals and DataTable are left unchanged, and isSerialNumber is set to False when the
    ''' argument is omitted.
    ''' </summary>
    Public Sub SetColumnProperty(ByVal inputMode As InputModeEnum, ByVal textFormat As ModAppCtl.TextFormatEnum, ByVal textAlignment As System.Windows.Forms.HorizontalAlignment, ByVal allowDisplayInput As Boolean, ByVal allowEdit As Boolean, Optional ByVal isSerialNumber As Boolean = False)
        Me.InputMode = inputMode
        Select Case textAlignment
            Case System.Windows.Forms.HorizontalAlignment.Right
                Me.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
            Case System.Windows.Forms.HorizontalAlignment.Center
                Me.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
            Case Else
                Me.TextAlignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        End Select
        Me.TextFormat = textFormat
        Me.AllowDisplayInput = allowDisplayInput
        Me.AllowEdit = allowEdit
        Me.IsSerialNumber = isSerialNumber
    End Sub
End Class
