''' <summary>
''' Shows device ability types as tree nodes and, on double-click, asks the device for the selected
''' ability through the HCNetSDK wrapper. Each node's Name is its Text followed by the numeric
''' ability type, which the request recovers by stripping the Text. LoginID must be set before any
''' double-click, as it goes to the SDK call.
''' </summary>
Public Class CtlDeviceAbilities
    Private _LoginID As Integer
    ''' <summary>
    ''' 登录ID
    ''' </summary>
    Public Property LoginID() As Integer
        Get
            Return _LoginID
        End Get
        Set(ByVal value As Integer)
            _LoginID = value
        End Set
    End Property
#Region "设置设备能力树"
    ''' <summary>
    ''' 设置设备能力树
    ''' </summary>
    Private Sub InitTvDeviceAbilities()
        Dim _Temp As New TreeNode
        ' Name is the Text plus the ability type, so stripping the Text leaves just "17".
        _Temp.Name = "DEVICE_ABILITY_INFO" & 17
        _Temp.Text = "DEVICE_ABILITY_INFO"
        _Temp.Tag = ""
        TvDeviceAbilities.Nodes.Add(_Temp)
    End Sub
#End Region
#Region "获取设备能力集"
    ''' <summary>
    ''' 获取设备能力集
    ''' </summary>
    Private Sub GetDeviceAbilities()
        Dim oNode As TreeNode = TvDeviceAbilities.SelectedNode
        Dim _Abilitytype As UInt32
        Dim strInbuffer As String
        strInbuffer = "<?xml version=""1.0"" encoding=""utf-8""?>"
        ' With no selected node the type stays 0 and only the XML declaration is sent.
        If Not oNode Is Nothing Then
            ' "DEVICE_ABILITY_INFO17" minus "DEVICE_ABILITY_INFO" gives "17", converted implicitly
            ' to 17; a non-numeric remainder throws.
            _Abilitytype = Replace(oNode.Name, oNode.Text, "")
            If _Abilitytype = 17 Then '云台能力
                strInbuffer += vbNewLine & "<PTZAbility version= ""2.0"">"
                strInbuffer += vbNewLine & "<channelNO>1</channelNO></PTZAbility>"
            End If
        End If

        Dim iOutBufferLen As UInt32
        Dim InBufferPtr As IntPtr = Runtime.InteropServices.Marshal.StringToBSTR(strInbuffer)
        Dim iInBufferLen As UInt32 = System.Text.Encoding.Default.GetBytes(strInbuffer).Length
        Dim OutBufferPtr As IntPtr

        Try
            ClsHCNetSDK.NET_DVR_GetDeviceAbility(LoginID, _Abilitytype, InBufferPtr, iInBufferLen, OutBufferPtr, iOutBufferLen)
        Finally
            ' Freed in Finally so the BSTR is released even when the SDK call throws.
            Runtime.InteropServices.Marshal.FreeBSTR(InBufferPtr)
        End Try
    End Sub
#End Region

    Private Sub TvDeviceAbilities_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TvDeviceAbilities.NodeMouseDoubleClick
        GetDeviceAbilities()
    End Sub
End Class
