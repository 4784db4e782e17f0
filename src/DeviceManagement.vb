Option Explicit On

' Finds the devices of an interface class through setupapi and handles the WM_DEVICECHANGE
' notifications that user32 sends for them.

Friend Class DeviceManagement

    Public Const WM_DEVICECHANGE As Integer = &H219
    Public Const DBT_DEVICEARRIVAL As Integer = &H8000
    Public Const DBT_DEVICEREMOVECOMPLETE As Integer = &H8004

    Const DBT_DEVTYP_DEVICEINTERFACE As Integer = 5
    Const DEVICE_NOTIFY_WINDOW_HANDLE As Integer = 0
    Const DIGCF_PRESENT As Integer = &H2
    Const DIGCF_DEVICEINTERFACE As Integer = &H10

    ' The size of DEV_BROADCAST_DEVICEINTERFACE up to dbcc_name.
    Const DEV_BROADCAST_NAME_OFFSET As Integer = 28

    <StructLayout(LayoutKind.Sequential)> Structure DEV_BROADCAST_HDR
        Dim dbch_size As Integer
        Dim dbch_devicetype As Integer
        Dim dbch_reserved As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> Structure DEV_BROADCAST_DEVICEINTERFACE
        Dim dbcc_size As Integer
        Dim dbcc_devicetype As Integer
        Dim dbcc_reserved As Integer
        Dim dbcc_classguid As Guid
        Dim dbcc_name As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)> Structure SP_DEVICE_INTERFACE_DATA
        Dim cbSize As Integer
        Dim InterfaceClassGuid As Guid
        Dim Flags As Integer
        Dim Reserved As IntPtr
    End Structure

    Declare Auto Function SetupDiGetClassDevs Lib "setupapi.dll" _
        (ByRef ClassGuid As Guid, _
         ByVal Enumerator As IntPtr, _
         ByVal hwndParent As IntPtr, _
         ByVal Flags As Integer) As IntPtr

    Declare Function SetupDiEnumDeviceInterfaces Lib "setupapi.dll" _
        (ByVal DeviceInfoSet As IntPtr, _
         ByVal DeviceInfoData As IntPtr, _
         ByRef InterfaceClassGuid As Guid, _
         ByVal MemberIndex As Integer, _
         ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA) As Boolean

    Declare Auto Function SetupDiGetDeviceInterfaceDetail Lib "setupapi.dll" _
        (ByVal DeviceInfoSet As IntPtr, _
         ByRef DeviceInterfaceData As SP_DEVICE_INTERFACE_DATA, _
         ByVal DeviceInterfaceDetailData As IntPtr, _
         ByVal DeviceInterfaceDetailDataSize As Integer, _
         ByRef RequiredSize As Integer, _
         ByVal DeviceInfoData As IntPtr) As Boolean

    Declare Function SetupDiDestroyDeviceInfoList Lib "setupapi.dll" _
        (ByVal DeviceInfoSet As IntPtr) As Boolean

    Declare Auto Function RegisterDeviceNotification Lib "user32.dll" _
        (ByVal hRecipient As IntPtr, _
         ByVal NotificationFilter As IntPtr, _
         ByVal Flags As Integer) As IntPtr

    Declare Function UnregisterDeviceNotification Lib "user32.dll" _
        (ByVal Handle As IntPtr) As Boolean

    ' Compares the device name in a WM_DEVICECHANGE message with devicePathName.
    ' A form's window is a Unicode window, so the name comes as UTF-16.

    Friend Function DeviceNameMatch(ByVal m As Message, ByVal devicePathName As String) As Boolean

        Dim header As DEV_BROADCAST_HDR = CType(Marshal.PtrToStructure(m.LParam, GetType(DEV_BROADCAST_HDR)), DEV_BROADCAST_HDR)

        If header.dbch_devicetype = DBT_DEVTYP_DEVICEINTERFACE Then
            Dim deviceName As String = Marshal.PtrToStringUni(New IntPtr(m.LParam.ToInt64 + DEV_BROADCAST_NAME_OFFSET))
            Return String.Compare(deviceName, devicePathName, True) = 0
        End If
        Return False

    End Function

    ' Fills devicePathNames with the path of each present device of the interface class,
    ' as far as the array reaches. True when at least one is found.

    Friend Function FindDeviceFromGuid(ByVal classGuid As Guid, ByRef devicePathNames() As String) As Boolean

        Dim deviceInfoSet As IntPtr = SetupDiGetClassDevs(classGuid, IntPtr.Zero, IntPtr.Zero, DIGCF_PRESENT Or DIGCF_DEVICEINTERFACE)
        Dim memberIndex As Integer = 0
        Dim interfaceData As New SP_DEVICE_INTERFACE_DATA
        Dim bufferSize As Integer

        interfaceData.cbSize = Marshal.SizeOf(interfaceData)

        Do While memberIndex <= UBound(devicePathNames)
            If Not SetupDiEnumDeviceInterfaces(deviceInfoSet, IntPtr.Zero, classGuid, memberIndex, interfaceData) Then
                Exit Do
            End If

            ' The first call asks for the size of SP_DEVICE_INTERFACE_DETAIL_DATA with the path.
            SetupDiGetDeviceInterfaceDetail(deviceInfoSet, interfaceData, IntPtr.Zero, 0, bufferSize, IntPtr.Zero)
            Dim detailData As IntPtr = Marshal.AllocHGlobal(bufferSize)
            Try
                ' cbSize is the size of the structure with a one-character path: 8 on 64-bit,
                ' the DWORD and one character on 32-bit.
                Marshal.WriteInt32(detailData, If(IntPtr.Size = 8, 8, 4 + Marshal.SystemDefaultCharSize))
                If SetupDiGetDeviceInterfaceDetail(deviceInfoSet, interfaceData, detailData, bufferSize, bufferSize, IntPtr.Zero) Then
                    devicePathNames(memberIndex) = Marshal.PtrToStringAuto(New IntPtr(detailData.ToInt64 + 4))
                End If
            Finally
                Marshal.FreeHGlobal(detailData)
            End Try
            memberIndex = memberIndex + 1
        Loop

        SetupDiDestroyDeviceInfoList(deviceInfoSet)
        Return memberIndex > 0

    End Function

    ' Asks for WM_DEVICECHANGE messages about devices of the interface class to be sent to the
    ' form's window.

    Friend Function RegisterForDeviceNotifications(ByVal devicePathName As String, ByVal formHandle As IntPtr, ByVal classGuid As Guid, ByRef deviceNotificationHandle As IntPtr) As Boolean

        Dim filter As New DEV_BROADCAST_DEVICEINTERFACE
        filter.dbcc_size = Marshal.SizeOf(filter)
        filter.dbcc_devicetype = DBT_DEVTYP_DEVICEINTERFACE
        filter.dbcc_classguid = classGuid

        Dim filterBuffer As IntPtr = Marshal.AllocHGlobal(filter.dbcc_size)
        Try
            Marshal.StructureToPtr(filter, filterBuffer, False)
            deviceNotificationHandle = RegisterDeviceNotification(formHandle, filterBuffer, DEVICE_NOTIFY_WINDOW_HANDLE)
        Finally
            Marshal.FreeHGlobal(filterBuffer)
        End Try

        Return deviceNotificationHandle <> IntPtr.Zero

    End Function

    Friend Sub StopReceivingDeviceNotifications(ByVal deviceNotificationHandle As IntPtr)

        UnregisterDeviceNotification(deviceNotificationHandle)

    End Sub

End Class
