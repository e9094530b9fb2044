' Reads a device's PTZ and video-picture abilities through the native HCNetSDK call and wraps each
' XML reply in ClsDevicePTZAbility or ClsDeviceVideoPicAbility. Init builds each request with
' GetRequestXML and sends it with GetDeviceAbility for the given login id. It then passes the
' reply, or an empty string if the call failed, to the wrapper's constructor. The parameterless
' constructor runs no query, so both properties stay Nothing until Init is called.
Imports System.Runtime.InteropServices
Imports System.Xml

Public Class ClsDeviceAbilities

    Private Enum AbilityTypeEnum
        DeviceAbilityInfo
        DeviceVideoPicAbility
    End Enum

    Private Enum DeviceAbilityInfoEnum
        None = -1
        PTZAbility
    End Enum

    Private m_VideoPicAbility As ClsDeviceVideoPicAbility
    ReadOnly Property VideoPicAbility() As ClsDeviceVideoPicAbility
        Get
            Return m_VideoPicAbility
        End Get
    End Property

    Private m_PTZAbility As ClsDevicePTZAbility
    ReadOnly Property PTZAbility() As ClsDevicePTZAbility
        Get
            Return m_PTZAbility
        End Get
    End Property

    Sub New()

    End Sub

    Sub New(loginID As Integer)
        Init(loginID)
    End Sub

    Sub Init(loginID As Integer)
        Dim req As String
        Dim xmlValue As String

        req = GetRequestXML(AbilityTypeEnum.DeviceAbilityInfo, DeviceAbilityInfoEnum.PTZAbility)
        xmlValue = GetDeviceAbility(loginID, req)
        m_PTZAbility = New ClsDevicePTZAbility(xmlValue)

        req = GetRequestXML(AbilityTypeEnum.DeviceVideoPicAbility)
        xmlValue = GetDeviceAbility(loginID, req)
        m_VideoPicAbility = New ClsDeviceVideoPicAbility(xmlValue)

    End Sub

    Private Function GetDeviceAbility(loginID As Integer, ByVal reqXml As String) As String
        Dim xmlValue As String
        Dim ptRequest As IntPtr
        Dim ptResult As IntPtr
        Dim iRequestLen As Integer
        Dim iResultLen As Integer

        ' The reply goes into an unmanaged buffer of 3,145,728 bytes (3 MiB), and that size is
        ' passed along with it. Both buffers are freed whether the call succeeds or fails.
        ptResult = Marshal.AllocHGlobal(3 * 1024 * 1024)
        iResultLen = 3 * 1024 * 1024

        ptRequest = Marshal.StringToHGlobalAnsi(reqXml)
        ' The character count equals the ANSI byte count here because the request is built only
        ' from ASCII text.
        iRequestLen = reqXml.Length

        If ClsHCNetSDK.NET_DVR_GetDeviceAbility(loginID, 17, ptRequest, iRequestLen, ptResult, iResultLen) Then
            xmlValue = Marshal.PtrToStringAnsi(ptResult)
        Else
            xmlValue = String.Empty
        End If
        Marshal.FreeHGlobal(ptRequest)
        Marshal.FreeHGlobal(ptResult)
        Return xmlValue
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is typed Object even though it is always a string.
    ''' A DeviceAbilityInfo request with None gets only the XML declaration.
    ''' </summary>
    Private Function GetRequestXML(abilityType As AbilityTypeEnum, Optional deviceAbilityInfo As DeviceAbilityInfoEnum = DeviceAbilityInfoEnum.None)
        Dim req As String
        req = "<?xml version=" & """" & "1.0" & """" & " encoding=" & """" & "utf-8" & """" & "?>"
        Select Case abilityType
            Case AbilityTypeEnum.DeviceAbilityInfo
                Select Case deviceAbilityInfo
                    Case DeviceAbilityInfoEnum.PTZAbility
                        req = req & "<PTZAbility" & " " & "version= " & """" & "2.0" & """" & ">"
                        req = req & "<channelNO>" & "1" & "</channelNO>"
                        req = req & "</PTZAbility>"
                End Select
            Case AbilityTypeEnum.DeviceVideoPicAbility
                req = req & "<VideoPicAbility" & " " & "version=" & """" & "2.0" & """" & ">"
                req = req & "<channelNO>" & "1" & "</channelNO>"
                req = req & "</VideoPicAbility>"
        End Select
        Return req
    End Function

End Class
