' Models one node in a tree of named text units, where each node is a row of the shared G_Units
' table and rows link to their parent through parent_unit_id. Instances hold only UnitID and
' ParentUnitID. The name is read from and written to the row on each access, and per-language text
' goes through ClsLangDict keyed by this UnitID. Deleting a unit copies its rows into
' G_UnitsDelete and G_DictsDelete before removing them from the live tables.
Imports System.Collections.ObjectModel
Public Class ClsLangUnit
    Public Property UnitID As Integer
    Public Property ParentUnitID As Integer
    Public Property UnitName As String
        Get
            ' The name comes from the first row whose unit_id matches. A UnitID with no row yields
            ' an empty string.
            Dim units = G_Units.Select(UnitColumnsEnum.unit_id.ToString() & "=" & UnitID)
            If (units.Count > 0) Then
                Return units(0)(UnitColumnsEnum.unit_name.ToString())
            Else
                Return ""
            End If
        End Get

        Set(value As String)
            ' Setting a name for a UnitID that has no row changes nothing.
            Dim units = G_Units.Select(UnitColumnsEnum.unit_id.ToString() & "=" & UnitID)
            If (units.Count > 0) Then
                units(0)(UnitColumnsEnum.unit_name.ToString()) = value

            End If
        End Set
    End Property
    Public Function ContainsUnitID(unitid As Integer) As Boolean
        Dim units = G_Units.Select(UnitColumnsEnum.unit_id.ToString() & "=" & unitid)
        If (units.Count > 0) Then
            Return True
        End If
        Return False
    End Function

    Public Function ContainsUnitName(parentunitid As Integer, unitname As String) As Boolean

        ' Single quotes are doubled so the name stays one literal inside the filter expression.
        ' The match is limited to one parent, so equal names under different parents are allowed.
        Dim units = G_Units.Select(UnitColumnsEnum.unit_name.ToString() & "='" & Replace(unitname, "'", "''") & "' and " & UnitColumnsEnum.parent_unit_id.ToString() & "=" & parentunitid)
        If (units.Count > 0) Then
            Return True
        End If
        Return False
    End Function

    Public Function GetUnits() As Collection(Of ClsLangUnit)
        Dim units As New Collection(Of ClsLangUnit)
        ' Only direct children are returned. Each new object carries IDs only, and its name is
        ' read from the row when UnitName is used.
        Dim sqlunits = G_Units.Select(UnitColumnsEnum.parent_unit_id.ToString() & "=" & UnitID)
        For Each dr As DataRow In sqlunits
            Dim u As New ClsLangUnit
            u.UnitID = dr(UnitColumnsEnum.unit_id.ToString())
            u.ParentUnitID = dr(UnitColumnsEnum.parent_unit_id.ToString())
            units.Add(u)
        Next
        Return units
    End Function

    Public Function GetUnit(ByVal unitName As String) As ClsLangUnit
        ' The name is upper-cased before matching, and only children of this unit are searched. If
        ' several rows match, the first one wins.
        Dim sqlunits = G_Units.Select(UnitColumnsEnum.unit_name.ToString() & "='" & Replace(UCase(unitName), "'", "''") & "' and " & UnitColumnsEnum.parent_unit_id.ToString() & "=" & UnitID)
        If (sqlunits.Count > 0) Then
            Dim u As New ClsLangUnit
            u.UnitID = sqlunits(0)(UnitColumnsEnum.unit_id.ToString())
            u.ParentUnitID = sqlunits(0)(UnitColumnsEnum.parent_unit_id.ToString())
            Return u
        Else
            Return Nothing
        End If

    End Function

    Public Function GetText() As String
        Dim d As New ClsLangDict
        d.UnitID = UnitID
        d.LangID = G_CurrentLangID
        Return d.GetText()
    End Function

    Public Function AddUnit(ByVal unitName As String) As ClsLangUnit
        ' Counts up from 1 to the smallest unused ID anywhere in G_Units. For example, with IDs 1,
        ' 2 and 4 present it picks 3.
        Dim newUnitId = 1
        While ContainsUnitID(newUnitId)
            newUnitId += 1
        End While
        ' A name already used under this unit returns Nothing and adds no row.
        If (ContainsUnitName(UnitID, unitName)) Then
            Return Nothing
        End If
        Dim newUnit As New ClsLangUnit


        Dim dr = G_Units.NewRow
        dr(UnitColumnsEnum.unit_id.ToString()) = newUnitId
        dr(UnitColumnsEnum.unit_name.ToString()) = unitName
        dr(UnitColumnsEnum.parent_unit_id.ToString()) = UnitID
        G_Units.Rows.Add(dr)

        newUnit.UnitID = newUnitId
        newUnit.ParentUnitID = UnitID
        Return newUnit
    End Function

    Public Function AddUnit() As ClsLangUnit
        Dim newUnit As New ClsLangUnit
        ' Tries UnitName, then UnitName1, UnitName2 and so on, until a name is free under this
        ' unit.
        Dim newUnitName = "UnitName"
        Dim i = 0
        While (ContainsUnitName(UnitID, newUnitName))
            i += 1
            newUnitName = "UnitName" & i
        End While
        Return AddUnit(newUnitName)
    End Function

    Public Function DeleteUnit() As Boolean
        Dim sqlName = G_Units.Select(UnitColumnsEnum.unit_id.ToString() & "=" & UnitID)
        If (sqlName.Count > 0) Then
            ' Children are removed first, recursively, so their rows are recorded before this
            ' unit's row goes.
            For Each u In GetUnits()
                u.DeleteUnit()
            Next
            Dim drs = G_Dicts.Select(DictColumnsEnum.unit_id.ToString() & "=" & UnitID)
            For Each dr In drs
                ' A dictionary row is copied only if G_DictsDelete has no row for the same unit
                ' and language yet, which keeps one entry per pair.
                If (G_DictsDelete.Select(DictColumnsEnum.unit_id.ToString() & "=" & UnitID & " and " & DictColumnsEnum.lang_id.ToString() & "=" & dr(DictColumnsEnum.lang_id.ToString())).Count <= 0) Then
                    G_DictsDelete.Rows.Add(dr.ItemArray)
                End If
                G_Dicts.Rows.Remove(dr)
            Next
            ' The unit row is recorded at most once per unit_id, even if it was deleted before.
            If (G_UnitsDelete.Select(UnitColumnsEnum.unit_id.ToString() & "=" & UnitID).Count <= 0) Then
                G_UnitsDelete.Rows.Add(sqlName(0).ItemArray)
            End If
            G_Units.Rows.Remove(sqlName(0))
            Return True
        End If
        ' Returns False when no row holds this UnitID, for example when the unit is already
        ' removed.
        Return False
    End Function

    Public Function GetDictText(ByVal langid As Integer) As String
        Dim d As New ClsLangDict
        d.LangID = langid
        d.UnitID = UnitID
        Return d.GetText()
    End Function

    Public Function SetDictText(ByVal langid As Integer, ByVal dicttext As String) As Boolean
        Dim d As New ClsLangDict
        d.LangID = langid
        d.UnitID = UnitID
        Return d.SetText(dicttext)
    End Function

End Class
