Imports System.Data
Imports System.Data.OleDb
Public Class ClsDBUsers
    ''' <summary>
    ''' Cached copy of the dt_users table, loaded once in the constructor. Every lookup and edit in
    ''' this class works on it rather than querying again, so it reflects only changes made through
    ''' this instance.
    ''' </summary>
    Dim _UsersDT As DataTable
    Public Property UsersDT() As DataTable
        Get
            Return _UsersDT
        End Get
        Set(ByVal value As DataTable)
            _UsersDT = value
        End Set
    End Property
    Dim _CurrentLoginUser As DBUserInfo
    Public Property CurrentLoginUser() As DBUserInfo
        Get
            Return _CurrentLoginUser
        End Get
        Set(ByVal value As DBUserInfo)
            _CurrentLoginUser = value
        End Set
    End Property
    ''' <summary>
    ''' The member names are used, through ToString, as the column names of dt_users. The numeric
    ''' values are never read in this class.
    ''' </summary>
    Public Enum UserDataColumnsEnum
        user_id = 0
        user_name
        user_pwd
        user_ques
        user_ans
    End Enum
    Public Sub New()
        Init()
    End Sub
    Private Sub Init()
        InitUsersDataTable()
    End Sub

    ''' <summary>
    ''' Loads every user row and makes user_id the primary key, so adding a second row with an
    ''' existing id would raise a constraint error.
    ''' </summary>
    Private Sub InitUsersDataTable()
        Dim columns(0) As DataColumn
        UsersDT = G_DBWorker.GetDataSet("select * from dt_users").Tables(0)
        UsersDT.TableName = "dt_users"
        columns(0) = UsersDT.Columns(UserDataColumnsEnum.user_id.ToString)
        UsersDT.PrimaryKey = columns
    End Sub
    ''' <summary>
    ''' Only a DBUserInfo whose UserID is -1 is treated as new. Any other id returns False without
    ''' touching the database.
    ''' </summary>
    Public Function AddUser(userinfo As DBUserInfo) As Boolean
        If userinfo.UserID = -1 Then
            ' Picks the smallest free non-negative id by probing upward. For example, with ids 0,
            ' 1 and 3 stored, it tests 0, 1 and then 2, and uses 2.
            Dim i = 0
            While UsersDT.Select("user_id =" & i).Length > 0
                i = i + 1
            End While
            Dim row As DataRow = UsersDT.NewRow
            row(UserDataColumnsEnum.user_id.ToString) = i
            ' Name and password are stored Base64 encoded, which is why the lookups below encode
            ' the search name before comparing.
            row(UserDataColumnsEnum.user_name.ToString) = SysUtility.clsUtility.StrToBase64Str(userinfo.Username)
            row(UserDataColumnsEnum.user_pwd.ToString) = SysUtility.clsUtility.StrToBase64Str(userinfo.Password)
            row(UserDataColumnsEnum.user_ques.ToString) = userinfo.Question
            row(UserDataColumnsEnum.user_ans.ToString) = userinfo.Answer
            ' The row joins the cached table only after the database insert succeeds.
            ' AcceptChanges then marks it Unchanged, so the cache holds no pending edit for it.
            If G_DBWorker.InsertRow(row) Then
                UsersDT.Rows.Add(row)
                row.AcceptChanges()
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function
    Public Function UpdateUser(userinfo As DBUserInfo) As Boolean
        If userinfo.UserID <> -1 Then
            Dim rows() As DataRow
            rows = UsersDT.Select("user_id =" & userinfo.UserID)
            If rows.Length > 0 Then
                Dim row As DataRow = rows(0)
                ' Snapshot of the values before editing. It is restored below if the database
                ' update fails, so the cached row keeps what it held before the call.
                Dim oldValues As Object() = row.ItemArray
                row(UserDataColumnsEnum.user_name.ToString) = SysUtility.clsUtility.StrToBase64Str(userinfo.Username)
                row(UserDataColumnsEnum.user_pwd.ToString) = SysUtility.clsUtility.StrToBase64Str(userinfo.Password)
                row(UserDataColumnsEnum.user_ques.ToString) = userinfo.Question
                row(UserDataColumnsEnum.user_ans.ToString) = userinfo.Answer
                If G_DBWorker.UpdateRow(row) Then
                    Return True
                Else
                    row.ItemArray = oldValues
                    Return False
                End If
            Else
                Return False
            End If
        End If
        Return False
    End Function
    Public Function DeleteUser(userinfo As DBUserInfo) As Boolean
        If userinfo.UserID <> -1 Then
            Dim rows() As DataRow
            rows = UsersDT.Select("user_id =" & userinfo.UserID)
            If rows.Length > 0 Then
                Dim row As DataRow = rows(0)
                row(UserDataColumnsEnum.user_name.ToString) = SysUtility.clsUtility.StrToBase64Str(userinfo.Username)
                row(UserDataColumnsEnum.user_pwd.ToString) = SysUtility.clsUtility.StrToBase64Str(userinfo.Password)
                ' The cached row is removed only when the database delete succeeds; on failure it
                ' stays in the table.
                If G_DBWorker.DeleteRow(row) Then
                    UsersDT.Rows.Remove(row)
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Matches on the encoded name and takes the first hit. The stored name and password are
    ''' decoded back to plain text, while the question and answer are read as stored. Returns
    ''' Nothing when no row matches.
    ''' </summary>
    Public Function GetUserInfo(username As String) As DBUserInfo
        Dim rows() As DataRow
        rows = UsersDT.Select("user_name ='" + SysUtility.clsUtility.StrToBase64Str(username) + "'")
        If rows.Length > 0 Then
            Dim row As DataRow = rows(0)
            Dim userinfo As New DBUserInfo
            With userinfo
                .UserID = SysUtility.clsUtility.DBStr2Disp(row(UserDataColumnsEnum.user_id.ToString))
                .Username = SysUtility.clsUtility.Base64ToStr(SysUtility.clsUtility.DBStr2Disp(row(UserDataColumnsEnum.user_name.ToString)))
                .Password = SysUtility.clsUtility.Base64ToStr(SysUtility.clsUtility.DBStr2Disp(row(UserDataColumnsEnum.user_pwd.ToString)))
                .Question = SysUtility.clsUtility.DBStr2Disp(row(UserDataColumnsEnum.user_ques.ToString))
                .Answer = SysUtility.clsUtility.DBStr2Disp(row(UserDataColumnsEnum.user_ans.ToString))
            End With
            Return userinfo
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns -1 for an unknown name, the same marker AddUser expects for a user that is not yet
    ''' stored.
    ''' </summary>
    Public Function GetUserID(username As String) As Integer
        Dim info As DBUserInfo = GetUserInfo(username)
        If info Is Nothing Then Return -1
        Return info.UserID
    End Function
    Public Function GetUserCount() As Integer
        Return UsersDT.Rows.Count()
    End Function
    Public Function ContainsUsername(username As String) As Boolean
        Dim rows() As DataRow
        rows = UsersDT.Select("user_name ='" + SysUtility.clsUtility.StrToBase64Str(username) + "'")
        If rows.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Plain holder passed into and out of this class. A UserID of -1 means not yet stored, which
    ''' AddUser requires and UpdateUser and DeleteUser reject.
    ''' </summary>
    Public Class DBUserInfo
        Public UserID As Integer
        Public Username As String
        Public Password As String
        Public Question As String
        Public Answer As String
    End Class
End Class
