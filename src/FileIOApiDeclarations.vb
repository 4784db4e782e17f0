Option Explicit On

' kernel32 declarations for opening and closing a HID by its device path.

Friend Module FileIOApiDeclarations

    ''' <summary>
    ''' GENERIC_READ and GENERIC_WRITE are combined with Or for dwDesiredAccess; the &amp;H80000000
    ''' literal is the Integer -2147483648, so the read right sits in the sign bit.
    ''' </summary>
    Public Const GENERIC_READ As Integer = &H80000000
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const FILE_SHARE_READ As Integer = &H1
    Public Const FILE_SHARE_WRITE As Integer = &H2
    Public Const OPEN_EXISTING As Integer = 3
    ''' <summary>
    ''' CreateFile returns this value instead of a handle when the open fails, so its result must be
    ''' compared with it before the handle is used.
    ''' </summary>
    Public Const INVALID_HANDLE_VALUE As Integer = -1

    <StructLayout(LayoutKind.Sequential)> Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Integer
    End Structure

    ''' <summary>
    ''' Auto with LPTStr marshals lpFileName as UTF-16 and binds to CreateFileW on Unicode Windows;
    ''' the returned handle is what the HidD_ calls and CloseHandle take.
    ''' </summary>
    Public Declare Auto Function CreateFile Lib "kernel32" _
        (<MarshalAs(UnmanagedType.LPTStr)> ByVal lpFileName As String, _
         ByVal dwDesiredAccess As Integer, _
         ByVal dwShareMode As Integer, _
         ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, _
         ByVal dwCreationDisposition As Integer, _
         ByVal dwFlagsAndAttributes As Integer, _
         ByVal hTemplateFile As Integer) As Integer

    Public Declare Function CloseHandle Lib "kernel32" _
        (ByVal hObject As Integer) As Boolean

End Module
