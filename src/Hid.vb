Option Explicit On

' The HID's attributes and capabilities, and the HID.dll calls that frmMain makes through them.

Friend Class Hid

    Public Capabilities As HIDP_CAPS
    Public DeviceAttributes As HIDD_ATTRIBUTES

    ' Sends an Output report over the control endpoint (a Set_Report request).

    Friend Class OutputReportViaControlTransfer

        ' reportBuffer holds the report ID in byte 0, then the report's data.

        Friend Function Write(ByVal reportBuffer() As Byte, ByVal deviceHandle As Integer) As Boolean

            Return HidD_SetOutputReport(deviceHandle, reportBuffer, reportBuffer.Length)

        End Function

    End Class

    ' Reads the device's capabilities from its preparsed data.

    Friend Function GetDeviceCapabilities(ByVal hidHandle As Integer) As HIDP_CAPS

        Dim preparsedData As IntPtr
        Dim deviceCapabilities As HIDP_CAPS

        If HidD_GetPreparsedData(hidHandle, preparsedData) Then
            HidP_GetCaps(preparsedData, deviceCapabilities)
            HidD_FreePreparsedData(preparsedData)
        End If

        Return deviceCapabilities

    End Function

    ' Tells a system mouse (usage page 1, usage 2) or keyboard (usage page 1, usage 6),
    ' which Windows opens for reading and writing only to itself.

    Friend Function GetHIDUsage(ByVal deviceCapabilities As HIDP_CAPS) As String

        If deviceCapabilities.UsagePage = 1 And deviceCapabilities.Usage = 2 Then
            Return "mouse"
        ElseIf deviceCapabilities.UsagePage = 1 And deviceCapabilities.Usage = 6 Then
            Return "keyboard"
        End If
        Return ""

    End Function

    Friend Function SetNumberOfInputBuffers(ByVal hidHandle As Integer, ByVal numberOfInputBuffers As Integer) As Boolean

        Return HidD_SetNumInputBuffers(hidHandle, numberOfInputBuffers)

    End Function

    Friend Function GetNumberOfInputBuffers(ByVal hidHandle As Integer, ByRef numberOfInputBuffers As Integer) As Boolean

        Return HidD_GetNumInputBuffers(hidHandle, numberOfInputBuffers)

    End Function

    ' Discards the Input reports waiting in the buffer.

    Friend Function FlushQueue(ByVal readHandle As Integer) As Boolean

        Return HidD_FlushQueue(readHandle)

    End Function

End Class
