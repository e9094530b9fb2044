' Fetches the PTZ capability document for one channel of a logged-in device and exposes selected
' values from it. LoadPTZCtrlCapabilities builds the request from ChannelID and hands LoginID to
' the shared ClsSTDXMLConfig. It passes that request to STDXMLConfig along with the m_OutputXml
' and m_StatusXml fields, then parses the output into m_XmlDoc. The read-only capability
' properties read element text from m_XmlDoc through GetNodeText, so LoadPTZCtrlCapabilities must
' run before them. Until then, the numeric properties hit an exception and fall back to 0.
Imports SysUtility.modUtility

Public Class ClsPTZCtrlCapabilities
    ''' <summary>
    ''' RequestCmd replaces the &lt;channelID&gt; placeholder, so ChannelID 1 yields "GET
    ''' /ISAPI/PTZCtrl/channels/1/capabilities".
    ''' </summary>
    Private Const m_RequestCmd = "GET /ISAPI/PTZCtrl/channels/<channelID>/capabilities"

    Private m_XmlDoc As Xml.XmlDocument
    Private m_OutputXml As String
    Private m_StatusXml As String
    ''' <summary>
    ''' Copied onto ClsSTDXMLConfig.LoginID at the start of each load, so changing it affects only
    ''' later loads.
    ''' </summary>
    Private _LoginID As Integer
    Private _ChannelID As Integer

    Public Property LoginID() As Integer
        Get
            Return _LoginID
        End Get
        Set(ByVal value As Integer)
            _LoginID = value
        End Set
    End Property
    Public Property ChannelID() As Integer
        Get
            Return _ChannelID
        End Get
        Set(ByVal value As Integer)
            _ChannelID = value
        End Set
    End Property
    Public ReadOnly Property RequestCmd() As String
        Get
            ' Replace takes the Integer ChannelID and converts it implicitly to text, so channel
            ' 12 becomes "/channels/12/".
            RequestCmd = Replace(m_RequestCmd, "<channelID>", ChannelID)
        End Get
    End Property
    Public ReadOnly Property OutputXml() As String
        Get
            OutputXml = m_OutputXml
        End Get
    End Property

    Public ReadOnly Property StatusXml() As String
        Get
            StatusXml = m_StatusXml
        End Get
    End Property
    ''' <summary>
    ''' Only stores the identifiers; no request is sent until LoadPTZCtrlCapabilities is called.
    ''' </summary>
    Public Sub New(ByVal loginID As Integer, ByVal channelID As Integer)
        Me.LoginID = loginID
        Me.ChannelID = channelID
    End Sub
    Private Sub Init()

    End Sub
    Public Function LoadPTZCtrlCapabilities() As Boolean
        Try
            ' A capabilities GET carries no body, so an empty input document is sent.
            Dim inputXml As String = String.Empty
            ' LoginID is set on the class ClsSTDXMLConfig rather than on an instance, so it is
            ' assigned immediately before the request that uses it.
            ClsSTDXMLConfig.LoginID = Me.LoginID

            ' STDXMLConfig's own result becomes the return value, and m_OutputXml and m_StatusXml,
            ' which OutputXml and StatusXml expose, are passed to it with the request.
            LoadPTZCtrlCapabilities = ClsSTDXMLConfig.STDXMLConfig(Me.RequestCmd, inputXml, Me.m_OutputXml, Me.m_StatusXml)

            ' Parsing runs even when the request returned False. Empty or malformed output makes
            ' LoadXml throw, and the Catch then returns False even after a successful request.
            m_XmlDoc = New Xml.XmlDocument()
            m_XmlDoc.LoadXml(m_OutputXml)
        Catch ex As Exception
            LoadPTZCtrlCapabilities = False
        End Try
    End Function

    Public ReadOnly Property MaxPresetNum() As Integer
        Get
            Try
                Dim value As String
                ' Text is converted only when IsNumeric accepts it: "256" gives 256, while an
                ' empty or missing value gives 0. Any exception, such as m_XmlDoc not loaded yet,
                ' also gives 0.
                value = GetNodeText(m_XmlDoc.ChildNodes, "maxPresetNum")
                If IsNumeric(value) Then
                    Return CInt(value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Same lookup-and-convert pattern as MaxPresetNum, keyed on maxPatrolNum.
    ''' </summary>
    Public ReadOnly Property MaxPatrolNum() As Integer
        Get
            Try
                Dim value As String
                value = GetNodeText(m_XmlDoc.ChildNodes, "maxPatrolNum")
                If IsNumeric(value) Then
                    Return CInt(value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property BaudRate() As Integer
        Get
            Try
                Dim value As String
                ' Returns the baudRate text as a number, for example "9600" gives 9600, or 0 when
                ' it is not numeric.
                value = GetNodeText(m_XmlDoc.ChildNodes, "baudRate")
                If IsNumeric(value) Then
                    Return CInt(value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property DataBits() As Integer
        Get
            Try
                Dim value As String
                value = GetNodeText(m_XmlDoc.ChildNodes, "dataBits")
                If IsNumeric(value) Then
                    Return CInt(value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
    Public ReadOnly Property TrackingRatio() As Integer
        Get
            Try
                Dim value As String
                ' The element name is passed as written, with a capital T, unlike the other keys.
                value = GetNodeText(m_XmlDoc.ChildNodes, "TrackingRatio")
                If IsNumeric(value) Then
                    Return CInt(value)
                Else
                    Return 0
                End If
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property PresetNameSupport() As Boolean
        Get
            ' UCase makes the match case-insensitive, so "true" or "True" give True; any other
            ' text, including empty, gives False.
            If (UCase(GetNodeText(m_XmlDoc.ChildNodes, "presetNameSupport")) = "TRUE") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property WiperStatusSupport() As Boolean
        Get
            If (UCase(GetNodeText(m_XmlDoc.ChildNodes, "wiperStatusSupport")) = "TRUE") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    Public ReadOnly Property IsSupportPosition3D() As Boolean
        Get
            If (UCase(GetNodeText(m_XmlDoc.ChildNodes, "isSupportPosition3D")) = "TRUE") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Public ReadOnly Property IsSupportPTZTrackStatus() As Boolean
        Get
            If (UCase(GetNodeText(m_XmlDoc.ChildNodes, "isSupportPTZTrackStatus")) = "TRUE") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Declared without an As clause, so the property's type is Object holding a Boolean rather
    ''' than Boolean.
    ''' </summary>
    Public ReadOnly Property IsSpportPtzlimiteds()
        Get
            If (UCase(GetNodeText(m_XmlDoc.ChildNodes, "isSpportPtzlimiteds")) = "TRUE") Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
End Class
