Imports System.IO
Imports SysDBLib
Imports SysLang
Imports SysUtility
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The assembly-wide attribute above runs these tests one at a time. Each test works in its own new
''' folder, so files from other tests or earlier runs never meet.
''' </summary>
Public Class BaseLibTests

    ''' <summary>
    ''' A GUID in "N" format is 32 hex digits with no dashes, so every call gives a fresh folder
    ''' under the temp path. Nothing here deletes it afterwards.
    ''' </summary>
    Private Shared Function NewFolder() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "dortelin-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    <Fact>
    Public Sub DatabaseIsCreatedScriptedQueriedAndChanged()
        Dim db = Path.Combine(NewFolder(), "data.db")
        Dim wk As New ClsDBWorker()
        Assert.True(wk.CreateDB(db))
        Assert.True(wk.ConnectionDB(db))
        Assert.Equal(0, wk.ExecuteNonQuery("create table t(id integer primary key, name text not null default '')"))
        ' A select on the empty table returns its columns but no rows and no key. Rows.Find needs
        ' PrimaryKey set, and the table is named "t" to match the database table before it is
        ' handed to UpdateTable.
        Dim dt = wk.GetDataSet("select * from t").Tables(0)
        dt.TableName = "t"
        dt.PrimaryKey = {dt.Columns("id")}
        dt.Rows.Add(1, "one")
        dt.Rows.Add(2, "two")
        ' The first UpdateTable must insert both added rows. The second must send a change for row
        ' 1 and a delete for row 2, leaving exactly one row named "uno".
        Assert.True(wk.UpdateTable(dt))
        dt.Rows.Find(1)("name") = "uno"
        dt.Rows.Find(2).Delete()
        Assert.True(wk.UpdateTable(dt))
        Dim back = wk.GetDataSet("select * from t").Tables(0)
        Assert.Equal(1, back.Rows.Count)
        Assert.Equal("uno", back.Rows(0)("name"))
        Assert.True(wk.CloseDB())
    End Sub

    <Fact>
    Public Sub TextIsLookedUpInBothLanguages()
        Dim db = Path.Combine(NewFolder(), "lang.db")
        Dim wk As New ClsDBWorker()
        wk.CreateDB(db)
        wk.ConnectionDB(db)
        ' One call runs several statements. Unit 2 ("confirm") sits under unit 1 ("commons"), and
        ' dicts holds its text once for lang 0 (EN) and once for lang 1 (CN_S).
        wk.ExecuteNonQuery("create table langs(lang_id integer primary key, lang_name text, lang_desc text);" &
                           "create table units(unit_id integer primary key, unit_name text, parent_unit_id integer);" &
                           "create table dicts(lang_id integer, unit_id integer, dict_text text, primary key(lang_id, unit_id));" &
                           "insert into langs values(1,'CN_S','简体中文'),(0,'EN','English');" &
                           "insert into units values(1,'commons',0),(2,'confirm',1);" &
                           "insert into dicts values(0,2,'OK'),(1,2,'确定');")
        wk.CloseDB()

        Dim lang As New ClsLangWorker(db)
        ' English is expected first even though the Chinese row was inserted first.
        Assert.Equal({"English", "简体中文"}, lang.GetLangs().Select(Function(l) l.LangDesc).ToArray())
        lang.CurrentLangID = ModLang.LangEnum.EN
        ' Unit names match whatever their case: "Commons" and "CONFIRM" find the lowercase rows.
        Assert.Equal("OK", lang.GetUnit("Commons").GetUnit("CONFIRM").GetText())
        lang.CurrentLangID = ModLang.LangEnum.CN_S
        Assert.Equal("确定", lang.GetUnit("commons").GetUnit("confirm").GetText())
        Assert.Null(lang.GetUnit("commons").GetUnit("missing"))
    End Sub

    <Fact>
    Public Sub LogLineIsWrittenFromSeveralThreads()
        Dim dir = NewFolder()
        ClsLog.InitLog(Path.Combine(dir, "Logs"), "app")
        Parallel.For(0, 20, Sub(i) ClsLog.WriteLog("line " & i))
        Dim lines = File.ReadAllLines(Path.Combine(dir, "Logs", "app.log"))
        Assert.Equal(20, lines.Length)
        Assert.Contains(lines, Function(l) l.EndsWith(" line 7"))
    End Sub

    <Fact>
    Public Sub DateTimeAndBase64ConversionsRoundTrip()
        Dim d = New Date(2026, 3, 4, 5, 6, 7)
        Assert.Equal("20260304050607", clsUtility.Date2yyyyMMddHHmmss(d))
        Assert.Equal(d, clsUtility.yyyyMMddHHmmss2Date("20260304050607"))
        Assert.Equal("2026/03/04", clsUtility.yyyyMMdd2DateDisplay(clsUtility.Date2yyyyMMdd(d)))
        Assert.Equal("05:06:07", clsUtility.HHmmss2TimeDisplay(clsUtility.Date2HHmmss(d)))
        ' "010101" is 1 hour, 1 minute and 1 second, which is 3600 + 60 + 1 = 3661.
        Assert.Equal(3600 + 60 + 1, clsUtility.HHmmss2Seconds("010101"))
        ' 90061 = 86400 (one day) + 3661, shown as days.hours:minutes:seconds.
        Assert.Equal("1.01:01:01", clsUtility.SecondsToDDHHMMSS(90061))
        Assert.Equal("管理员 admin", clsUtility.Base64ToStr(clsUtility.StrToBase64Str("管理员 admin")))
        Assert.Equal("", clsUtility.DBStr2Disp(DBNull.Value))
        Dim shown = clsUtility.NumberFormat("1234.5", 2)
        ' Formatting an already formatted value must leave it unchanged.
        Assert.Equal(shown, clsUtility.NumberFormat(shown, 2))
    End Sub
End Class
