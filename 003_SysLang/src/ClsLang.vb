''' <summary>
''' One language of the language database.
''' </summary>
Public Class ClsLang
    Public Property LangID As Integer
    Public Property LangName As String
    Public Property LangDesc As String
End Class
