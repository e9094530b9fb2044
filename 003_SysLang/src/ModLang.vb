' Holds the module-wide state the language classes share: the database worker, the live language,
' unit and dictionary tables with their delete-record counterparts, and the current language ID.
Imports SysDBLib
Public Module ModLang
    Public G_DBWorker As ClsDBWorker
    Public G_Langs As DataTable
    Public G_Units As DataTable
    Public G_Dicts As DataTable
    Public G_LangsDelete As DataTable
    Public G_UnitsDelete As DataTable
    Public G_DictsDelete As DataTable
    Public G_CurrentLangID As Integer
    ''' <summary>
    ''' Member names are used through ToString as the column names in row access and filter
    ''' expressions.
    ''' </summary>
    Enum DictColumnsEnum
        lang_id
        unit_id
        dict_text
    End Enum
    Enum UnitColumnsEnum
        unit_id
        unit_name
        parent_unit_id
    End Enum
    Public Enum LangEnum
        EN = 0
        CN_S = 1
    End Enum
    Enum LangColumnsEnum
        lang_id
        lang_name
        lang_desc
    End Enum

End Module
