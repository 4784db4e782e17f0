Option Explicit On

' HID.dll declarations and the structures they fill, in Windows' layout.

Friend Module HidApiDeclarations

    ''' <summary>
    ''' Windows expects Size to hold the structure's marshalled size before HidD_GetAttributes fills
    ''' the vendor ID, product ID and version number.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure HIDD_ATTRIBUTES
        Dim Size As Integer
        Dim VendorID As Short
        Dim ProductID As Short
        Dim VersionNumber As Short
    End Structure

    ''' <summary>
    ''' Usage comes before UsagePage as in Windows' HIDP_CAPS; the three ByteLength fields count the
    ''' report ID byte too, and the 17 reserved Shorts keep the count fields at their native
    ''' offsets.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> Public Structure HIDP_CAPS
        Dim Usage As Short
        Dim UsagePage As Short
        Dim InputReportByteLength As Short
        Dim OutputReportByteLength As Short
        Dim FeatureReportByteLength As Short
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=17)> Dim Reserved() As Short
        Dim NumberLinkCollectionNodes As Short
        Dim NumberInputButtonCaps As Short
        Dim NumberInputValueCaps As Short
        Dim NumberInputDataIndices As Short
        Dim NumberOutputButtonCaps As Short
        Dim NumberOutputValueCaps As Short
        Dim NumberOutputDataIndices As Short
        Dim NumberFeatureButtonCaps As Short
        Dim NumberFeatureValueCaps As Short
        Dim NumberFeatureDataIndices As Short
    End Structure

    Public Declare Function HidD_GetAttributes Lib "HID.dll" _
        (ByVal HidDeviceObject As Integer, _
         ByRef Attributes As HIDD_ATTRIBUTES) As Boolean

    ''' <summary>
    ''' The preparsed data belongs to HID.dll, so every successful call needs a matching
    ''' HidD_FreePreparsedData, as Hid.GetDeviceCapabilities does right after reading the
    ''' capabilities.
    ''' </summary>
    Public Declare Function HidD_GetPreparsedData Lib "HID.dll" _
        (ByVal HidDeviceObject As Integer, _
         ByRef PreparsedData As IntPtr) As Boolean

    Public Declare Function HidD_FreePreparsedData Lib "HID.dll" _
        (ByVal PreparsedData As IntPtr) As Boolean

    ''' <summary>
    ''' Returns an Integer status code rather than a Boolean; Out marks Capabilities as written by
    ''' the call only, so nothing is copied in.
    ''' </summary>
    Public Declare Function HidP_GetCaps Lib "HID.dll" _
        (ByVal PreparsedData As IntPtr, _
         <Out()> ByRef Capabilities As HIDP_CAPS) As Integer

    Public Declare Function HidD_SetNumInputBuffers Lib "HID.dll" _
        (ByVal HidDeviceObject As Integer, _
         ByVal NumberBuffers As Integer) As Boolean

    Public Declare Function HidD_GetNumInputBuffers Lib "HID.dll" _
        (ByVal HidDeviceObject As Integer, _
         ByRef NumberBuffers As Integer) As Boolean

    Public Declare Function HidD_FlushQueue Lib "HID.dll" _
        (ByVal HidDeviceObject As Integer) As Boolean

    ''' <summary>
    ''' The array is passed as a pointer to its first byte; byte 0 carries the report ID, and the
    ''' length given is that of the whole array.
    ''' </summary>
    Public Declare Function HidD_SetOutputReport Lib "HID.dll" _
        (ByVal HidDeviceObject As Integer, _
         ByVal lpReportBuffer() As Byte, _
         ByVal ReportBufferLength As Integer) As Boolean

End Module
