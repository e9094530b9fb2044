''' <summary>
''' Holds the Data and XML folder paths, both under the startup folder, and the tree node kinds.
''' </summary>
Module ModDataXML

    Public G_DataDirPath As String = Application.StartupPath & "\Data"
    Public G_XMLDirPath As String = Application.StartupPath & "\Data\XML"

    Public Enum TreeNodeTypeEnum
        Point
        Device
        Channel
        VideoStream
        RealTime
        Delay
    End Enum
End Module
