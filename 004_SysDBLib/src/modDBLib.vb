' Helpers for building a connection string and for moving DataTable contents to and from XML text
' and a JSON-like text. DataTableToJson and JsonToDataTable form a pair. The writer swaps commas
' and colons inside values for their full-width forms and adds an index field, so the reader can
' split rows on plain "," and ":", restore the characters and drop index again. The XML writer
' produces one element per row named after the table, which XMLToDataTable reads back through
' DataSet.ReadXml.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Xml

Public Module ModDBLib

    ''' <summary>
    ''' 連線方式
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ConnectModeEnum
        Access2007
        [MSSQL]
        [SQLite]
    End Enum

    ''' <summary>
    ''' 取得連線字串
    ''' </summary>
    ''' <param name="server"></param>
    ''' <param name="uid"></param>
    ''' <param name="pwd"></param>
    ''' <param name="database"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetConnectionString(ByVal server As String, ByVal uid As String, ByVal pwd As String, ByVal database As String) As String
        ' Joins the four values as key=value pairs separated by semicolons, e.g. server S, uid u,
        ' pwd p and database D give "SERVER=S;uid=u;pwd=p;database=D".
        GetConnectionString = "SERVER=" & server & ";uid=" & uid & ";pwd=" & pwd & ";database=" & database
    End Function

    ''' <summary>
    ''' DataTable轉XML
    ''' </summary>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DataTableToXML(ByVal dt As DataTable) As String
        Try
            Dim str As New StringBuilder
            str.AppendLine("<?xml version=""1.0"" encoding=""UTF-8"" ?>")
            str.AppendLine("<DataTable>")
            For r As Integer = 0 To dt.Rows.Count - 1
                ' Each row becomes an element named after the table, holding one child element per
                ' column that contains the value's text.
                str.AppendLine("<" + dt.TableName + ">")
                For c As Integer = 0 To dt.Columns.Count - 1
                    str.AppendLine("<" & dt.Columns(c).ColumnName & ">" & dt.Rows(r)(c) & "</" & dt.Columns(c).ColumnName & ">")
                Next
                str.AppendLine("</" + dt.TableName + ">")
            Next
            str.AppendLine("</DataTable>")

            Return str.ToString
        Catch ex As Exception
            ' Any failure yields an empty string instead of partial XML.
            Return String.Empty
        Finally

        End Try
    End Function

    ''' <summary>
    ''' XML轉DataTable
    ''' </summary>
    ''' <param name="xmlData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function XMLToDataTable(ByVal xmlData As String) As DataTable
        If (Not String.IsNullOrEmpty(xmlData)) Then
            Dim xsr As StringReader = Nothing
            Dim xrt As XmlTextReader = Nothing
            Try
                Dim ds As New DataSet
                xsr = New StringReader(xmlData)
                xrt = New XmlTextReader(xsr)
                ' DTDs are refused, so a document that declares one fails to load and Nothing is
                ' returned.
                xrt.DtdProcessing = DtdProcessing.Prohibit
                ds.ReadXml(xrt)
                ' Only the first table that ReadXml infers is returned.
                Dim dt As DataTable = ds.Tables(0)

                Return dt
            Catch ex As Exception
                Return Nothing
            Finally
                If (Not xrt Is Nothing) Then
                    xrt.Close()
                    xsr.Close()
                    xsr.Dispose()
                End If
            End Try
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Json轉DataTable
    ''' </summary>
    ''' <param name="strJson"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function JsonToDataTable(ByVal strJson As String) As DataTable
        ' Matches the text after the first "{" up to ":[". For example, {"T":[ gives "T" with its
        ' quotes, which the next line removes.
        Dim patternTableName As Regex = New Regex("(?<={)[^:]+(?=:\[)", RegexOptions.IgnoreCase)
        Dim patternRows As Regex
        Dim tableName As String = patternTableName.Match(strJson).Value
        tableName = tableName.Replace("""", "")
        Dim dt As DataTable = Nothing
        ' Keeps only the text between the first "[" and the first "]" after it, which holds all
        ' the row objects.
        strJson = strJson.Substring(strJson.IndexOf("[") + 1)
        strJson = strJson.Substring(0, strJson.IndexOf("]"))

        ' Each match is the body of one {...} object; its fields are split on "," and each field
        ' on ":".
        patternRows = New Regex("(?<={)[^}]+(?=})")
        Dim mcRow As MatchCollection = patternRows.Matches(strJson)
        For j As Integer = 0 To mcRow.Count - 1
            Dim strRow As String = mcRow(j).Value
            Dim strRows = strRow.Split(",")

            Dim dr As DataRow
            '產生DataTable的Columns，判斷是否為第一筆資料再產生欄位
            If (dt Is Nothing) Then
                dt = New DataTable()
                dt.TableName = tableName
                '產生Columns
                For Each rowData In strRows
                    Dim dc As New DataColumn()
                    Dim strRowValue() = rowData.Split(":")
                    dc.ColumnName = strRowValue(0).ToString()
                    dt.Columns.Add(dc)
                Next
                dt.AcceptChanges()
            End If
            '產生Rows
            dr = dt.NewRow
            For k As Integer = 0 To strRows.Length - 1
                ' Takes the text after the first ":", trims it, restores the full-width comma and
                ' colon and strips the quotes. Example: field B:"x，y" gives x,y.
                dr(k) = strRows(k).Split(":")(1).Trim().Replace("，", ",").Replace("：", ":").Replace("""", "")
            Next
            dt.Rows.Add(dr)
            dt.AcceptChanges()
        Next

        '移除index欄
        If (dt IsNot Nothing AndAlso dt.Columns.Contains("index")) Then
            dt.Columns.Remove("index")
        End If

        Return dt
    End Function

    ''' <summary>
    ''' DataTable轉Json
    ''' </summary>
    ''' <param name="TableName"></param>
    ''' <param name="dt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DataTableToJson(ByVal TableName As String, ByVal dt As DataTable) As String
        ' A missing or empty table gives "" rather than an empty array.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            Return ""
        End If

        Dim jsonName As String = TableName

        Dim Json As New StringBuilder()
        Json.Append("{")
        Json.Append(Convert.ToString("""") & jsonName & """:[")

        Dim dict As New Hashtable()

        For i As Integer = 0 To dt.Columns.Count - 1
            dict.Add(i, dt.Columns(i).ColumnName.Trim())
        Next

        For i As Integer = 0 To dt.Rows.Count - 1
            If i <> 0 Then
                Json.Append(",")
            End If
            Json.Append("{")
            For j As Integer = 0 To dt.Columns.Count - 1
                ' Keys are written unquoted and values quoted, with commas and colons swapped for
                ' full-width forms and CRLF turned into <br />. Example: table T with columns A
                ' and B and one row ("x,y","1") gives {"T":[{A:"x，y",B:"1",index:0}]}.
                Json.Append(dict(j).ToString() & ":" & """" & dt.Rows(i)(j).ToString().Replace(",", "，").Replace(":", "：").Replace(vbCrLf, "<br />") & """,")
            Next
            Json.Append("index:" + i.ToString())
            Json.Append("}")
        Next
        Json.Append("]}")
        Return Json.ToString()
    End Function

End Module
