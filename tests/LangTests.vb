Imports System.IO
Imports System.Text.RegularExpressions
Imports SysLang
Imports Xunit

''' <summary>
''' Every text the program looks up through G_LangWK must be in the built Data\lang.db in both
''' languages: a missing unit is a NullReferenceException at run time.
''' </summary>
<Collection("SysLang")>
Public Class LangTests

    ''' <summary>
    ''' One of each kind of segment made at run time: preset values, grid column and menu item
    ''' names, weekly plan dates.
    ''' </summary>
    Private Shared ReadOnly RunTimePaths As String() = {
        "commons/preset/0", "commons/preset/1", "commons/preset/300",
        "controls/ctllocalplaybacklist/cdgvlocalplaybacklist/colvideofilepath",
        "controls/ctlsadplist/cdgvsadplist/ezviz_status",
        "controls/ctlstorageplan/cdgvplans/planname", "controls/ctlstorageplan/cdgvplandates/plandate",
        "controls/ctlstorageplan/cdgvactions0/actionorder", "forms/frmmain/cdgvmain/colremarks",
        "controls/ctlmonitorpoints/cmsmonitorpoints/tsmidevinfo",
        "controls/ctlmonitorpoints/cmsmonitorpoints/tsmistreamtype/tsmirealtime/tsmistreamtype2",
        "controls/ctlmonitorpoints/cmsmonitorpoints/tsmistreamtype/tsmidelay/tsmistreamtype1delay",
        "controls/ctlplanactioninfo/lblplandate/week/00000007"}

    ''' <summary>
    ''' This test collects every literal G_LangWK lookup chain in the program's source. It then
    ''' walks each one through the newest built lang.db in both languages and reports all failures
    ''' together.
    ''' </summary>
    <Fact>
    Public Sub EveryLookedUpTextIsInBuiltLangDb()
        ' The test walks up from its output folder until it reaches the folder that holds
        ' 002_DORTELIN.
        Dim root = New DirectoryInfo(AppContext.BaseDirectory)
        While Not Directory.Exists(Path.Combine(root.FullName, "002_DORTELIN"))
            root = root.Parent
        End While
        Dim src = Path.Combine(root.FullName, "002_DORTELIN", "src")
        ' The candidates are the lang.db copied beside the tests plus one under each src\bin
        ' configuration folder. The most recently written file that exists is checked, so a fresh
        ' build wins.
        Dim candidates = {Path.Combine(AppContext.BaseDirectory, "Data", "lang.db")}.ToList()
        If Directory.Exists(Path.Combine(src, "bin")) Then
            candidates.AddRange(Directory.GetDirectories(Path.Combine(src, "bin")).Select(Function(d) Path.Combine(d, "Data", "lang.db")))
        End If
        Dim db = candidates.Where(AddressOf File.Exists).OrderByDescending(AddressOf File.GetLastWriteTimeUtc).FirstOrDefault()
        Assert.True(db IsNot Nothing, "no Data/lang.db: build 002_DORTELIN first")

        ' G_LangWK chains of literal segments only, e.g. G_LangWK.GetUnit("msgs").GetUnit("00007").GetText
        Dim chain As New Regex("G_LangWK(\.GetUnit\(""[^""]*""\))+\.GetText", RegexOptions.IgnoreCase)
        ' The SortedSet drops lookups repeated across files and keeps the failure list in order.
        ' It starts with the run-time paths the regex cannot see.
        Dim paths As New SortedSet(Of String)(RunTimePaths)
        For Each f In Directory.GetFiles(src, "*.vb", SearchOption.AllDirectories)
            For Each m As Match In chain.Matches(File.ReadAllText(f))
                ' Group 1 repeats, so its Captures hold one .GetUnit("x") each. Splitting on the
                ' quote gives the segment at index 1: GetUnit("msgs").GetUnit("00007") becomes
                ' "msgs/00007".
                paths.Add(String.Join("/", m.Groups(1).Captures.Cast(Of Capture).Select(Function(c) c.Value.Split(""""c)(1))))
            Next
        Next
        ' This guards against a wrong src folder, which would find almost nothing and pass
        ' trivially.
        Assert.True(paths.Count > 200, "only " & paths.Count & " lookups found in " & src)

        Dim lang As New ClsLangWorker(db)
        Dim missing As New List(Of String)
        For Each id In {ModLang.LangEnum.EN, ModLang.LangEnum.CN_S}
            lang.CurrentLangID = id
            For Each p In paths
                Dim segs = p.Split("/"c)
                Dim unit = lang.GetUnit(segs(0))
                For Each s In segs.Skip(1)
                    ' Once a segment is missing, unit stays Nothing, so the path is reported
                    ' instead of throwing.
                    If unit IsNot Nothing Then unit = unit.GetUnit(s)
                Next
                ' A unit with empty text counts as missing too.
                If unit Is Nothing OrElse unit.GetText() = "" Then missing.Add(id.ToString() & ": " & p)
            Next
        Next
        Assert.True(missing.Count = 0, "missing in " & db & ":" & vbLf & String.Join(vbLf, missing))
    End Sub
End Class
