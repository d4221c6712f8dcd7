Imports System.ComponentModel
Imports System.Runtime.InteropServices

Public NotInheritable Class WifiSsidReader

#Region "Native Wlan API"

    ''' <summary>
    ''' The handle from WlanOpenHandle has to be released with WlanCloseHandle.
    ''' </summary>
    <DllImport("wlanapi.dll")>
    Private Shared Function WlanOpenHandle(
        ByVal version As UInteger,
        ByVal reserved As IntPtr,
        ByRef negotiatedVersion As UInteger,
        ByRef clientHandle As IntPtr) As UInteger
    End Function

    <DllImport("wlanapi.dll")>
    Private Shared Function WlanEnumInterfaces(
        ByVal clientHandle As IntPtr,
        ByVal reserved As IntPtr,
        ByRef interfaceList As IntPtr) As UInteger
    End Function

    <DllImport("wlanapi.dll")>
    Private Shared Function WlanQueryInterface(
        ByVal clientHandle As IntPtr,
        ByRef interfaceGuid As Guid,
        ByVal opcode As Integer,
        ByVal reserved As IntPtr,
        ByRef dataSize As UInteger,
        ByRef data As IntPtr,
        ByRef opcodeType As Integer) As UInteger
    End Function

    ''' <summary>
    ''' Buffers returned by WlanEnumInterfaces and WlanQueryInterface have to be released with
    ''' WlanFreeMemory.
    ''' </summary>
    <DllImport("wlanapi.dll")>
    Private Shared Sub WlanFreeMemory(ByVal memory As IntPtr)
    End Sub

    <DllImport("wlanapi.dll")>
    Private Shared Function WlanCloseHandle(
        ByVal clientHandle As IntPtr,
        ByVal reserved As IntPtr) As UInteger
    End Function

    ''' <summary>
    ''' The WLAN functions return 0 on success. Any other value is a Win32 error code and is
    ''' thrown as Win32Exception.
    ''' </summary>
    Private Shared Sub CheckResult(ByVal result As UInteger)
        If result <> 0UI Then
            Throw New Win32Exception(CInt(result),
                "Cannot read the connected Wi-Fi SSID. Check WLAN AutoConfig and Windows Location/Wi-Fi permissions (error " & result.ToString() & ").")
        End If
    End Sub

#End Region

End Class
