''' <summary>
''' Parses a device's PTZ capability XML into a channel number, a list of supported control types
''' and preset limits, and exposes them through read-only properties. The constructor creates the
''' PTZControl and Preset holders before any parsing. As a result, callers get objects holding -1,
''' empty-string or empty-list defaults when the XML is empty or lacks an element. Non-empty XML is
''' parsed once, in the constructor, by walking the children of the PTZAbility root and matching
''' element names case-insensitively. Malformed XML makes LoadXml throw out of the constructor.
''' </summary>
Public Class ClsDevicePTZAbility
    Private m_OrigXML As Object
    Private m_ChannelNo As Integer

    'PTZControl
    Public Class ClsPTZAbilityPTZControl
        ''' <summary>
        ''' Holds each distinct, trimmed value from the controlType opt lists, in the order first
        ''' seen.
        ''' </summary>
        Public Property ControlTypes As New List(Of String)

    End Class
    Private m_PTZControl As ClsPTZAbilityPTZControl
    Public ReadOnly Property PTZControl As ClsPTZAbilityPTZControl
        Get
            Return m_PTZControl
        End Get
    End Property

    'Preset
    Public Class ClsPTZAbilityPreset
        ''' <summary>
        ''' In each of these integer fields, -1 means the XML supplied no value.
        ''' </summary>
        Public Property PresetNumMax As Integer = -1
        Public Property PresetNumMin As Integer = -1
        Public Property NameLen As Integer = -1
        Public Property SpecialNo As String = ""
        Public Property MaxThermometryPresetNum As Integer = -1
    End Class
    Private m_Preset As ClsPTZAbilityPreset
    Public ReadOnly Property Preset As ClsPTZAbilityPreset
        Get
            Return m_Preset
        End Get
    End Property

    Public ReadOnly Property ChannelNo As Integer
        Get
            Return m_ChannelNo
        End Get
    End Property

    Public Sub New(xml As String)
        m_OrigXML = xml
        m_PTZControl = New ClsPTZAbilityPTZControl
        m_Preset = New ClsPTZAbilityPreset
        ' Null or empty XML skips parsing, so ChannelNo stays 0, unlike the -1 set for a
        ' non-numeric channelNO.
        If String.IsNullOrEmpty(xml) Then Exit Sub
        AnalysisPTZAbility()
    End Sub

    Private Sub AnalysisPTZAbility()
        Dim xmlDoc As New Xml.XmlDocument
        Call xmlDoc.LoadXml(m_OrigXML)

        ' Only top-level nodes are examined, so the XML declaration node is passed over by name
        ' and a PTZAbility element nested deeper is ignored.
        For Each node As Xml.XmlNode In xmlDoc.ChildNodes
            If UCase(node.Name) = UCase("PTZAbility") Then
                For Each cnd As Xml.XmlNode In node.ChildNodes

                    ' Names are upper-cased on both sides, so channelNo and CHANNELNO both match.
                    If UCase(cnd.Name) = UCase("channelNO") Then
                        If IsNumeric(cnd.InnerText) Then
                            m_ChannelNo = CInt(cnd.InnerText)
                        Else
                            m_ChannelNo = -1
                        End If

                    ElseIf UCase(cnd.Name) = UCase("PTZControl") Then
                        For Each cnd2 As Xml.XmlNode In cnd.ChildNodes
                            If UCase(cnd2.Name) = UCase("controlType") Then
                                ' Example: opt="a, b,a" splits into a, " b" and a, and trimming
                                ' plus the Contains check leave a and b. A missing opt attribute
                                ' makes the indexer return Nothing, and .Value then throws.
                                Dim opts() As String = Split(cnd2.Attributes("opt").Value, ",")
                                For Each opt In opts
                                    If m_PTZControl.ControlTypes.Contains(Trim(opt)) = False Then
                                        m_PTZControl.ControlTypes.Add(Trim(opt))
                                    End If
                                Next
                            End If
                        Next

                    ElseIf UCase(cnd.Name) = UCase("Patrol") Then

                    ElseIf UCase(cnd.Name) = UCase("Preset") Then
                        For Each cnd2 As Xml.XmlNode In cnd.ChildNodes
                            If UCase(cnd2.Name) = UCase("presetNum") Then
                                ' Attribute text is converted implicitly to Integer, so a
                                ' non-numeric min or max throws instead of falling back to -1 as
                                ' maxThermometryPresetNum does.
                                m_Preset.PresetNumMin = cnd2.Attributes("min").Value
                                m_Preset.PresetNumMax = cnd2.Attributes("max").Value
                            ElseIf UCase(cnd2.Name) = UCase("nameLen") Then
                                m_Preset.NameLen = cnd2.Attributes("max").Value
                            ElseIf UCase(cnd2.Name) = UCase("specialNo") Then
                                ' The specialNo opt list is kept as the raw string, not split like
                                ' controlType.
                                m_Preset.SpecialNo = cnd2.Attributes("opt").Value
                            ElseIf UCase(cnd2.Name) = UCase("maxThermometryPresetNum") Then
                                If IsNumeric(cnd2.InnerText) Then
                                    m_Preset.MaxThermometryPresetNum = CInt(cnd2.InnerText)
                                Else
                                    m_Preset.MaxThermometryPresetNum = -1
                                End If
                            End If
                        Next

                    End If
                Next
            End If
        Next

    End Sub

End Class
