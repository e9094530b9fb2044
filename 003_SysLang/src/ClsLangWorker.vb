Imports System.Collections.ObjectModel
Imports SysDBLib

''' <summary>
''' Opens the language database and loads its languages, units and dictionary into ModLang's
''' tables; texts are then looked up through GetUnit(...).GetUnit(...).GetText.
''' </summary>
Public Class ClsLangWorker
    Public Const LANGS_TABLE As String = "langs"
    Public Const UNITS_TABLE As String = "units"
    Public Const DICTS_TABLE As String = "dicts"

    Public Sub New(ByVal dbPath As String)
        G_DBWorker = New ClsDBWorker(dbPath)
        G_Langs = LoadTable(LANGS_TABLE, LangColumnsEnum.lang_id.ToString())
        G_Units = LoadTable(UNITS_TABLE, UnitColumnsEnum.unit_id.ToString())
        G_Dicts = LoadTable(DICTS_TABLE, DictColumnsEnum.lang_id.ToString(), DictColumnsEnum.unit_id.ToString())
        G_LangsDelete = G_Langs.Clone()
        G_UnitsDelete = G_Units.Clone()
        G_DictsDelete = G_Dicts.Clone()
    End Sub

    ''' <summary>
    ''' The table with its primary key set; names compare case-insensitively, as the callers write
    ''' unit names in mixed case.
    ''' </summary>
    Private Function LoadTable(ByVal tableName As String, ParamArray keys() As String) As DataTable
        Dim dt = G_DBWorker.GetDataSet("select * from " & tableName).Tables(0)
        dt.TableName = tableName
        dt.CaseSensitive = False
        dt.PrimaryKey = keys.Select(Function(k) dt.Columns(k)).ToArray()
        Return dt
    End Function

    Public Property CurrentLangID As Integer
        Get
            Return G_CurrentLangID
        End Get
        Set(value As Integer)
            G_CurrentLangID = value
        End Set
    End Property

    ''' <summary>
    ''' A top-level unit, i.e. a child of the root unit 0; Nothing when there is none.
    ''' </summary>
    Public Function GetUnit(ByVal unitName As String) As ClsLangUnit
        Dim root As New ClsLangUnit
        root.UnitID = 0
        Return root.GetUnit(unitName)
    End Function

    Public Function GetLangs() As Collection(Of ClsLang)
        Dim langs As New Collection(Of ClsLang)
        For Each dr As DataRow In G_Langs.Select("", LangColumnsEnum.lang_id.ToString())
            Dim l As New ClsLang
            l.LangID = dr(LangColumnsEnum.lang_id.ToString())
            l.LangName = DBText(dr(LangColumnsEnum.lang_name.ToString()))
            l.LangDesc = DBText(dr(LangColumnsEnum.lang_desc.ToString()))
            langs.Add(l)
        Next
        Return langs
    End Function

    Private Shared Function DBText(ByVal value As Object) As String
        Return If(IsDBNull(value), "", CStr(value))
    End Function
End Class
