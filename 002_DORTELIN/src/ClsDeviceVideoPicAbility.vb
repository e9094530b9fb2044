' Turns a device's video-picture capability XML into a channel number and an OSD capability object
' that callers read through two read-only properties. The constructor stores the XML, creates the
' OSD holder with its defaults and then parses, so all values are fixed by the time it returns.
' Parsing walks a fixed element path: the VideoPicAbility root, then its channelNO and OSD
' children, then the OSD child elements. Each recognised element sets a flag, a number, a min/max
' pair or a de-duplicated list on the nested ClsVideoPicAbilityOSD. Elements that are not
' recognised, or that sit at any other depth, are ignored.
Imports System.Xml
Public Class ClsDeviceVideoPicAbility
    ''' <summary>
    ''' Raw XML kept from the constructor; AnalysisVideoPicAbility reads it from here rather than
    ''' taking a parameter.
    ''' </summary>
    Private m_OrigXML
    Private m_OSD As ClsVideoPicAbilityOSD
    Public ReadOnly Property OSD() As ClsVideoPicAbilityOSD
        Get
            Return m_OSD
        End Get
    End Property
    ''' <summary>
    ''' The OSD holder is created before any parsing, so OSD is never Nothing, even when xml is null
    ''' or empty. In that case nothing is parsed, ChannelNo keeps the Integer default 0 and every
    ''' OSD member keeps its initializer.
    ''' </summary>
    Public Sub New(ByVal xml As String)
        m_OrigXML = xml
        m_OSD = New ClsVideoPicAbilityOSD
        If Not String.IsNullOrEmpty(xml) Then
            Me.AnalysisVideoPicAbility()
        End If
    End Sub
    ''' <summary>
    ''' ChannelNo is 0 when no channelNO element was parsed and -1 when one was present but its text
    ''' was not numeric.
    ''' </summary>
    Private m_ChannelNo As Integer
    Public ReadOnly Property ChannelNo() As Integer
        Get
            Return m_ChannelNo
        End Get
    End Property
    ''' <summary>
    ''' Every name check upper-cases both sides, so "OSD", "osd" and "Osd" all match. Only direct
    ''' children are examined at each level. When an element repeats, scalar values are overwritten
    ''' by the later one, while lists keep gathering new entries.
    ''' </summary>
    Private Sub AnalysisVideoPicAbility()
        Dim xmlDoc As New XmlDocument
        xmlDoc.LoadXml(m_OrigXML)
        ' The document's ChildNodes can include the XML declaration and comments, so only the node
        ' whose name matches is entered.
        For Each xmlNode As XmlNode In xmlDoc.ChildNodes
            If UCase(xmlNode.Name) = UCase("VideoPicAbility") Then
                For Each xmlSubNode As XmlNode In xmlNode.ChildNodes
                    If UCase(xmlSubNode.Name) = UCase("channelNO") Then
                        ' IsNumeric decides between the two results: text "3" gives 3, while "abc"
                        ' gives -1 instead of being passed to CInt.
                        If IsNumeric(xmlSubNode.InnerText) Then
                            m_ChannelNo = CInt(xmlSubNode.InnerText)
                        Else
                            m_ChannelNo = -1
                        End If
                    ElseIf UCase(xmlSubNode.Name) = UCase("OSD") Then
                        For Each xmlOSDNode As XmlNode In xmlSubNode.ChildNodes
                            If UCase(xmlOSDNode.Name) = UCase("ChannelName") Then
                                ' ChannelName and Week report support through a nested "enabled"
                                ' child. Their flags are only ever set to True here, so a missing
                                ' child or any text other than "true" leaves the default False.
                                For Each xmlSub2Node As XmlNode In xmlOSDNode.ChildNodes
                                    If UCase(xmlSub2Node.Name) = UCase("enabled") Then
                                        If UCase(xmlSub2Node.InnerText) = UCase("true") Then
                                            m_OSD.IsSupportChannelName = True
                                        End If
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("Week") Then
                                For Each xmlSub2Node As XmlNode In xmlOSDNode.ChildNodes
                                    If UCase(xmlSub2Node.Name) = UCase("enabled") Then
                                        If UCase(xmlSub2Node.InnerText) = UCase("true") Then
                                            m_OSD.IsSupportWeek = True
                                        End If
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("OSDColorRGB") Then
                                ' Unlike ChannelName and Week, OSDColorRGB and OSDMilliSecond
                                ' carry "true" directly as the element's own text.
                                If UCase(xmlOSDNode.InnerText) = UCase("true") Then
                                    m_OSD.IsSupportOSDColorRGB = True
                                End If
                            ElseIf UCase(xmlOSDNode.Name) = UCase("OSDMilliSecond") Then
                                If UCase(xmlOSDNode.InnerText) = UCase("true") Then
                                    m_OSD.IsSupportOSDMilliSecond = True
                                End If
                            ElseIf UCase(xmlOSDNode.Name) = UCase("OSDCharactersNum") Then
                                ' When the text is not numeric, OSDCharactersNum stays at its
                                ' default of -1.
                                If IsNumeric(xmlOSDNode.InnerText) Then
                                    m_OSD.OSDCharactersNum = CInt(xmlOSDNode.InnerText)
                                End If
                            ElseIf UCase(xmlOSDNode.Name) = UCase("OSDType") Then
                                ' The opt attribute is a comma-separated list. Each entry is
                                ' trimmed and added only if it is not already present, so "a, b,a"
                                ' yields ["a", "b"] in order of first appearance.
                                For Each strOSDType As String In Split(xmlOSDNode.Attributes("opt").Value, ",")
                                    If Not m_OSD.OSDTypes.Contains(Trim(strOSDType)) Then
                                        m_OSD.OSDTypes.Add(Trim(strOSDType))
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("OSDAttrib") Then
                                For Each strOSDAttrib As String In Split(xmlOSDNode.Attributes("opt").Value, ",")
                                    ' Integer lists are de-duplicated after CInt conversion, so
                                    ' duplicates are compared by value: "1, 01,2" yields [1, 2].
                                    If Not m_OSD.OSDAttribs.Contains(CInt(Trim(strOSDAttrib))) Then
                                        m_OSD.OSDAttribs.Add(CInt(Trim(strOSDAttrib)))
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("OSDHourType") Then
                                For Each strOSDHourType As String In Split(xmlOSDNode.Attributes("opt").Value, ",")
                                    If Not m_OSD.OSDHourTypes.Contains(Trim(strOSDHourType)) Then
                                        m_OSD.OSDHourTypes.Add(Trim(strOSDHourType))
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("FontSize") Then
                                For Each strFontSize As String In Split(xmlOSDNode.Attributes("opt").Value, ",")
                                    If Not m_OSD.FontSizeList.Contains(Trim(strFontSize)) Then
                                        m_OSD.FontSizeList.Add(Trim(strFontSize))
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("OSDColorType") Then
                                For Each strColorType As String In Split(xmlOSDNode.Attributes("opt").Value, ",")
                                    ' Colour types are de-duplicated by number in the same way as
                                    ' OSDAttribs.
                                    If Not m_OSD.OSDColorTypes.Contains(CInt(Trim(strColorType))) Then
                                        m_OSD.OSDColorTypes.Add(CInt(Trim(strColorType)))
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("alignment") Then
                                For Each strAlignment As String In Split(xmlOSDNode.Attributes("opt").Value, ",")
                                    If Not m_OSD.Alignments.Contains(Trim(strAlignment)) Then
                                        m_OSD.Alignments.Add(Trim(strAlignment))
                                    End If
                                Next
                            ElseIf UCase(xmlOSDNode.Name) = UCase("ChannelNumOverlySize") Then
                                ' Both bounds come straight from the min and max attributes, with
                                ' no numeric check before conversion.
                                m_OSD.ChannelNumOverlySizeMin = CInt(xmlOSDNode.Attributes("min").Value)
                                m_OSD.ChannelNumOverlySizeMax = CInt(xmlOSDNode.Attributes("max").Value)
                            ElseIf UCase(xmlOSDNode.Name) = UCase("boundary") Then
                                ' Each bound is checked on its own, so min="2" max="x" sets
                                ' BoundaryMin to 2 and leaves BoundaryMax at -1. The two
                                ' text-number ranges below follow the same pattern.
                                If IsNumeric(xmlOSDNode.Attributes("min").Value) Then
                                    m_OSD.BoundaryMin = CInt(xmlOSDNode.Attributes("min").Value)
                                End If
                                If IsNumeric(xmlOSDNode.Attributes("max").Value) Then
                                    m_OSD.BoundaryMax = CInt(xmlOSDNode.Attributes("max").Value)
                                End If
                            ElseIf UCase(xmlOSDNode.Name) = UCase("lowRightTextNumber") Then
                                If IsNumeric(xmlOSDNode.Attributes("min").Value) Then
                                    m_OSD.LowRightTextNumberMin = CInt(xmlOSDNode.Attributes("min").Value)
                                End If
                                If IsNumeric(xmlOSDNode.Attributes("max").Value) Then
                                    m_OSD.LowRightTextNumberMax = CInt(xmlOSDNode.Attributes("max").Value)
                                End If
                            ElseIf UCase(xmlOSDNode.Name) = UCase("lowLeftTextNumber") Then
                                If IsNumeric(xmlOSDNode.Attributes("min").Value) Then
                                    m_OSD.LowLeftTextNumberMin = CInt(xmlOSDNode.Attributes("min").Value)
                                End If
                                If IsNumeric(xmlOSDNode.Attributes("max").Value) Then
                                    m_OSD.LowLeftTextNumberMax = CInt(xmlOSDNode.Attributes("max").Value)
                                End If
                            ElseIf UCase(xmlOSDNode.Name) = UCase("boudaryOptionShow") Then
                                ' The name is matched exactly as spelled here, apart from case, so
                                ' the XML element must use this same spelling.
                                For Each strBoudary As String In Split(xmlOSDNode.Attributes("opt").Value, ",")
                                    If Not m_OSD.BoudaryOptionShowList.Contains(Trim(strBoudary)) Then
                                        m_OSD.BoudaryOptionShowList.Add(Trim(strBoudary))
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Holds what a device reports about OSD support. Flags default to False, numbers default to -1
    ''' when the device reports no value, and lists start empty. Each list is created per instance
    ''' through As New, so separate parsers never share list contents.
    ''' </summary>
    Public Class ClsVideoPicAbilityOSD
        Public Property IsSupportChannelName As Boolean = False
        Public Property IsSupportWeek As Boolean = False
        Public Property IsSupportOSDColorRGB As Boolean = False
        Public Property IsSupportOSDMilliSecond As Boolean = False
        Public Property OSDCharactersNum As Integer = -1
        Public Property ChannelNumOverlySizeMax As Integer = -1
        Public Property ChannelNumOverlySizeMin As Integer = -1
        Public Property BoundaryMax As Integer = -1
        Public Property BoundaryMin As Integer = -1
        Public Property LowRightTextNumberMax As Integer = -1
        Public Property LowRightTextNumberMin As Integer = -1
        Public Property LowLeftTextNumberMax As Integer = -1
        Public Property LowLeftTextNumberMin As Integer = -1
        Public Property OSDTypes As New List(Of String)
        Public Property OSDAttribs As New List(Of Integer)
        Public Property OSDHourTypes As New List(Of String)
        Public Property FontSizeList As New List(Of String)
        Public Property OSDColorTypes As New List(Of Integer)
        Public Property Alignments As New List(Of String)
        Public Property BoudaryOptionShowList As New List(Of String)
        ''' <summary>
        ''' The constructor does nothing extra; all defaults come from the property initializers
        ''' above.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class
End Class
