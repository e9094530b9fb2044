' Sends a request URL and an XML body, both typed by the user, to a device through the SDK's
' standard XML config call, then shows the returned XML and status text. The click handler copies
' both strings into unmanaged ANSI buffers and allocates fixed output and status buffers. It makes
' the call with LoginID, reads both buffers back into text boxes and frees all four.
Imports System.Runtime.InteropServices
Imports System.Text

Public Class CtlDeviceXML
    Inherits UserControl

    Dim _LoginID As Integer
    Public Property LoginID() As Integer
        Get
            Return _LoginID
        End Get
        Set(ByVal value As Integer)
            _LoginID = value
        End Set
    End Property

    Private Sub BtnXML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnXML.Click
        '发送XML
        Dim struXML As ClsHCNetSDK.NET_DVR_XML_CONFIG_INPUT
        struXML = New ClsHCNetSDK.NET_DVR_XML_CONFIG_INPUT()
        struXML.dwSize = System.Runtime.InteropServices.Marshal.SizeOf(struXML)

        '设置url
        Dim URL As String = CTxtCmd.Text
        ' The length is counted in bytes of the system ANSI code page, the same encoding
        ' StringToHGlobalAnsi writes, so under a double-byte code page it can exceed the character
        ' count.
        Dim iUrlLen As UInt32 = Encoding.Default.GetByteCount(URL)
        struXML.lpRequestUrl = Marshal.StringToHGlobalAnsi(URL)
        struXML.dwRequestUrlLen = iUrlLen

        Dim InputXML As String = CTxtInputXML.Text
        struXML.lpInBuffer = Marshal.StringToHGlobalAnsi(InputXML)
        struXML.dwInBufferSize = Encoding.Default.GetByteCount(InputXML)

        Dim struXMLOut As ClsHCNetSDK.NET_DVR_XML_CONFIG_OUTPUT
        struXMLOut = New ClsHCNetSDK.NET_DVR_XML_CONFIG_OUTPUT()
        struXMLOut.dwSize = CType(Marshal.SizeOf(struXMLOut), Integer)
        ' The output buffer is 3 MB and the status buffer is 16 KB, which sets the largest reply
        ' the call can write.
        struXMLOut.lpOutBuffer = Marshal.AllocHGlobal(3 * 1024 * 1024)
        struXMLOut.dwOutBufferSize = 3 * 1024 * 1024
        struXMLOut.lpStatusBuffer = Marshal.AllocHGlobal(16 * 1024) '16K
        struXMLOut.dwStatusSize = 16 * 1024

        ' On failure only the SDK's error text is shown, and the buffers are still read and freed
        ' below.
        If (ClsHCNetSDK.NET_DVR_STDXMLConfig(LoginID, struXML, struXMLOut) = False) Then
            MessageBox.Show(ClsHCNetSDK.NET_DVR_GetLastErrorMsg())
        End If

        '输出为XML
        Dim strOput As String = Marshal.PtrToStringAnsi(struXMLOut.lpOutBuffer)
        CTxtOutputXML.Text = strOput

        CTxtStatusXML.Text = Marshal.PtrToStringAnsi(struXMLOut.lpStatusBuffer)

        ' All four unmanaged blocks are released only after their text has been copied into the
        ' text boxes.
        Marshal.FreeHGlobal(struXML.lpRequestUrl)
        Marshal.FreeHGlobal(struXML.lpInBuffer)
        Marshal.FreeHGlobal(struXMLOut.lpOutBuffer)
        Marshal.FreeHGlobal(struXMLOut.lpStatusBuffer)
    End Sub
End Class
