''' <summary>
''' Keeps the application's settings as name/value rows of the dt_config table, loaded once by the
''' constructor into an in-memory DataTable keyed on config_name. Every typed property reads and
''' writes through GetConfigValue and SetConfigValue, using the ConfigNameEnum member name as the
''' row key. A getter that finds no value, or one outside its allowed range, writes a default back
''' into the table first. A plain read can therefore add or change rows. Nothing reaches the
''' database until SaveConfig runs. BackupConfig and RestoreConfig move the same table to and from a
''' JSON file.
''' </summary>
Public Class ClsConfig

    ''' <summary>
    ''' Column names of dt_config; code uses the member names through ToString, not the numbers.
    ''' </summary>
    Public Enum ConfigColumnsEnum
        config_name = 0
        config_value = 1
    End Enum

    ''' <summary>
    ''' Each member's ToString text is the config_name stored in the table. Renaming a member
    ''' orphans its existing row, and the getter then recreates it with the default.
    ''' </summary>
    Public Enum ConfigNameEnum
        LogFolder = 0
        PictureFolder = 1
        PictureFormat = 2
        PictureQuality = 3
        RecordFolder = 4
        RecordFormat = 5
        RecordMode = 6
        RecordDuration = 7
        RecordOverwrite = 8
        AutoLogin = 9
        RememberUid = 10
        RememberPwd = 11

        CurrentLangID = 12

        DORTELINVersion = 13
        LastUpgrade = 14
    End Enum

    ''' <summary>
    ''' Single in-memory copy of dt_config with config_name as primary key. Getters and setters only
    ''' edit this table; SaveConfig persists it and RestoreConfig replaces it.
    ''' </summary>
    Private m_ConfigDT As DataTable

    Public Property LogFolder As String
        Get
            ' An empty value, or a folder that ExistsDirectory reports as missing, is replaced
            ' with StartupPath\Data\Logs. A stored folder that has since been removed therefore
            ' falls back to the default on the next read.
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.LogFolder.ToString)) Then
                SetConfigValue(ConfigNameEnum.LogFolder.ToString, Application.StartupPath & "\Data\Logs")
            End If
            If Not SysUtility.modUtility.ExistsDirectory(GetConfigValue(ConfigNameEnum.LogFolder.ToString)) Then
                SetConfigValue(ConfigNameEnum.LogFolder.ToString, Application.StartupPath & "\Data\Logs")
            End If
            Return GetConfigValue(ConfigNameEnum.LogFolder.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.LogFolder.ToString, value)
        End Set
    End Property

    Public Property PictureFolder As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.PictureFolder.ToString)) Then
                SetConfigValue(ConfigNameEnum.PictureFolder.ToString, Application.StartupPath & "\Data\Pictures")
            End If
            If Not SysUtility.modUtility.ExistsDirectory(GetConfigValue(ConfigNameEnum.PictureFolder.ToString)) Then
                SetConfigValue(ConfigNameEnum.PictureFolder.ToString, Application.StartupPath & "\Data\Pictures")
            End If
            Return GetConfigValue(ConfigNameEnum.PictureFolder.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.PictureFolder.ToString, value)
        End Set
    End Property

    Public Property PictureFormat As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.PictureFormat.ToString)) Then
                SetConfigValue(ConfigNameEnum.PictureFormat.ToString, "JPG")
            End If
            Return GetConfigValue(ConfigNameEnum.PictureFormat.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.PictureFormat.ToString, value)
        End Set
    End Property

    Public Property PictureQuality As Integer
        Get
            ' The stored text is converted implicitly to Integer on return, so the default "0"
            ' reads back as 0.
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.PictureQuality.ToString)) Then
                SetConfigValue(ConfigNameEnum.PictureQuality.ToString, "0")
            End If
            Return GetConfigValue(ConfigNameEnum.PictureQuality.ToString)
        End Get
        Set(ByVal value As Integer)
            SetConfigValue(ConfigNameEnum.PictureQuality.ToString, value)
        End Set
    End Property

    Public Property RecordFolder As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.RecordFolder.ToString)) Then
                SetConfigValue(ConfigNameEnum.RecordFolder.ToString, Application.StartupPath & "\Data\Records")
            End If
            If Not SysUtility.modUtility.ExistsDirectory(GetConfigValue(ConfigNameEnum.RecordFolder.ToString)) Then
                SetConfigValue(ConfigNameEnum.RecordFolder.ToString, Application.StartupPath & "\Data\Records")
            End If
            Return GetConfigValue(ConfigNameEnum.RecordFolder.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.RecordFolder.ToString, value)
        End Set
    End Property

    Public Property RecordFormat As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.RecordFormat.ToString)) Then
                SetConfigValue(ConfigNameEnum.RecordFormat.ToString, "MP4")
            End If
            Return GetConfigValue(ConfigNameEnum.RecordFormat.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.RecordFormat.ToString, value)
        End Set
    End Property

    Public Property RecordMode As Integer
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.RecordMode.ToString)) Then
                ' Str(0) yields " 0" with a leading space for the sign. Integer conversion ignores
                ' the space, so this reads back as 0.
                SetConfigValue(ConfigNameEnum.RecordMode.ToString, Str(0))
            End If
            Return GetConfigValue(ConfigNameEnum.RecordMode.ToString)
        End Get
        Set(ByVal value As Integer)
            SetConfigValue(ConfigNameEnum.RecordMode.ToString, value)
        End Set
    End Property

    ''' <summary>
    ''' The valid range depends on RecordMode, which is read on every get and may itself write its
    ''' default first. The setter stores any value; the range is enforced on the next read.
    ''' Switching RecordMode therefore reclamps the duration the next time it is read.
    ''' </summary>
    Public Property RecordDuration As Long
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.RecordDuration.ToString)) Then
                ' No stored value: mode 0 gets 2048*1024*400 = 838,860,800, and any other mode
                ' gets 300.
                If RecordMode = 0 Then
                    SetConfigValue(ConfigNameEnum.RecordDuration.ToString, Str(2048 * 1024 * 400))
                Else
                    SetConfigValue(ConfigNameEnum.RecordDuration.ToString, Str(300))
                End If
            Else
                Dim v As Long = GetConfigValue(ConfigNameEnum.RecordDuration.ToString)
                ' Mode 0 keeps values of at least 10*1024*1024 = 10,485,760. For example, a stored
                ' 5,000,000 is replaced by 200*1024*1024 = 209,715,200, which is not the same as
                ' the empty-value default above.
                If RecordMode = 0 Then
                    If v < 10 * 1024 * 1024 Then
                        SetConfigValue(ConfigNameEnum.RecordDuration.ToString, Str(200 * 1024 * 1024))
                    End If
                Else
                    ' Other modes cap the value at 300. For example, a stored 600 becomes " 300"
                    ' and reads back as 300, while 120 is kept as is.
                    If v > 300 Then
                        SetConfigValue(ConfigNameEnum.RecordDuration.ToString, Str(300))
                    End If
                End If
            End If
            Return GetConfigValue(ConfigNameEnum.RecordDuration.ToString)
        End Get
        Set(ByVal value As Long)
            SetConfigValue(ConfigNameEnum.RecordDuration.ToString, value)
        End Set
    End Property

    Public Property RecordOverwrite As Integer
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.RecordOverwrite.ToString)) Then
                ' The Integer 1 is converted implicitly to "1" because SetConfigValue takes a
                ' String.
                SetConfigValue(ConfigNameEnum.RecordOverwrite.ToString, 1)
            End If
            Return GetConfigValue(ConfigNameEnum.RecordOverwrite.ToString)
        End Get
        Set(ByVal value As Integer)
            SetConfigValue(ConfigNameEnum.RecordOverwrite.ToString, value)
        End Set
    End Property

    Public Property AutoLogin As Boolean
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.AutoLogin.ToString)) Then
                SetConfigValue(ConfigNameEnum.AutoLogin.ToString, Str(0))
            End If
            ' True only when the stored text is exactly "1". The default written above is " 0", so
            ' it reads False.
            Return GetConfigValue(ConfigNameEnum.AutoLogin.ToString) = CStr(1)
        End Get
        Set(ByVal value As Boolean)
            ' Stored as "1" or "0", matching the comparison in the getter.
            SetConfigValue(ConfigNameEnum.AutoLogin.ToString, IIf(value, CStr(1), CStr(0)))
        End Set
    End Property

    Public Property RememberUid As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.RememberUid.ToString)) Then
                ' Writing "" over an empty value changes nothing when the row exists. Its effect
                ' is to add the row when none is present, so it is saved with the table.
                SetConfigValue(ConfigNameEnum.RememberUid.ToString, "")
            End If
            Return GetConfigValue(ConfigNameEnum.RememberUid.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.RememberUid.ToString, value)
        End Set
    End Property

    Public Property RememberPwd As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.RememberPwd.ToString)) Then
                SetConfigValue(ConfigNameEnum.RememberPwd.ToString, "")
            End If
            Return GetConfigValue(ConfigNameEnum.RememberPwd.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.RememberPwd.ToString, value)
        End Set
    End Property

    Public Property CurrentLangID As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.CurrentLangID.ToString)) Then
                SetConfigValue(ConfigNameEnum.CurrentLangID.ToString, "0")
            End If
            Return GetConfigValue(ConfigNameEnum.CurrentLangID.ToString)
        End Get
        Set(ByVal value As String)
            SetConfigValue(ConfigNameEnum.CurrentLangID.ToString, value)
        End Set
    End Property

    Public Property DORTELINVersion As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.DORTELINVersion.ToString)) Then
                SetConfigValue(ConfigNameEnum.DORTELINVersion.ToString, "1.0.0.0")
            End If
            Return GetConfigValue(ConfigNameEnum.DORTELINVersion.ToString)
        End Get
        Set(value As String)
            SetConfigValue(ConfigNameEnum.DORTELINVersion.ToString, value)
        End Set
    End Property

    Public Property LastUpgrade As String
        Get
            If String.IsNullOrEmpty(GetConfigValue(ConfigNameEnum.LastUpgrade.ToString)) Then
                ' Default is a string of eight zeros, returned as text; the getter does no date
                ' parsing.
                SetConfigValue(ConfigNameEnum.LastUpgrade.ToString, "00000000")
            End If
            Return GetConfigValue(ConfigNameEnum.LastUpgrade.ToString)
        End Get
        Set(value As String)
            SetConfigValue(ConfigNameEnum.LastUpgrade.ToString, value)
        End Set
    End Property

    Public Sub New()
        Call Init()
    End Sub

    Private Sub Init()
        Call LoadConfig()
    End Sub

    ''' <summary>
    ''' Any failure shows the exception source and message in a message box and then rethrows. A
    ''' ClsConfig cannot be constructed without a readable dt_config.
    ''' </summary>
    Private Sub LoadConfig()
        Try
            Dim keys(0) As DataColumn
            Dim ds As DataSet
            Dim sql As String

            sql = "select * from dt_config"
            ds = G_DBWorker.GetDataSet(sql)
            m_ConfigDT = ds.Tables(0)
            m_ConfigDT.TableName = "dt_config"
            ' Making config_name the primary key makes the table reject a second row with the same
            ' name. SetConfigValue's lookup-before-add depends on this.
            keys(0) = m_ConfigDT.Columns(ConfigColumnsEnum.config_name.ToString)
            m_ConfigDT.PrimaryKey = keys
        Catch ex As Exception
            MsgBox(ex.Source & vbCrLf & ex.Message, vbOKOnly, G_MSG_TITLE)
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Finds the row through a Select filter. The name comes from enum member names, which contain
    ''' no quotes, so it is not escaped. A missing row returns String.Empty, which every getter
    ''' treats as "use the default".
    ''' </summary>
    Private Function GetConfigValue(ByVal configName As String) As String
        Dim drs() As DataRow
        drs = m_ConfigDT.Select(ConfigColumnsEnum.config_name.ToString & "='" & configName & "'")
        If drs.Count > 0 Then
            Return drs(0).Item(ConfigColumnsEnum.config_value.ToString)
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Find-or-create. An existing row gets its value overwritten; otherwise a new row is added
    ''' with the name first and then filled with the value. Callers never need to check existence.
    ''' </summary>
    Private Sub SetConfigValue(ByVal configName As String, ByVal configValue As String)
        Dim dr As DataRow
        Dim drs() As DataRow
        drs = m_ConfigDT.Select(ConfigColumnsEnum.config_name.ToString & "='" & configName & "'")
        If drs.Count > 0 Then
            dr = drs(0)
        Else
            dr = m_ConfigDT.NewRow
            dr.Item(ConfigColumnsEnum.config_name.ToString) = configName
            m_ConfigDT.Rows.Add(dr)
        End If
        dr.Item(ConfigColumnsEnum.config_value.ToString) = configValue
    End Sub

    ''' <summary>
    ''' Pushes all pending row additions and edits in m_ConfigDT through G_DBWorker.UpdateTable. Any
    ''' exception is swallowed and reported only as False.
    ''' </summary>
    Public Function SaveConfig() As Boolean
        Try
            G_DBWorker.UpdateTable(m_ConfigDT)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function BackupConfig(ByVal backDir As String) As Boolean
        Dim ret As Boolean
        ' The file is named after TableName, so a backup goes to backDir\dt_config.json and
        ' overwrites an earlier backup in the same folder when WriteToFile replaces files.
        Dim json As String = SysDBLib.ModDBLib.DataTableToJson(m_ConfigDT.TableName, m_ConfigDT)
        ret = SysUtility.modUtility.WriteToFile(backDir & "\" & m_ConfigDT.TableName & ".json", json)

        Return ret
    End Function

    Public Function RestoreConfig(ByVal backFile As String) As Boolean
        Try
            Dim json As String = SysUtility.modUtility.ReadFromFile(backFile)
            Dim dt As DataTable = SysDBLib.ModDBLib.JsonToDataTable(json)
            ' The database insert must succeed before the in-memory table is swapped. On False or
            ' an exception, the current m_ConfigDT stays in use.
            If Not G_DBWorker.InsertTable(dt, True) Then
                Return False
            End If
            ' From here on, properties read and write the table rebuilt from JSON rather than the
            ' one loaded from the database.
            m_ConfigDT = dt
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
