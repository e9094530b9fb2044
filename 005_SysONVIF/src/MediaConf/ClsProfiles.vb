' Fetches media profiles from an ONVIF device over SOAP and caches them by profile name. The
' constructor stores the HTTP client, service address and login ID, then calls GetProfiles at
' once, so creating an instance already makes a network round trip. GetProfiles builds an envelope
' whose security header comes from GetSecurityHeader for the stored login ID. It sends the
' envelope, walks the reply's Envelope, Body, GetProfilesResponse and Profiles nodes, and stores
' each ProfileStructure in the dictionary that the default indexer reads. The first video source
' configuration token it sees is also kept in VideoSourceConfigurationToken.
Imports SysUtility

Namespace MediaConf
    Public Class ClsProfiles
        Private m_Http As ClsHttp
        Private m_SeriveAddress As String

        ''' <summary>
        ''' Keyed by each profile's Name element, not its token, and empty until a GetProfiles call
        ''' has parsed at least one profile.
        ''' </summary>
        Private m_Profiles As Dictionary(Of String, ProfileStructure)
        Private m_LoginID As Integer

        ''' <summary>
        ''' For a name not in the cache this returns Nothing, which for a Structure is a default
        ''' value with Token and Name set to Nothing, not a null reference, so callers must test the
        ''' fields.
        ''' </summary>
        Default Public ReadOnly Property Profiles(ByVal profileName As String) As ProfileStructure
            Get
                If m_Profiles.ContainsKey(profileName) Then
                    Return m_Profiles(profileName)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Private _VideoSourceConfigurationToken As String
        ''' <summary>
        ''' GetProfiles fills this only while it is empty, so it holds the first
        ''' VideoSourceConfiguration token parsed; later calls keep that value unless a caller
        ''' clears or sets it.
        ''' </summary>
        Public Property VideoSourceConfigurationToken As String
            Get
                Return _VideoSourceConfigurationToken
            End Get
            Set(value As String)
                _VideoSourceConfigurationToken = value
            End Set
        End Property

        Public Structure BoundsStructure
            Dim x As Integer
            Dim y As Integer
            Dim width As Integer
            Dim height As Integer
        End Structure

        Public Structure VideoSourceConfigurationStructure
            Dim Token As String
            Dim Name As String
            Dim UseCount As Integer
            Dim SourceToken As String
            Dim Bounds As BoundsStructure
        End Structure

        Public Structure ProfileStructure
            Dim Token As String
            Dim Name As String
            Dim VideoSourceConfiguration As VideoSourceConfigurationStructure
        End Structure


        ''' <summary>
        ''' loginID must already be a key in G_Auths, because GetProfiles runs here and
        ''' GetSecurityHeader looks that ID up.
        ''' </summary>
        Sub New(ByVal http As ClsHttp, ByVal seriveAddress As String, ByVal loginID As Integer)
            m_Http = http
            m_SeriveAddress = seriveAddress
            m_LoginID = loginID

            m_Profiles = New Dictionary(Of String, ProfileStructure)
            GetProfiles()
        End Sub

        Public ReadOnly Property LoginID As Integer
            Get
                Return m_LoginID
            End Get
        End Property

        ''' <summary>
        ''' Entries are added or replaced but never removed, so repeated calls merge into the
        ''' existing cache.
        ''' </summary>
        Public Sub GetProfiles()
            Dim xmlReceive As New Xml.XmlDocument
            Dim strSend = "<?xml version=""1.0"" encoding=""utf-8""?>" +
                        "<s:Envelope xmlns:s=""http://www.w3.org/2003/05/soap-envelope"" xmlns:tds=""http://www.onvif.org/ver10/device/wsdl"" xmlns:tt=""http://www.onvif.org/ver10/schema"">" +
                        GetSecurityHeader(m_LoginID) + "<s:Body>" +
                        "<GetProfiles/>" +
                        "</s:Body>" +
                        "</s:Envelope>"
            Dim byteSend() As Byte = clsUtility.StrToBase64Bytes(strSend)

            ' Connect, the header and the write sit outside the Try, so a failure here reaches the
            ' caller; only errors in reading and parsing are swallowed below.
            m_Http.Connect(m_SeriveAddress)
            m_Http.SetONVIFHeader("""http://www.onvif.org/ver10/device/wsdl/GetProfiles""")

            m_Http.Write(byteSend)

            Try
                Dim strReceive = m_Http.Read

                Dim doc = New Xml.XmlDocument
                doc.LoadXml(strReceive)
                ' Nodes are matched by LocalName in upper case, so the reply is accepted with any
                ' namespace prefix and any letter case.
                For Each eNode As Xml.XmlNode In doc.ChildNodes
                    If UCase(eNode.LocalName) = UCase("Envelope") Then
                        For Each bNode As Xml.XmlNode In eNode.ChildNodes
                            If UCase(bNode.LocalName) = UCase("Body") Then
                                For Each pNode As Xml.XmlNode In bNode.ChildNodes
                                    If UCase(pNode.LocalName) = UCase("GetProfilesResponse") Then
                                        For Each profileNode As Xml.XmlNode In pNode.ChildNodes
                                            If UCase(profileNode.LocalName) = UCase("Profiles") Then
                                                Dim profile As New ProfileStructure
                                                ' A Profiles element without a token attribute makes
                                                ' Attributes return Nothing and the .Value access
                                                ' throw; the Catch absorbs this and parsing ends
                                                ' there, keeping the profiles already stored.
                                                profile.Token = profileNode.Attributes("token").Value
                                                For Each subNode As Xml.XmlNode In profileNode.ChildNodes
                                                    If UCase(subNode.LocalName) = UCase("Name") Then
                                                        profile.Name = subNode.InnerText
                                                    ElseIf UCase(subNode.LocalName) = UCase("VideoSourceConfiguration") Then
                                                        profile.VideoSourceConfiguration.Token = subNode.Attributes("token").Value
                                                        ' Only the first token is kept: once the property is
                                                        ' set, later configurations in this call or any
                                                        ' later call leave it unchanged.
                                                        If String.IsNullOrEmpty(Me.VideoSourceConfigurationToken) Then
                                                            Me.VideoSourceConfigurationToken = profile.VideoSourceConfiguration.Token
                                                        End If

                                                        For Each setNode As Xml.XmlNode In subNode.ChildNodes
                                                            If UCase(setNode.LocalName) = UCase("Name") Then
                                                                profile.VideoSourceConfiguration.Name = setNode.InnerText
                                                            ElseIf UCase(setNode.LocalName) = UCase("UseCount") Then
                                                                ' CInt throws on non-numeric text, and the Catch
                                                                ' then stops parsing with earlier profiles kept.
                                                                profile.VideoSourceConfiguration.UseCount = CInt(setNode.InnerText)
                                                            ElseIf UCase(setNode.LocalName) = UCase("SourceToken") Then
                                                                profile.VideoSourceConfiguration.SourceToken = setNode.InnerText
                                                            ElseIf UCase(setNode.LocalName) = UCase("Bounds") Then
                                                                ' Example: <Bounds x="0" y="0" width="1920"
                                                                ' height="1080"/> gives Bounds 0, 0, 1920, 1080; a
                                                                ' missing attribute throws, just as a missing token
                                                                ' does.
                                                                profile.VideoSourceConfiguration.Bounds.x = CInt(setNode.Attributes("x").Value)
                                                                profile.VideoSourceConfiguration.Bounds.y = CInt(setNode.Attributes("y").Value)
                                                                profile.VideoSourceConfiguration.Bounds.width = CInt(setNode.Attributes("width").Value)
                                                                profile.VideoSourceConfiguration.Bounds.height = CInt(setNode.Attributes("height").Value)
                                                            ElseIf UCase(setNode.LocalName) = UCase("Extension") Then
                                                                'do nothing
                                                            End If
                                                        Next
                                                    End If
                                                Next

                                                ' profile is a Structure, so the dictionary stores a
                                                ' copy of it. A later profile with the same Name
                                                ' replaces the earlier one. A profile with no Name
                                                ' element leaves the key Nothing, which Dictionary
                                                ' rejects with ArgumentNullException, and the Catch
                                                ' below swallows it.
                                                If m_Profiles.ContainsKey(profile.Name) Then
                                                    m_Profiles(profile.Name) = profile
                                                Else
                                                    m_Profiles.Add(profile.Name, profile)
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If
                        Next
                    End If
                Next
            Catch ex As Exception
            End Try

        End Sub

    End Class
End Namespace
