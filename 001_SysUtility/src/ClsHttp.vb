' Wraps HttpWebRequest in two ways. In the stateful path, one request is kept in fields: Connect
' creates it, the properties and SetONVIFHeader configure it, Write sends a body and Read returns
' the response as text, so calls must follow that order. HttpGet and HttpPost each build, send and
' read their own request in a single call and leave the fields untouched.
Imports System.IO
Imports System.Net
Imports System.Text

Public Class ClsHttp

#Region "VARIABLES"
    ''' <summary>
    ''' Stays Nothing until Connect runs; every property, SetONVIFHeader, Write and Read dereference
    ''' it.
    ''' </summary>
    Dim m_HttpReq As HttpWebRequest
    Dim m_HttpRes As HttpWebResponse
    Dim m_ReqStream As Stream
    Dim m_ResStream As Stream
#End Region

#Region "PROPERTY"
    ''' <summary>
    ''' Each property passes straight through to the current request, so values set before a later
    ''' Connect are lost along with the replaced request.
    ''' </summary>
    Public Property Proxy() As IWebProxy
        Get
            Return m_HttpReq.Proxy
        End Get
        Set(ByVal value As IWebProxy)
            Me.m_HttpReq.Proxy = value
        End Set
    End Property

    Public Property Method() As String
        Get
            Return Me.m_HttpReq.Method
        End Get
        Set(ByVal value As String)
            Me.m_HttpReq.Method = value
        End Set
    End Property

    Public Property ContentType() As String
        Get
            Return Me.m_HttpReq.ContentType
        End Get
        Set(ByVal value As String)
            Me.m_HttpReq.ContentType = value
        End Set
    End Property

    Public Property Headers() As WebHeaderCollection
        Get
            Return Me.m_HttpReq.Headers
        End Get
        Set(ByVal value As WebHeaderCollection)
            Me.m_HttpReq.Headers = value
        End Set
    End Property

    Public ReadOnly Property ServicePoint() As ServicePoint
        Get
            Return Me.m_HttpReq.ServicePoint
        End Get
    End Property

    Public Property KeepAlive() As Boolean
        Get
            Return Me.m_HttpReq.KeepAlive
        End Get
        Set(ByVal value As Boolean)
            Me.m_HttpReq.KeepAlive = value
        End Set
    End Property
#End Region

#Region "METHOD"
    Sub New()

    End Sub

    ''' <summary>
    ''' Sets the request up as a SOAP 1.2 POST, appending the argument as the action parameter: "X"
    ''' gives "application/soap+xml; charset=utf-8; action=X". With Expect100Continue off, the body
    ''' is sent without waiting for a 100 Continue reply.
    ''' </summary>
    Public Sub SetONVIFHeader(ByVal contentType As String)
        Me.m_HttpReq.Proxy = Nothing
        Me.m_HttpReq.Method = "POST"
        Me.m_HttpReq.ContentType = "application/soap+xml; charset=utf-8; action=" + contentType
        Me.m_HttpReq.Headers.Add("Accept-Encoding", "gzip, deflate")
        Me.m_HttpReq.ServicePoint.Expect100Continue = False
        Me.m_HttpReq.KeepAlive = False
    End Sub

    Public Sub Connect(ByVal url As String)
        Me.m_HttpReq = DirectCast(WebRequest.Create(url), HttpWebRequest)
    End Sub

    ''' <summary>
    ''' ContentLength is set from the byte count before the request stream is opened, because it
    ''' must be fixed before writing starts. Any exception is caught and not passed on.
    ''' </summary>
    Public Sub Write(ByVal data() As Byte)
        Try
            Me.m_HttpReq.ContentLength = data.Length
            Me.m_ReqStream = Me.m_HttpReq.GetRequestStream()
            Me.m_ReqStream.Write(data, 0, data.Length)
            Me.m_ReqStream.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' GetResponse sends the request if no body was written. The whole body is then read with
    ''' StreamReader's default UTF-8 decoding. Any failure yields an empty string, including the
    ''' WebException thrown for an HTTP error status.
    ''' </summary>
    Public Function Read() As String
        Try
            Dim builder As New StringBuilder
            Me.m_HttpRes = DirectCast(Me.m_HttpReq.GetResponse(), HttpWebResponse)
            Me.m_ResStream = Me.m_HttpRes.GetResponseStream()
            Dim reader As New StreamReader(Me.m_ResStream)
            builder.Append(reader.ReadToEnd())
            reader.Close()
            Me.m_ResStream.Close()
            Return builder.ToString()
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function HttpGet(ByVal url As String, ByVal userAgent As String, ByVal host As String,
                            ByVal contentType As String, ByVal headers As System.Net.WebHeaderCollection) As String
        Dim result As String = ""
        ' This setting applies to the whole process, not just this request.
        System.Net.ServicePointManager.Expect100Continue = False
        Dim request As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
        request.Method = "GET"
        request.Accept = ""
        ' A 3xx response is returned as is, and its body becomes the result.
        request.AllowAutoRedirect = False
        request.Headers = headers
        request.UserAgent = userAgent
        request.Host = host
        request.ContentType = contentType

        ' Unlike Read, errors here reach the caller; the body is always decoded as UTF-8.
        Using response As System.Net.HttpWebResponse = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
            Dim stream As System.IO.Stream = response.GetResponseStream()
            Using reader As New System.IO.StreamReader(stream, System.Text.Encoding.UTF8)
                result = reader.ReadToEnd()
            End Using
        End Using
        Return result
    End Function

    Public Function HttpPost(ByVal url As String, ByVal userAgent As String, ByVal host As String,
                             ByVal contentType As String, ByVal headers As System.Net.WebHeaderCollection, ByVal data As String) As String
        Dim result As String = ""
        ServicePointManager.Expect100Continue = False
        Dim request As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(url), System.Net.HttpWebRequest)
        request.Method = "POST"
        request.AllowAutoRedirect = False
        ' Each optional value is applied only when supplied, so a null or empty argument keeps the
        ' request's default.
        If (headers IsNot Nothing) Then
            request.Headers = headers
        End If
        If (Not String.IsNullOrEmpty(userAgent)) Then
            request.UserAgent = userAgent
        End If
        If (Not String.IsNullOrEmpty(host)) Then
            request.Host = host
        End If
        If (Not String.IsNullOrEmpty(contentType)) Then
            request.ContentType = contentType
        End If

        ' ContentLength counts UTF-8 bytes, not characters: "é" is one character but two bytes, so
        ' 2 is sent.
        Dim dataBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(data)
        request.ContentLength = dataBytes.Length
        Dim requestStream As System.IO.Stream = request.GetRequestStream()
        requestStream.Write(dataBytes, 0, dataBytes.Length)
        requestStream.Close()

        Using response As System.Net.HttpWebResponse = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
            Dim responseStream As System.IO.Stream = response.GetResponseStream()
            Using reader As New System.IO.StreamReader(responseStream, System.Text.Encoding.UTF8)
                result = reader.ReadToEnd()
            End Using
        End Using
        Return result
    End Function
#End Region

End Class
