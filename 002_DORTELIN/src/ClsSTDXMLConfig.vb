Imports System.Runtime.InteropServices
Imports System.Web

Public Class ClsSTDXMLConfig
    ''' <summary>
    ''' Shared handle of the device login, passed straight to the SDK, so it must be set before
    ''' STDXMLConfig is called.
    ''' </summary>
    Private Shared _LoginID As Integer
    Public Shared Property LoginID As Integer
        Get
            Return _LoginID
        End Get
        Set(value As Integer)
            _LoginID = value
        End Set
    End Property


    ''' <summary>
    ''' Sends one request through the SDK. The URL and input XML are copied to unmanaged ANSI
    ''' buffers, and fixed output buffers of 3 MB (3,145,728 bytes) and 16 KB (16,384 bytes) are
    ''' allocated. On success the reply and status text are read back. All four buffers are freed on
    ''' both paths, and on failure outputXml and statusXml are left as the caller passed them.
    ''' </summary>
    Public Shared Function STDXMLConfig(ByVal requeestUrl As String, ByVal inputXml As String, ByRef outputXml As String, ByRef statusXml As String) As Boolean
        ' 输入参数
        Dim xmlCfgInput As New ClsHCNetSDK.NET_DVR_XML_CONFIG_INPUT()
        Dim dwSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(xmlCfgInput)
        xmlCfgInput.dwSize = CUInt(dwSize)
        Dim dwRequestUrlLen As UInt32 = CUInt(requeestUrl.Length)
        xmlCfgInput.lpRequestUrl = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(requeestUrl)
        xmlCfgInput.dwRequestUrlLen = CUInt(dwRequestUrlLen)
        xmlCfgInput.lpInBuffer = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(inputXml)
        ' The size is a byte count under Encoding.Default, not the character count used for the
        ' URL length.
        xmlCfgInput.dwInBufferSize = CUInt(System.Text.Encoding.Default.GetByteCount(inputXml))


        ' 输出配置
        Dim xmlCfgOutput As New ClsHCNetSDK.NET_DVR_XML_CONFIG_OUTPUT()
        xmlCfgOutput.dwSize = Convert.ToUInt32(System.Runtime.InteropServices.Marshal.SizeOf(xmlCfgOutput))
        xmlCfgOutput.lpOutBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(3 * 1024 * 1024)
        xmlCfgOutput.dwOutBufferSize = CUInt(3 * 1024 * 1024)
        xmlCfgOutput.lpStatusBuffer = System.Runtime.InteropServices.Marshal.AllocHGlobal(16 * 1024)
        xmlCfgOutput.dwStatusSize = CUInt(16 * 1024)


        Dim bRet As Boolean = ClsHCNetSDK.NET_DVR_STDXMLConfig(LoginID, xmlCfgInput, xmlCfgOutput)

        If bRet = False Then
            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgInput.lpRequestUrl)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgInput.lpInBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgOutput.lpOutBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgOutput.lpStatusBuffer)
            Return False
        Else
            ' PtrToStringAnsi reads each buffer only up to its first null byte.
            Dim lpOutBuffer As String = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(xmlCfgOutput.lpOutBuffer)
            outputXml = lpOutBuffer
            statusXml = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(xmlCfgOutput.lpStatusBuffer)

            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgInput.lpRequestUrl)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgInput.lpInBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgOutput.lpOutBuffer)
            System.Runtime.InteropServices.Marshal.FreeHGlobal(xmlCfgOutput.lpStatusBuffer)
            Return bRet

        End If

    End Function

End Class
