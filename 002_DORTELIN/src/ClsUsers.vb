Imports SysUtility.clsUtility
Imports SysDBLib.ModDBLib
Imports System.Data

Public Class ClsUsers
#Region "Types"
    Public Class UserInfo
        Public UserID As Integer
        Public Username As String
        Public Password As String
        Public Question As String
        Public Answer As String
    End Class
    ''' <summary>
    ''' Member names are used through ToString as dt_users column names.
    ''' </summary>
    Public Enum UserDataColumnsEnum
        user_id
        user_name
        user_pwd
        user_ques
        user_ans
    End Enum
#End Region
    ''' <summary>
    ''' Public and settable, so callers can read or replace the table directly. It has user_id as
    ''' its primary key, and every lookup here uses Select on it.
    ''' </summary>
    Public Property UsersDT As DataTable

    Public Property CurrentLoginUser As UserInfo

    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        InitUsersDataTable()
    End Sub

    Private Sub InitUsersDataTable()
        Dim arrKeys(0) As DataColumn
        UsersDT = G_DBWorker.GetDataSet("select * from dt_users").Tables(0)
        UsersDT.TableName = "dt_users"
        arrKeys(0) = UsersDT.Columns(UserDataColumnsEnum.user_id.ToString)
        UsersDT.PrimaryKey = arrKeys
    End Sub

    ''' <summary>
    ''' A UserID of -1 marks a new user, and any other value returns False. The new ID is the
    ''' smallest unused value counting up from 0; for example, with IDs 0, 1 and 3 present, the loop
    ''' stops at 2.
    ''' </summary>
    Public Function AddUser(userinfo As UserInfo) As Boolean
        If userinfo.UserID = -1 Then
            Dim vUserID As Integer = 0
            While UsersDT.Select("user_id =" & vUserID).Length > 0
                vUserID += 1
            End While

            Dim dr As DataRow = UsersDT.NewRow
            dr.Item(UserDataColumnsEnum.user_id.ToString) = vUserID
            ' Name and password are stored Base64-encoded, while the question and answer are
            ' stored as given.
            dr.Item(UserDataColumnsEnum.user_name.ToString) = StrToBase64Str(userinfo.Username)
            dr.Item(UserDataColumnsEnum.user_pwd.ToString) = StrToBase64Str(userinfo.Password)
            dr.Item(UserDataColumnsEnum.user_ques.ToString) = userinfo.Question
            dr.Item(UserDataColumnsEnum.user_ans.ToString) = userinfo.Answer
            ' The database insert comes first, and the row joins UsersDT only on success, so the
            ' table keeps matching the database.
            If G_DBWorker.InsertRow(dr) Then
                UsersDT.Rows.Add(dr)
                Return True
            Else
                Return False
            End If
        Else ' have a user already
            Return False
        End If

    End Function

    Public Function UpdateUser(userinfo As UserInfo) As Boolean
        If Not userinfo.UserID = -1 Then
            Dim frs As DataRow() = UsersDT.Select("user_id =" & userinfo.UserID)
            If frs.Length > 0 Then
                Dim dr As DataRow = frs(0)
                ' Snapshot of the row so it can be put back if the database update fails.
                Dim oldValues As Object() = dr.ItemArray
                dr.Item(UserDataColumnsEnum.user_name.ToString) = StrToBase64Str(userinfo.Username)
                dr.Item(UserDataColumnsEnum.user_pwd.ToString) = StrToBase64Str(userinfo.Password)
                dr.Item(UserDataColumnsEnum.user_ques.ToString) = userinfo.Question
                dr.Item(UserDataColumnsEnum.user_ans.ToString) = userinfo.Answer

                If G_DBWorker.UpdateRow(dr) Then
                    Return True
                Else
                    ' Restores the old values so the table keeps what the database still holds.
                    dr.ItemArray = oldValues
                    Return False
                End If
            Else
                Return False
            End If
        Else ' no user
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns False for a UserID of -1 or for an ID not in the table.
    ''' </summary>
    Public Function DeleteUser(userinfo As UserInfo) As Boolean
        If Not userinfo.UserID = -1 Then
            Dim frs As DataRow() = UsersDT.Select("user_id =" & userinfo.UserID)
            If frs.Length > 0 Then
                Dim dr As DataRow = frs(0)
                ' The row's name and password are overwritten with the encoded caller values
                ' before DeleteRow. If the delete fails, those values stay in the table row.
                dr.Item(UserDataColumnsEnum.user_name.ToString) = StrToBase64Str(userinfo.Username)
                dr.Item(UserDataColumnsEnum.user_pwd.ToString) = StrToBase64Str(userinfo.Password)
                If G_DBWorker.DeleteRow(dr) Then
                    ' The row is removed only after the database delete succeeds, so it never
                    ' shows as Deleted and GetUserCount stays accurate.
                    UsersDT.Rows.Remove(dr)
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else ' no user
            Return False
        End If
    End Function

    Public Function GetUserInfo(username As String) As UserInfo
        ' Matches on the encoded form because names are stored that way. Only the first match is
        ' used.
        Dim frs As DataRow() = UsersDT.Select("user_name ='" & StrToBase64Str(username) & "'")
        If frs.Length > 0 Then
            Dim dr As DataRow = frs(0)
            Dim user As New UserInfo
            ' Each column passes through DBStr2Disp before conversion; the name and password are
            ' then decoded back to plain text.
            user.UserID = DBStr2Disp(dr.Item(UserDataColumnsEnum.user_id.ToString))
            user.Username = Base64ToStr(DBStr2Disp(dr.Item(UserDataColumnsEnum.user_name.ToString)))
            user.Password = Base64ToStr(DBStr2Disp(dr.Item(UserDataColumnsEnum.user_pwd.ToString)))
            user.Question = DBStr2Disp(dr.Item(UserDataColumnsEnum.user_ques.ToString))
            user.Answer = DBStr2Disp(dr.Item(UserDataColumnsEnum.user_ans.ToString))
            Return user
        Else
            Return Nothing
        End If
    End Function

    Public Function GetUserID(username As String) As Integer
        Dim user As UserInfo = GetUserInfo(username)
        ' -1 is the same value AddUser uses for a user that does not exist yet.
        If user Is Nothing Then Return -1
        Return user.UserID
    End Function

    Public Function GetUserCount() As Integer
        Return UsersDT.Rows.Count
    End Function

    Public Function ContainsUsername(username As String) As Boolean
        ' Compares against the encoded name, exactly as GetUserInfo does.
        Dim frs As DataRow() = UsersDT.Select("user_name ='" & StrToBase64Str(username) & "'")
        If frs.Length > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
