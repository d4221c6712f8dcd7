''' <summary>
''' Reads the SSIDs of connected wireless interfaces through the Windows Native Wifi API, reading
''' the returned native structures at fixed byte offsets rather than marshaling them as structures.
''' GetConnectedSsids opens a client handle, enumerates the interfaces, queries the current
''' connection of each connected one and copies its SSID bytes. Finally blocks free every API buffer
''' and close the handle. CheckResult turns any nonzero return into a Win32Exception.
''' </summary>
Public NotInheritable Class WifiSsidReader

#Region "Native Wlan API"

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

    <DllImport("wlanapi.dll")>
    Private Shared Sub WlanFreeMemory(ByVal memory As IntPtr)
    End Sub

    <DllImport("wlanapi.dll")>
    Private Shared Function WlanCloseHandle(
        ByVal clientHandle As IntPtr,
        ByVal reserved As IntPtr) As UInteger
    End Function

    ''' <summary>
    ''' Zero is success; any other code becomes the exception's NativeErrorCode.
    ''' </summary>
    Private Shared Sub CheckResult(ByVal result As UInteger)
        If result <> 0UI Then
            Throw New Win32Exception(CInt(result),
                "Cannot read the connected Wi-Fi SSID. Check WLAN AutoConfig and Windows Location/Wi-Fi permissions (error " & result.ToString() & ").")
        End If
    End Sub

#End Region

    ''' <summary>wlan_intf_opcode_current_connection</summary>
    Private Const CurrentConnectionOpcode As Integer = 7
    ''' <summary>wlan_interface_state_connected</summary>
    Private Const ConnectedState As Integer = 1
    ''' <summary>WLAN_INTERFACE_INFO: interface GUID, 256-character description, state.</summary>
    Private Const InterfaceInfoSize As Integer = 16 + 512 + 4
    ''' <summary>WLAN_CONNECTION_ATTRIBUTES: state, mode and the 256-character profile name come before the DOT11_SSID.</summary>
    Private Const SsidOffset As Integer = 4 + 4 + 512

    ''' <summary>
    ''' Returns the SSIDs (UTF-8) of every connected WLAN interface; an empty list when none is
    ''' connected.
    ''' </summary>
    Public Shared Function GetConnectedSsids() As System.Collections.Generic.List(Of String)
        Dim ssids As New System.Collections.Generic.List(Of String)()
        Dim negotiatedVersion As UInteger = 0UI
        Dim clientHandle As IntPtr = IntPtr.Zero
        ' Version 2 is requested; if opening fails, the exception leaves before the Try, so no
        ' close is attempted on the zero handle.
        CheckResult(WlanOpenHandle(2UI, IntPtr.Zero, negotiatedVersion, clientHandle))
        Dim interfaceList As IntPtr = IntPtr.Zero
        Try
            CheckResult(WlanEnumInterfaces(clientHandle, IntPtr.Zero, interfaceList))
            Dim count As Integer = Marshal.ReadInt32(interfaceList)
            For index As Integer = 0 To count - 1
                ' The items follow dwNumberOfItems and dwIndex.
                Dim item As IntPtr = IntPtr.Add(interfaceList, 8 + index * InterfaceInfoSize)
                ' The state DWORD is the last 4 bytes of each 532-byte item; for index 1 the item
                ' starts at 8 + 532 = 540, and the state is read at 540 + 528.
                If Marshal.ReadInt32(item, InterfaceInfoSize - 4) <> ConnectedState Then Continue For
                ' The interface GUID is the first 16 bytes of the item.
                Dim interfaceGuid As Guid = CType(Marshal.PtrToStructure(item, GetType(Guid)), Guid)
                Dim dataSize As UInteger = 0UI
                Dim data As IntPtr = IntPtr.Zero
                Dim opcodeType As Integer = 0
                CheckResult(WlanQueryInterface(clientHandle, interfaceGuid, CurrentConnectionOpcode, IntPtr.Zero, dataSize, data, opcodeType))
                Try
                    ' DOT11_SSID is a length DWORD followed by up to 32 bytes. The length is
                    ' clamped to 32 and sizes the array: 7 gives ssid(6), which holds 7 bytes, and
                    ' 0 gives an empty array and an empty string.
                    Dim ssid(Math.Min(32, Marshal.ReadInt32(data, SsidOffset)) - 1) As Byte
                    Marshal.Copy(IntPtr.Add(data, SsidOffset + 4), ssid, 0, ssid.Length)
                    ' Bytes that are not valid UTF-8 are replaced rather than throwing.
                    ssids.Add(System.Text.Encoding.UTF8.GetString(ssid))
                Finally
                    ' Freed for each interface, also when copying throws.
                    WlanFreeMemory(data)
                End Try
            Next
        Finally
            If interfaceList <> IntPtr.Zero Then WlanFreeMemory(interfaceList)
            WlanCloseHandle(clientHandle, IntPtr.Zero)
        End Try
        Return ssids
    End Function

End Class
