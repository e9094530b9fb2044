''' <summary>
''' The text of one unit in one language, read from and written to ModLang's G_Dicts.
''' </summary>
Public Class ClsLangDict
    Public Property LangID As Integer
    Public Property UnitID As Integer

    Private Function FindRow() As DataRow
        Dim drs = G_Dicts.Select(DictColumnsEnum.lang_id.ToString() & "=" & LangID & " and " & DictColumnsEnum.unit_id.ToString() & "=" & UnitID)
        If drs.Count > 0 Then Return drs(0)
        Return Nothing
    End Function

    ''' <summary>
    ''' "" when the unit has no text in this language.
    ''' </summary>
    Public Function GetText() As String
        Dim dr = FindRow()
        If dr Is Nothing OrElse IsDBNull(dr(DictColumnsEnum.dict_text.ToString())) Then Return ""
        Return dr(DictColumnsEnum.dict_text.ToString())
    End Function

    ''' <summary>
    ''' Sets the text, adding the row when the unit has none in this language.
    ''' </summary>
    Public Function SetText(ByVal text As String) As Boolean
        Dim dr = FindRow()
        If dr Is Nothing Then
            dr = G_Dicts.NewRow
            dr(DictColumnsEnum.lang_id.ToString()) = LangID
            dr(DictColumnsEnum.unit_id.ToString()) = UnitID
            dr(DictColumnsEnum.dict_text.ToString()) = text
            G_Dicts.Rows.Add(dr)
        Else
            dr(DictColumnsEnum.dict_text.ToString()) = text
        End If
        Return True
    End Function
End Class
