Imports System.Collections.Generic
Imports System.Data
Imports SysDBLib.ModDBLib
Imports SysUtility.modUtility

Public Class ClsPoints

#Region "Type and class "
    Public Class PointInfo
        Public PointID As Integer
        Public PointName As String
        Public ParentPointID As Integer
    End Class
    ''' <summary>
    ''' Member names are used through ToString as dt_points column names, so renaming one breaks the
    ''' row lookups.
    ''' </summary>
    Public Enum PointDataColumnsEnum
        point_id
        point_name
        parent_point_id
    End Enum
#End Region

#Region "Declare"
    ''' <summary>
    ''' Keyed by point name. LoadPoints keys by PointName, but Add keys by its pointname argument,
    ''' which need not equal point.PointName.
    ''' </summary>
    Private m_Points As Dictionary(Of String, PointInfo)
    Private m_PointsDT As DataTable
    ''' <summary>
    ''' Holds copies of removed rows until SavePoints deletes them in the database. ContainsPointID
    ''' checks it as well, so IDs removed but not yet saved stay taken.
    ''' </summary>
    Private m_PointsDTDelete As DataTable

#End Region

#Region  " Construction and initialization "
    Public Sub New()
        Init()
    End Sub

    Private Sub Init()
        LoadPoints()
    End Sub

    ''' <summary>
    ''' Rebuilds the table and dictionary from the database, discarding unsaved additions, edits and
    ''' pending removals. A duplicate point_name makes Dictionary.Add throw.
    ''' </summary>
    Private Sub LoadPoints()
        Dim arrKeys(0) As DataColumn
        m_PointsDT = G_DBWorker.GetDataSet("select * from dt_points").Tables(0)
        m_PointsDT.TableName = "dt_points"
        arrKeys(0) = m_PointsDT.Columns(PointDataColumnsEnum.point_id.ToString)
        m_PointsDT.PrimaryKey = arrKeys
        ' Clone copies only the schema and key, so the pending-delete table starts empty.
        m_PointsDTDelete = m_PointsDT.Clone()

        m_Points = New Dictionary(Of String, PointInfo)
        Dim vDCRow As DataRow
        Dim vPointName As String
        Dim vPointID As String
        Dim vParentPointID As String


        Dim vPointInfo As PointInfo
        If m_PointsDT IsNot Nothing Then
            For Each vDCRow In m_PointsDT.Rows
                ' Values pass through String variables and are converted to Integer when assigned
                ' to PointID and ParentPointID.
                vPointID = vDCRow.Item(PointDataColumnsEnum.point_id.ToString)
                vPointName = vDCRow.Item(PointDataColumnsEnum.point_name.ToString)
                vParentPointID = vDCRow.Item(PointDataColumnsEnum.parent_point_id.ToString)
                vPointInfo = New PointInfo

                With vPointInfo
                    .PointID = vPointID
                    .PointName = vPointName
                    .ParentPointID = vParentPointID
                End With

                m_Points.Add(vPointName, vPointInfo)
            Next

        End If
    End Sub
#End Region


    Public ReadOnly Property Points As Dictionary(Of String, PointInfo).ValueCollection
        Get
            Return m_Points.Values
        End Get
    End Property


    ''' <summary>
    ''' The getter throws KeyNotFoundException for an unknown name. The setter changes only the
    ''' dictionary, and the row is updated by PointID at the next SavePoints.
    ''' </summary>
    Public Property Points(pointname As String) As PointInfo
        Get
            Return m_Points(pointname)
        End Get
        Set(value As PointInfo)
            m_Points(pointname) = value
        End Set
    End Property

    Public ReadOnly Property PointName(pointid As Integer) As String
        Get
            ' Removed points are no longer in m_PointsDT, so they return String.Empty.
            Dim frs As DataRow() = m_PointsDT.Select("point_id=" & pointid)
            If frs.Count > 0 Then
                Dim dr As DataRow = frs(0)
                Return dr.Item(PointDataColumnsEnum.point_name.ToString)
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Public Function ContainsPointName(pointname As String) As Boolean
        Return m_Points.ContainsKey(pointname)
    End Function

    Public Function ContainsPointID(pointid As Integer) As Boolean
        Dim frs As DataRow() = m_PointsDT.Select("point_id=" & pointid)
        If frs.Count > 0 Then
            Return True
        End If
        frs = m_PointsDTDelete.Select("point_id=" & pointid)
        If frs.Count > 0 Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Rejects a name that is already present. point_id is set before Rows.Add so a duplicate ID
    ''' throws ConstraintException before the dictionary changes. Everything stays in memory until
    ''' SavePoints.
    ''' </summary>
    Public Function Add(pointname As String, point As PointInfo) As Boolean
        If m_Points.ContainsKey(pointname) Then
            Return False
        End If

        Dim dr As DataRow = m_PointsDT.NewRow
        dr.Item(PointDataColumnsEnum.point_id.ToString) = point.PointID
        m_PointsDT.Rows.Add(dr)
        dr.Item(PointDataColumnsEnum.point_name.ToString) = point.PointName
        dr.Item(PointDataColumnsEnum.parent_point_id.ToString) = point.ParentPointID

        m_Points.Add(pointname, point)

        Return True
    End Function

    ''' <summary>
    ''' Names that are not present are ignored, so calling this twice is harmless.
    ''' </summary>
    Public Sub Remove(pointname As String)
        If Not m_Points.ContainsKey(pointname) Then
            Return
        End If
        Dim pointid As Integer = m_Points(pointname).PointID
        Dim frs As DataRow() = m_PointsDT.Select("point_id=" & pointid)
        If frs.Count > 0 Then
            If m_Points.ContainsKey(pointname) Then
                m_Points.Remove(pointname)
            End If
            If m_PointsDTDelete.Select("point_id=" & pointid).Count <= 0 Then
                m_PointsDTDelete.Rows.Add(frs(0).ItemArray)
            End If
            ' Rows.Remove takes the row out of the table entirely instead of marking it Deleted,
            ' so UpdateTable never sees it. The copy queued in m_PointsDTDelete is the only route
            ' to deleting it in the database.
            m_PointsDT.Rows.Remove(frs(0))
        End If
    End Sub



    ''' <summary>
    ''' Copies each PointInfo back into its row by PointID, adding missing rows, then runs the
    ''' pending deletes and writes the table. Everything is inside Try, so any exception returns
    ''' False.
    ''' </summary>
    Public Function SavePoints() As Boolean
        'Insert to table
        'Delete from table
        'point_id, point_name,parent_point_id
        Dim frs As DataRow()
        Dim dr As DataRow
        Try
            For Each pnt As PointInfo In Points
                frs = m_PointsDT.Select("point_id=" & pnt.PointID)
                If frs.Count > 0 Then
                    dr = frs(0)

                Else
                    dr = m_PointsDT.NewRow
                    dr.Item(PointDataColumnsEnum.point_id.ToString) = pnt.PointID
                    m_PointsDT.Rows.Add(dr)
                End If

                dr.Item(PointDataColumnsEnum.point_name.ToString) = pnt.PointName
                dr.Item(PointDataColumnsEnum.parent_point_id.ToString) = pnt.ParentPointID
            Next
            For Each drDelete As DataRow In m_PointsDTDelete.Rows
                G_DBWorker.DeleteRow(drDelete)
            Next
            ' Pending deletes are cleared before UpdateTable, so a failure there still empties the
            ' queue.
            m_PointsDTDelete.Rows.Clear()
            G_DBWorker.UpdateTable(m_PointsDT)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Writes dt_points.json into backDir; for example, backDir "D:\bak" gives
    ''' "D:\bak\dt_points.json".
    ''' </summary>
    Public Function BackupPoints(backDir As String) As Boolean
        Dim vOutput As String = DataTableToJson(m_PointsDT.TableName, m_PointsDT)
        Return WriteToFile(backDir & "\" & m_PointsDT.TableName & ".json", vOutput)
    End Function

    Public Function RestorePoints(backFile As String) As Boolean
        Try
            Dim vInput As String = ReadFromFile(backFile)
            Dim vDT As DataTable = JsonToDataTable(vInput)
            ' Returns False when the insert fails, leaving the in-memory data untouched.
            If Not G_DBWorker.InsertTable(vDT, True) Then
                Return False
            End If
            ' Reloading replaces the table, the dictionary and the pending-delete queue, so
            ' unsaved changes are lost.
            LoadPoints()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
