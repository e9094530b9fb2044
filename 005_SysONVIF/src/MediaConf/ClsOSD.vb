Imports System.Globalization
Imports System.Security
Imports System.Xml
Imports SysUtility

Namespace MediaConf
    ''' <summary>
    ''' The text overlays (OSDs) of one video source configuration. OSDs holds what the last GetOSDs
    ''' read, keyed by token; CreateOSD, SetOSD and DeleteOSD change the camera only, so callers
    ''' may loop over OSDs.Values while deleting and call GetOSDs afterwards to see the result.
    ''' </summary>
    Public Class ClsOSD
        Private Const MEDIA_ACTION As String = "http://www.onvif.org/ver10/media/wsdl/"

        Private m_Http As ClsHttp
        Private m_SeriveAddress As String
        Private m_LoginID As Integer
        Private m_ConfigurationToken As String

        Private m_OSDs As Dictionary(Of String, OSDStructure)

        Public Structure VectorStructure
            Dim x As Double
            Dim y As Double
        End Structure

        Public Structure PositionStructure
            Dim Type As String
            Dim Pos As VectorStructure
        End Structure

        Public Structure ColorStructure
            Dim X As Double
            Dim Y As Double
            Dim Z As Double
        End Structure

        ''' <summary>
        ''' ChannelName is kept locally (dt_osds) and never sent to the camera.
        ''' </summary>
        Public Structure TextExtensionStructure
            Dim ChannelName As Boolean
        End Structure

        ''' <summary>
        ''' Type is Plain, Date, Time or DateAndTime. DateFormat and TimeFormat are sent only when
        ''' set; PlainText only for Plain.
        ''' </summary>
        Public Structure TextStringStructure
            Dim Type As String
            Dim DateFormat As String
            Dim TimeFormat As String
            Dim FontSize As Integer
            Dim FontColor As ColorStructure
            Dim BackgroundColor As ColorStructure
            Dim PlainText As String
            Dim Extension As TextExtensionStructure
        End Structure

        ''' <summary>
        ''' Position.Pos is in -1..1 on both axes, y pointing up.
        ''' </summary>
        Public Structure OSDStructure
            Dim Token As String
            Dim Type As String
            Dim Position As PositionStructure
            Dim TextString As TextStringStructure
        End Structure

        Public ReadOnly Property OSDs As Dictionary(Of String, OSDStructure)
            Get
                Return m_OSDs
            End Get
        End Property

        Public ReadOnly Property LoginID As Integer
            Get
                Return m_LoginID
            End Get
        End Property

        ''' <summary>
        ''' configurationToken is the video source configuration the OSDs belong to. The list is
        ''' read here with one network call.
        ''' </summary>
        Sub New(ByVal http As ClsHttp, ByVal seriveAddress As String, ByVal loginID As Integer, ByVal configurationToken As String)
            m_Http = http
            m_SeriveAddress = seriveAddress
            m_LoginID = loginID
            m_ConfigurationToken = configurationToken

            m_OSDs = New Dictionary(Of String, OSDStructure)
            GetOSDs()
        End Sub

        ''' <summary>
        ''' Clears OSDs and reads them again. Connect and Write failures reach the caller; read and
        ''' parse failures (a fault, a wrong password) leave the OSDs parsed so far.
        ''' </summary>
        Public Sub GetOSDs()
            m_OSDs.Clear()
            Dim body As XmlNode = Send("GetOSDs", "<trt:GetOSDs><trt:ConfigurationToken>" & SecurityElement.Escape(m_ConfigurationToken) & "</trt:ConfigurationToken></trt:GetOSDs>")
            If body Is Nothing Then Return

            Try
                For Each respNode As XmlNode In body.ChildNodes
                    If UCase(respNode.LocalName) = UCase("GetOSDsResponse") Then
                        For Each osdNode As XmlNode In respNode.ChildNodes
                            If UCase(osdNode.LocalName) = UCase("OSDs") Then
                                Dim osd As OSDStructure = ParseOSD(osdNode)
                                m_OSDs(osd.Token) = osd
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns the token the camera gave the new OSD (it makes one when osd.Token is empty), or
        ''' "" when the camera refused it.
        ''' </summary>
        Public Function CreateOSD(ByVal osd As OSDStructure) As String
            Dim body As XmlNode = Send("CreateOSD", "<trt:CreateOSD>" & OSDToXml(osd) & "</trt:CreateOSD>")
            If body Is Nothing Then Return ""

            For Each respNode As XmlNode In body.ChildNodes
                If UCase(respNode.LocalName) = UCase("CreateOSDResponse") Then
                    For Each tokenNode As XmlNode In respNode.ChildNodes
                        If UCase(tokenNode.LocalName) = UCase("OSDToken") Then
                            Return tokenNode.InnerText
                        End If
                    Next
                End If
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Returns True when the camera answered SetOSDResponse.
        ''' </summary>
        Public Function SetOSD(ByVal osd As OSDStructure) As Boolean
            Return HasResponse(Send("SetOSD", "<trt:SetOSD>" & OSDToXml(osd) & "</trt:SetOSD>"), "SetOSDResponse")
        End Function

        ''' <summary>
        ''' Only the token is sent. Returns True when the camera answered DeleteOSDResponse.
        ''' </summary>
        Public Function DeleteOSD(ByVal osd As OSDStructure) As Boolean
            Return HasResponse(Send("DeleteOSD", "<trt:DeleteOSD><trt:OSDToken>" & SecurityElement.Escape(osd.Token) & "</trt:OSDToken></trt:DeleteOSD>"), "DeleteOSDResponse")
        End Function

        Private Function HasResponse(ByVal body As XmlNode, ByVal responseName As String) As Boolean
            If body Is Nothing Then Return False
            For Each respNode As XmlNode In body.ChildNodes
                If UCase(respNode.LocalName) = UCase(responseName) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Sends one media request with the security header and returns the reply's Body, or
        ''' Nothing when the reply is empty (HTTP error, fault status) or not SOAP.
        ''' </summary>
        Private Function Send(ByVal action As String, ByVal bodyXml As String) As XmlNode
            Dim strSend = "<?xml version=""1.0"" encoding=""utf-8""?>" +
                        "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:trt=""http://www.onvif.org/ver10/media/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">" +
                        GetSecurityHeader(m_LoginID) + "<s:Body>" +
                        bodyXml +
                        "</s:Body>" +
                        "</s:Envelope>"

            m_Http.Connect(m_SeriveAddress)
            m_Http.SetONVIFHeader("""" & MEDIA_ACTION & action & """")
            m_Http.Write(clsUtility.StrToBase64Bytes(strSend))

            Try
                Dim doc As New XmlDocument
                doc.LoadXml(m_Http.Read)
                For Each eNode As XmlNode In doc.ChildNodes
                    If UCase(eNode.LocalName) = UCase("Envelope") Then
                        For Each bNode As XmlNode In eNode.ChildNodes
                            If UCase(bNode.LocalName) = UCase("Body") Then
                                Return bNode
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        Private Shared Function Num(ByVal value As Double) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ColorToXml(ByVal name As String, ByVal color As ColorStructure) As String
            Return "<tt:" & name & "><tt:Color X=""" & Num(color.X) & """ Y=""" & Num(color.Y) & """ Z=""" & Num(color.Z) & """/></tt:" & name & ">"
        End Function

        ''' <summary>
        ''' The trt:OSD element of CreateOSD and SetOSD, children in schema order, on this
        ''' object's video source configuration.
        ''' </summary>
        Private Function OSDToXml(ByVal osd As OSDStructure) As String
            Dim txt As New Text.StringBuilder
            txt.Append("<tt:TextString><tt:Type>" & SecurityElement.Escape(osd.TextString.Type) & "</tt:Type>")
            If Not String.IsNullOrEmpty(osd.TextString.DateFormat) Then
                txt.Append("<tt:DateFormat>" & SecurityElement.Escape(osd.TextString.DateFormat) & "</tt:DateFormat>")
            End If
            If Not String.IsNullOrEmpty(osd.TextString.TimeFormat) Then
                txt.Append("<tt:TimeFormat>" & SecurityElement.Escape(osd.TextString.TimeFormat) & "</tt:TimeFormat>")
            End If
            txt.Append("<tt:FontSize>" & osd.TextString.FontSize & "</tt:FontSize>")
            txt.Append(ColorToXml("FontColor", osd.TextString.FontColor))
            txt.Append(ColorToXml("BackgroundColor", osd.TextString.BackgroundColor))
            If UCase(osd.TextString.Type) = UCase("Plain") Then
                txt.Append("<tt:PlainText>" & SecurityElement.Escape(osd.TextString.PlainText) & "</tt:PlainText>")
            End If
            txt.Append("</tt:TextString>")

            Return "<trt:OSD token=""" & SecurityElement.Escape(osd.Token) & """>" &
                "<tt:VideoSourceConfigurationToken>" & SecurityElement.Escape(m_ConfigurationToken) & "</tt:VideoSourceConfigurationToken>" &
                "<tt:Type>" & SecurityElement.Escape(osd.Type) & "</tt:Type>" &
                "<tt:Position><tt:Type>" & SecurityElement.Escape(osd.Position.Type) & "</tt:Type>" &
                "<tt:Pos x=""" & Num(osd.Position.Pos.x) & """ y=""" & Num(osd.Position.Pos.y) & """/></tt:Position>" &
                txt.ToString() &
                "</trt:OSD>"
        End Function

        Private Shared Function Attr(ByVal node As XmlNode, ByVal name As String) As Double
            If node.Attributes(name) Is Nothing Then Return 0
            Return Double.Parse(node.Attributes(name).Value, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ParseColor(ByVal node As XmlNode) As ColorStructure
            Dim color As New ColorStructure
            For Each cNode As XmlNode In node.ChildNodes
                If UCase(cNode.LocalName) = UCase("Color") Then
                    color.X = Attr(cNode, "X")
                    color.Y = Attr(cNode, "Y")
                    color.Z = Attr(cNode, "Z")
                End If
            Next
            Return color
        End Function

        ''' <summary>
        ''' One OSDs element of GetOSDsResponse. Elements are matched by local name with case
        ''' ignored; a number that does not parse throws and ends the read.
        ''' </summary>
        Private Shared Function ParseOSD(ByVal osdNode As XmlNode) As OSDStructure
            Dim osd As New OSDStructure
            osd.Token = osdNode.Attributes("token").Value
            For Each subNode As XmlNode In osdNode.ChildNodes
                If UCase(subNode.LocalName) = UCase("Type") Then
                    osd.Type = subNode.InnerText
                ElseIf UCase(subNode.LocalName) = UCase("Position") Then
                    For Each posNode As XmlNode In subNode.ChildNodes
                        If UCase(posNode.LocalName) = UCase("Type") Then
                            osd.Position.Type = posNode.InnerText
                        ElseIf UCase(posNode.LocalName) = UCase("Pos") Then
                            osd.Position.Pos.x = Attr(posNode, "x")
                            osd.Position.Pos.y = Attr(posNode, "y")
                        End If
                    Next
                ElseIf UCase(subNode.LocalName) = UCase("TextString") Then
                    For Each txtNode As XmlNode In subNode.ChildNodes
                        If UCase(txtNode.LocalName) = UCase("Type") Then
                            osd.TextString.Type = txtNode.InnerText
                        ElseIf UCase(txtNode.LocalName) = UCase("DateFormat") Then
                            osd.TextString.DateFormat = txtNode.InnerText
                        ElseIf UCase(txtNode.LocalName) = UCase("TimeFormat") Then
                            osd.TextString.TimeFormat = txtNode.InnerText
                        ElseIf UCase(txtNode.LocalName) = UCase("FontSize") Then
                            osd.TextString.FontSize = CInt(txtNode.InnerText)
                        ElseIf UCase(txtNode.LocalName) = UCase("FontColor") Then
                            osd.TextString.FontColor = ParseColor(txtNode)
                        ElseIf UCase(txtNode.LocalName) = UCase("BackgroundColor") Then
                            osd.TextString.BackgroundColor = ParseColor(txtNode)
                        ElseIf UCase(txtNode.LocalName) = UCase("PlainText") Then
                            osd.TextString.PlainText = txtNode.InnerText
                        End If
                    Next
                End If
            Next
            Return osd
        End Function
    End Class
End Namespace
