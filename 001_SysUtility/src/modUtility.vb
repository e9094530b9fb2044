Imports System.IO
Imports System.Text
Imports System.Xml

''' <summary>
''' File, folder, disk and XML helpers that the data classes and screens call unqualified.
''' </summary>
Public Module modUtility

    Public Function ExistsFile(ByVal path As String) As Boolean
        Return File.Exists(path)
    End Function

    Public Function ExistsDirectory(ByVal path As String) As Boolean
        Return Directory.Exists(path)
    End Function

    Public Function DeleteFile(ByVal path As String) As Boolean
        Try
            If File.Exists(path) Then File.Delete(path)
            Return True
        Catch ex As Exception
            ClsLog.WriteLog("DeleteFile " & path & " Exception:" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The whole UTF-8 text of the file, or "" when it cannot be read.
    ''' </summary>
    Public Function ReadFromFile(ByVal path As String) As String
        Try
            Return File.ReadAllText(path, Encoding.UTF8)
        Catch ex As Exception
            ClsLog.WriteLog("ReadFromFile " & path & " Exception:" & ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Writes the text as UTF-8, making the folder first.
    ''' </summary>
    Public Function WriteToFile(ByVal path As String, ByVal text As String) As Boolean
        Try
            Dim dir = System.IO.Path.GetDirectoryName(path)
            If Not String.IsNullOrEmpty(dir) Then Directory.CreateDirectory(dir)
            File.WriteAllText(path, text, Encoding.UTF8)
            Return True
        Catch ex As Exception
            ClsLog.WriteLog("WriteToFile " & path & " Exception:" & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The text of the first element with that local name below the nodes, "" when there is none.
    ''' </summary>
    Public Function GetNodeText(ByVal nodes As XmlNodeList, ByVal name As String) As String
        For Each node As XmlNode In nodes
            If node.NodeType = XmlNodeType.Element Then
                If node.LocalName = name Then Return node.InnerText
                Dim text = GetNodeText(node.ChildNodes, name)
                If text <> "" Then Return text
            End If
        Next
        Return ""
    End Function

    Private Function GetDrive(ByVal path As String) As DriveInfo
        Return New DriveInfo(System.IO.Path.GetPathRoot(System.IO.Path.GetFullPath(path)))
    End Function

    ''' <summary>
    ''' Bytes of the disk that holds the path.
    ''' </summary>
    Public Function GetTotalDiskSize(ByVal path As String) As Long
        Return GetDrive(path).TotalSize
    End Function

    Public Function GetFreeDiskSize(ByVal path As String) As Long
        Return GetDrive(path).AvailableFreeSpace
    End Function

    Public Function GetUsedDiskSpace(ByVal path As String) As Long
        Dim drive = GetDrive(path)
        Return drive.TotalSize - drive.TotalFreeSpace
    End Function

    ''' <summary>
    ''' A size as text, e.g. 13207024435 gives "12.3 GB".
    ''' </summary>
    Public Function StrFormatByteSize64(ByVal size As Long) As String
        Dim units() As String = {"bytes", "KB", "MB", "GB", "TB", "PB"}
        If size < 1024 Then Return size & " " & units(0)
        Dim value As Double = size
        Dim i = 0
        While value >= 1024 AndAlso i < units.Length - 1
            value /= 1024
            i += 1
        End While
        Return value.ToString(If(value < 10, "0.00", If(value < 100, "0.0", "0"))) & " " & units(i)
    End Function

End Module
