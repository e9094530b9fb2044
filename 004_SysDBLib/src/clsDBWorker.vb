' Wraps one SQLite connection and turns DataTable rows and column descriptions into SQL statements
' run on it. ConnectionDB or the file-name constructor must run first, because it sets the shared
' connection and factory that every other method uses. CreateDB only makes an empty file and does
' not open it. The row methods build statements with @p0, @p1… placeholders and pass the values to
' the private ExecuteNonQuery overload, which names parameters in the same order. InsertTable and
' UpdateTable wrap the row methods in one transaction and roll back when any of them returns
' False, since failures come back as False or -1 rather than as exceptions.
Imports System.Data.Common
Imports System.IO

''' <summary>
''' 資料庫操作
''' </summary>
''' <remarks></remarks>
Public Class ClsDBWorker

    ''' <summary>
    ''' Kept after ConnectionDB so that GetDataSet can create a data adapter from the same provider
    ''' as the connection.
    ''' </summary>
    Private m_Factory As DbProviderFactory
    ''' <summary>
    ''' The single open connection shared by every command, transaction and query here; it stays
    ''' Nothing until ConnectionDB succeeds.
    ''' </summary>
    Private m_CN As DbConnection

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Opens the database right away; a failed open only shows a message and leaves the object
    ''' unconnected.
    ''' </summary>
    Public Sub New(ByVal dbFileName As String)
        Me.New()
        ConnectionDB(dbFileName)
    End Sub

    ''' <summary>
    ''' 建立資料庫連線
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConnectionDB(ByVal dbFileName As String) As Boolean
        Try
            '建立資料庫連線
            m_Factory = System.Data.SQLite.SQLiteFactory.Instance
            m_CN = m_Factory.CreateConnection()
            ' The file name goes straight into the connection string, e.g. data.db gives "Data
            ' Source=data.db".
            m_CN.ConnectionString = "Data Source=" & dbFileName
            m_CN.Open()

            Return True
        Catch ex As System.Data.SQLite.SQLiteException
            ' Errors are shown in a message box titled with the current method's name and reported
            ' as False instead of being thrown.
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return False
        End Try
    End Function

    '關閉連線
    Public Function CloseDB() As Boolean
        Try
            m_CN.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' 建立資料庫檔案
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateDB(ByVal dbFileName As String) As Boolean
        ' An existing file is never overwritten; the caller gets False and must still call
        ' ConnectionDB to use it.
        If System.IO.File.Exists(dbFileName) Then
            Return False
        End If

        System.Data.SQLite.SQLiteConnection.CreateFile(dbFileName)

        Return True
    End Function

    ''' <summary>
    ''' 執行SQL語法
    ''' </summary>
    ''' <param name="cmdText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ExecuteNonQuery(ByVal cmdText As String) As Integer
        ' Any failure, including having no connection yet, is reported as -1, which every caller
        ' here treats as failure.
        Try
            Using m_Cmd = m_CN.CreateCommand()

                m_Cmd.CommandText = cmdText
                Return m_Cmd.ExecuteNonQuery()
            End Using

        Catch ex As DbException
            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' 執行帶參數的SQL語法(參數名稱依序為@p0、@p1...)
    ''' </summary>
    ''' <param name="cmdText"></param>
    ''' <param name="values"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ExecuteNonQuery(ByVal cmdText As String, ByVal values As List(Of Object)) As Integer
        Try
            Using m_Cmd = m_CN.CreateCommand()

                m_Cmd.CommandText = cmdText
                ' Each name is taken from the parameter count before the add, so the n-th value
                ' becomes @p(n-1). This matches the placeholders that the row methods number from
                ' m_Values.Count.
                For Each value As Object In values
                    Dim m_Param = m_Cmd.CreateParameter()
                    m_Param.ParameterName = "@p" & m_Cmd.Parameters.Count
                    m_Param.Value = value
                    m_Cmd.Parameters.Add(m_Param)
                Next
                Return m_Cmd.ExecuteNonQuery()
            End Using

        Catch ex As DbException
            Return -1
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' 建立表格
    ''' </summary>
    ''' <param name="tableName">表格名稱</param>
    ''' <param name="columns">建立表格欄位紀錄(DBColumnProperty帶入欄位)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateTable(ByVal tableName As String, ParamArray columns() As DBColumnProperty) As Boolean
        Try
            ' With no columns nothing is run and the result is still True.
            If columns.Length > 0 Then
                '建立欄位
                Dim m_SQL As String = "create table " & tableName & " ("
                For Each column In columns
                    m_SQL = m_SQL & column.ColumnName
                    Select Case column.ColumnType
                        ' Enum member names are written as the SQL type, and only the two
                        ' character types get a size. Example: Name VARCHAR size 20 and Age INT
                        ' give "create table T (Name VARCHAR(20),Age INT)".
                        Case DBColumnTypeEnum.DBCHAR, DBColumnTypeEnum.VARCHAR
                            m_SQL = m_SQL & " " & column.ColumnType.ToString & "(" & CStr(column.ColumnSize) & "),"
                        Case Else
                            m_SQL = m_SQL & " " & column.ColumnType.ToString & ","
                    End Select
                Next
                ' Drops the trailing comma left by the last column before closing the list.
                m_SQL = m_SQL.Substring(0, m_SQL.Length - 1) & ")"

                ' A failed statement returns False.
                If ExecuteNonQuery(m_SQL) = -1 Then
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 新增資料表資料
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <param name="replaceRows">True deletes the table's rows first, in the same transaction, so
    ''' a failed insert leaves the old rows in place.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertTable(ByVal dt As DataTable, Optional ByVal replaceRows As Boolean = False) As Boolean
        Dim m_Trans As DbTransaction

        m_Trans = m_CN.BeginTransaction()
        Try
            ' AndAlso skips the delete entirely when replaceRows is False.
            If replaceRows AndAlso ExecuteNonQuery("delete from " & dt.TableName) = -1 Then
                m_Trans.Rollback()
                Return False
            End If
            ' Every row is inserted whatever its RowState. InsertRow reports failure as False, not
            ' as an exception, so a False result rolls back here.
            For Each dr As DataRow In dt.Rows
                If Not InsertRow(dr) Then
                    m_Trans.Rollback()
                    Return False
                End If
            Next dr

            m_Trans.Commit()

            Return True
        Catch ex As Exception
            m_Trans.Rollback()

            Return False
        End Try
    End Function

    ''' <summary>
    ''' 更新資料表
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateTable(ByVal dt As DataTable) As Boolean
        Dim m_Trans As DbTransaction

        m_Trans = m_CN.BeginTransaction()
        Try
            For Each dr As DataRow In dt.Rows
                Dim m_OK As Boolean = True
                ' Unchanged and detached rows keep m_OK True and are skipped.
                Select Case dr.RowState
                    Case DataRowState.Added
                        m_OK = InsertRow(dr)
                    Case DataRowState.Modified
                        m_OK = UpdateRow(dr)
                    Case DataRowState.Deleted
                        m_OK = DeleteRow(dr)
                End Select
                If Not m_OK Then
                    m_Trans.Rollback()
                    Return False
                End If
            Next dr

            m_Trans.Commit()
            ' Row states are reset only after the commit, so after a rollback the table still
            ' holds its pending changes. Deleted rows are removed from dt here.
            dt.AcceptChanges()

            Return True
        Catch ex As Exception
            m_Trans.Rollback()

            Return False
        End Try
    End Function

    ''' <summary>
    ''' 刪除表格內所有資料
    ''' </summary>
    ''' <param name="tableName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function TruncateTable(ByVal tableName As String) As Boolean
        Try
            ' With no where clause, the delete removes every row of the table.
            Dim m_SQL As String = "delete from " & tableName
            ExecuteNonQuery(m_SQL)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 新增資料
    ''' </summary>
    ''' <param name="row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertRow(ByVal row As DataRow) As Boolean
        Try
            Dim m_SQL As String = "insert into " & row.Table.TableName & " ("
            Dim m_SQL_values As String = ""
            Dim m_Values As New List(Of Object)
            ' Every column is inserted, in table order. String columns send the value's text, so a
            ' DBNull becomes an empty string. Example: table T with A (String) and B (Integer)
            ' gives "insert into T (A,B) values (@p0,@p1)" with values {A text, B}.
            For Each col As DataColumn In row.Table.Columns
                m_SQL = m_SQL & col.ColumnName & ","
                Select Case col.DataType
                    Case GetType(String)
                        m_SQL_values = m_SQL_values & "@p" & m_Values.Count & ","
                        m_Values.Add(row(col.ColumnName).ToString())
                    Case Else
                        m_SQL_values = m_SQL_values & "@p" & m_Values.Count & ","
                        m_Values.Add(row(col.ColumnName))
                End Select
            Next
            ' Both lists end in a comma, which is cut before each bracket is closed.
            m_SQL = m_SQL.Substring(0, m_SQL.Length - 1) & ") values ("
            m_SQL = m_SQL & m_SQL_values.Substring(0, m_SQL_values.Length - 1) & ")"

            If ExecuteNonQuery(m_SQL, m_Values) = -1 Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 更新資料
    ''' </summary>
    ''' <param name="row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateRow(ByVal row As DataRow) As Boolean
        Try
            Dim m_SQL As String = "update " & row.Table.TableName & " set "
            Dim m_SQLWhere As String = "1=1"
            Dim olddr As DataRow = row.Table.NewRow
            Dim isFirst As Boolean = False
            Dim m_Values As New List(Of Object)

            ' olddr keeps the current edited values. RejectChanges then puts the original values
            ' back into row, so each column can compare the new value against the original.
            olddr.ItemArray = row.ItemArray
            row.RejectChanges()

            For Each col As DataColumn In row.Table.Columns
                ' Key columns always go into the where clause with their original values, so a
                ' changed key still finds the stored row.
                If row.Table.PrimaryKey.Contains(col) Then
                    Select Case col.DataType
                        Case GetType(String)
                            m_SQLWhere = m_SQLWhere & " and " & col.ColumnName & "=@p" & m_Values.Count
                            m_Values.Add(row(col.ColumnName).ToString())
                            ' A changed column adds a set clause with the new value and writes
                            ' that value back into row, so row ends up with its edited values
                            ' again. Example: key Id 5 unchanged and Name "a"→"b" give "update T
                            ' set Name=@p1 where 1=1 and Id=@p0" with values {5, "b"}.
                            If Not Object.Equals(olddr(col.ColumnName), row(col.ColumnName)) Then
                                isFirst = True
                                m_SQL = m_SQL & col.ColumnName & "=@p" & m_Values.Count & ","
                                m_Values.Add(olddr(col.ColumnName).ToString())
                                row(col.ColumnName) = olddr(col.ColumnName)
                            End If
                        Case Else
                            m_SQLWhere = m_SQLWhere & " and " & col.ColumnName & "=@p" & m_Values.Count
                            m_Values.Add(row(col.ColumnName))
                            If Not Object.Equals(olddr(col.ColumnName), row(col.ColumnName)) Then
                                isFirst = True
                                m_SQL = m_SQL & col.ColumnName & "=@p" & m_Values.Count & ","
                                m_Values.Add(olddr(col.ColumnName))
                                row(col.ColumnName) = olddr(col.ColumnName)
                            End If
                    End Select
                Else
                    Select Case col.DataType
                        Case GetType(String)
                            If Not Object.Equals(olddr(col.ColumnName), row(col.ColumnName)) Then
                                isFirst = True
                                m_SQL = m_SQL & col.ColumnName & "=@p" & m_Values.Count & ","
                                m_Values.Add(olddr(col.ColumnName).ToString())
                                row(col.ColumnName) = olddr(col.ColumnName)
                            End If
                        Case Else
                            If Not Object.Equals(olddr(col.ColumnName), row(col.ColumnName)) Then
                                isFirst = True
                                m_SQL = m_SQL & col.ColumnName & "=@p" & m_Values.Count & ","
                                m_Values.Add(olddr(col.ColumnName))
                                row(col.ColumnName) = olddr(col.ColumnName)
                            End If
                    End Select
                End If
            Next

            ' isFirst is set when any column changed. If nothing changed, no statement runs and
            ' the result is True.
            If isFirst Then
                ' Cuts the trailing comma of the set list.
                m_SQL = m_SQL.Substring(0, m_SQL.Length - 1) & " where "
                m_SQL = m_SQL & m_SQLWhere
                If ExecuteNonQuery(m_SQL, m_Values) = -1 Then
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 刪除資料
    ''' </summary>
    ''' <param name="row"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DeleteRow(ByVal row As DataRow) As Boolean
        Try
            Dim m_SQL As String = "delete from " & row.Table.TableName & " where "
            Dim m_SQLWhere As String = "1=1"
            Dim m_Values As New List(Of Object)
            ' A deleted row has no current version, so its key values are read from the original
            ' version.
            Dim m_Version As DataRowVersion = If(row.RowState = DataRowState.Deleted, DataRowVersion.Original, DataRowVersion.Default)

            ' Only primary key columns form the condition; a table without one leaves just 1=1,
            ' which matches every row.
            For Each pk As DataColumn In row.Table.PrimaryKey
                Select Case pk.DataType
                    Case GetType(String)
                        m_SQLWhere = m_SQLWhere & " and " & pk.ColumnName & "=@p" & m_Values.Count
                        m_Values.Add(row(pk.ColumnName, m_Version).ToString())
                    Case Else
                        m_SQLWhere = m_SQLWhere & " and " & pk.ColumnName & "=@p" & m_Values.Count
                        m_Values.Add(row(pk.ColumnName, m_Version))
                End Select
            Next
            m_SQL = m_SQL & m_SQLWhere

            If ExecuteNonQuery(m_SQL, m_Values) = -1 Then
                Return False
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 查詢資料
    ''' </summary>
    ''' <param name="cmdText"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataSet(ByVal cmdText As String) As DataSet
        Try
            Dim ds As New DataSet
            Dim adp As DbDataAdapter
            Dim cmd As DbCommand

            ' Uses the factory stored by ConnectionDB, so the adapter matches the connection's
            ' provider.
            adp = m_Factory.CreateDataAdapter
            Using adp
                cmd = m_CN.CreateCommand
                Using cmd
                    cmd.CommandText = cmdText
                    adp.SelectCommand = cmd
                    ' Fill adds one table to ds for each result set that cmdText returns.
                    adp.Fill(ds)
                End Using
            End Using

            Return ds
        Catch ex As DbException
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
            ' On failure the message is shown and Nothing is returned, so callers must check for
            ' Nothing.
            Return Nothing
        Catch ex As Exception
            MsgBox(ex.Message, , System.Reflection.MethodInfo.GetCurrentMethod.Name)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' CreateTable writes these member names as the SQL column type.
    ''' </summary>
    Public Enum DBColumnTypeEnum
        [INT]
        [NUMBER]
        [DBCHAR]
        [VARCHAR]
        [TIME]
    End Enum

    ''' <summary>
    ''' Describes one column for CreateTable, which reads only the name, type and size.
    ''' </summary>
    Public Class DBColumnProperty
        Public ColumnName As String
        Public ColumnType As DBColumnTypeEnum
        Public ColumnSize As Long
        Public DefaultValue As String
        Public IsPrimaryKey As Boolean
    End Class

End Class
