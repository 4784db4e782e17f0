Option Explicit On

Imports System.Runtime.InteropServices

Friend Class frmMain

#Region "Windows Form Designer generated code "
	''' <summary>
	''' The first frmMain built becomes the default instance when DefInstance builds it or when
	''' frmMain holds the entry point. Later instances leave it unchanged.
	''' </summary>
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			' Set by DefInstance while it builds a form, so that form registers itself as the
			' default instance.
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' Assembly.EntryPoint is Nothing when the assembly has no entry point. The
				' exception that follows is swallowed, and no default instance is set here.
				Try 
					'For the start-up form, the first instance created is the default instance.
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'UPGRADE_NOTE: Die instance gelöscht wurde, um die Verankerung des Formulars zu verhindern. Klicken Sie hier, um weitere Informationen zu erhalten. 
	Private Shared m_vb6FormDefInstance As frmMain
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmMain
		Get
			' Builds a new default form once the old one is disposed, rather than returning a
			' disposed one.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmMain()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
#End Region 
	' Stores handles that allow access to a device.

    Dim DeviceNotificationHandle As IntPtr
    Dim ExclusiveAccess As Boolean
    Dim HIDHandle As Integer
    Dim HIDUsage As String

    ' A HID object, where its public properties will be used for device communication.
    ' Will be initialized as the first calling Method in the module.

    Dim MyDeviceDetected As Boolean
    Dim MyDevicePathName As String
    Dim MyHID As New Hid
    Dim ReadHandle As Integer
    Dim WriteHandle As Integer
    Dim RemoveMessageSent As Boolean

    ' Active debugging methods.

    Dim MyDebugging As New Debugging

    ' For receiving WM_DEVICECHANGE messages, handled in DeviceManagement.vb.
    ' For obtaining a Notification handle needed to unregister for further messages.

    Dim MyDeviceManagement As New DeviceManagement

    Friend frmMy As frmMain

    ' ***********************************************************************************
    ' *** ValneMex PROTOTYPE ENUMS and CONSTANTS ***
    ' ***********************************************************************************
    ' *** ValneMex VENDOR IDS ***

    Enum VALNEMEX_VENDOR_ID_TYP
        ''' <summary>
        ''' Same value as the designer's default vendor ID text "16D0". The search compares against
        ''' the text box, not this constant.
        ''' </summary>
        VALNEMEX_VID = &H16D0
    End Enum

    ''' <summary>
    ''' FindTheHid accepts any product ID from PID_CDC_ONLY to PID_HID by a range test, so these
    ''' four values must stay consecutive. A product ID outside that range is never detected.
    ''' </summary>
    Enum VALNEMEX_PRODUCT_ID_TYP
        PID_HID = &H819  '2073
        PID_CDC = &H818  '2072
        PID_HID_ONLY = &H817  '2071
        PID_CDC_ONLY = &H816  '2070
    End Enum

    ' Declare a delegate that allows access to frmMain from another thread.
    Private Delegate Sub MarshalToForm(ByVal action As String, ByVal textToAdd As String)
    ''' <summary>
    ''' EndInvoke on this delegate returns myDeviceDetected, readBuffer and success through ByRef
    ''' arguments placed before the IAsyncResult, as GetInputReportData does.
    ''' </summary>
    Private Delegate Sub ReadInputReportDelegate( _
                     ByVal readHandle As Integer, _
                     ByVal hidHandle As Integer, _
                     ByVal writeHandle As Integer, _
                     ByRef myDeviceDetected As Boolean, _
                     ByRef readBuffer() As Byte, _
                     ByRef success As Boolean)

    ' ************************************************************************************
    ' *** HID API Declarations ***

    Public Declare Sub HidD_GetHidGuid Lib "HID.dll" _
        (ByRef HidGuid As System.Guid)

    ' ************************************************************************************
    ' *** Methods ***

    ' Process WM_DEVICECHANGE messages

    Friend Sub OnDeviceChange(ByVal m As System.Windows.Forms.Message)

        Try


            If (m.WParam.ToInt32 = DeviceManagement.DBT_DEVICEARRIVAL) Then

                If (MyDeviceManagement.DeviceNameMatch(m, MyDevicePathName)) Then

                    ' Insert code here to access the device after arrival.
                    ' Good design practice dictates checking to see if the device is the one we want,
                    ' that is, use the PnPInformation property to compare Vendor and Product IDs or another
                    ' unique identifier before accessing the device.
                    lstResults.Items.Add("ADMITTO detected.")

                End If

            ElseIf (m.WParam.ToInt32 = DeviceManagement.DBT_DEVICEREMOVECOMPLETE) Then

                If (MyDeviceManagement.DeviceNameMatch(m, MyDevicePathName)) Then

                    ' Insert code here to release the device after receiving a WM_DEVICEREMOVECOMPLETE message,
                    ' that is, close open file handles.
                    ' You can check the PnPInformation property to determine whether the device of interest is being removed.

                    If (RemoveMessageSent = False) Then
                        lstResults.Items.Add("ADMITTO removed.")
                        ' The removal is logged once per detection; FindTheHid clears the flag on
                        ' its next match.
                        RemoveMessageSent = True
                    End If
                    ' DefInstance is this form when it is the start-up form, so this hides the
                    ' send button on the visible window.
                    frmMain.DefInstance.cmdOnce.Hide()

                    'Device has to reregister with windows and disable the Device
                    frmMain.DefInstance.cboProductId.Items.Clear()
                    If Not (HIDHandle = 0) Then
                        Call CloseHandle(HIDHandle)
                        HIDHandle = 0
                    End If

                    'Device has to reregister with windows and disable the Device
                    If Not (ReadHandle = 0) Then
                        Call CloseHandle(ReadHandle)
                        ReadHandle = 0
                    End If

                    'Device has to reregister with windows and disable the Device
                    If Not (WriteHandle = 0) Then
                        Call CloseHandle(WriteHandle)
                        WriteHandle = 0
                    End If
                    ' frmMy is this form once Load has run. Clearing the flag makes the next send
                    ' search for the device again.
                    frmMy.MyDeviceDetected = False


                Else
                    'Device has to reregister with windows and disable the HID
                    If Not (HIDHandle = 0) Then
                        Call CloseHandle(HIDHandle)
                        HIDHandle = 0
                    End If

                    'Device has to reregister with windows and disable the HID
                    If Not (ReadHandle = 0) Then
                        Call CloseHandle(ReadHandle)
                        ReadHandle = 0
                    End If

                    'Device has to reregister with windows and disable the HID
                    If Not (WriteHandle = 0) Then
                        Call CloseHandle(WriteHandle)
                        WriteHandle = 0
                    End If
                    ' The handles are closed, so the next send searches for the device again.
                    frmMy.MyDeviceDetected = False

                End If

            End If

            ScrollToBottomOfListBox()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Find the HID and return True if found, False if not found.

    Private Function FindTheHid() As Boolean

        Try
            ' Holds up to 128 device paths; the search loop never goes past index 127.
            Dim Buffer(127) As String   ' A buffer for storing all or part of the Usage and Vendor page values from class GUID interfaces.
            Dim Found As Boolean    ' True if the function found the device.
            Dim HidGuid As System.Guid = System.Guid.Empty  ' The HID Guid.
            Dim myProductID As Short    ' A myProductID number retrieved by the Form's text box.
            Dim myVendorID As Short     ' A myVendorID number retrieved by the Form's text box.
            Dim SecurityAttributes As FileIOApiDeclarations.SECURITY_ATTRIBUTES    ' A SECURITY_ATTRIBUTES type for passing to the CreateFile function.
            Dim ProductIdIndex As Int32
            ' Initialize.
            Found = False
            MyDeviceDetected = False

            ' Set the SecurityAttributes structure's bInheritHandle member to allow the returned Child process handle to be inherited by child processes.
            ' Set the lpSecurityDescriptor member to Nothing.
            With SecurityAttributes
                .lpSecurityDescriptor = 0
                .bInheritHandle = True
                .nLength = Len(SecurityAttributes)
            End With

            lstResults.Items.Clear()
            ' Only the vendor ID from the text box takes part in the match; myProductID is not
            ' compared.
            GetVendorAndProductIDsFromTextBoxes(myVendorID, myProductID)

            ' Get the GUID for the HID class.

            HidD_GetHidGuid(HidGuid)


            ' Fill an array with the device path names of all attached HIDs.
            Found = MyDeviceManagement.FindDeviceFromGuid(HidGuid, Buffer)

            ' If there is at least one HID, attempt to read the Vendor and Product IDs. 

            If Found = True Then

                Dim MemberIndex As Integer = 0

                ' Each pass opens a path with access 0. That allows attribute queries even on HIDs
                ' the system holds open, such as keyboards.
                Do

                    ' ***
                    ' API function: CreateFile
                    ' Purpose: retrieves a handle to the device.

                    HIDHandle = CreateFile _
                           (Buffer(MemberIndex), _
                           0, _
                           FILE_SHARE_READ Or FILE_SHARE_WRITE, _
                           SecurityAttributes, _
                           OPEN_EXISTING, _
                           0, _
                           0)
                    ' The list is cleared on every pass, and the loop ends at the first match, so
                    ' it holds at most one entry and ProductIdIndex is 0 at each insert.
                    frmMain.DefInstance.cboProductId.Items.Clear()
                    ' ***
                    ' API function: HidD_GetAttributes
                    ' Purpose: retrieves the Vendor ID, Product ID, and Product Version Number.
                    ' Requires: A handle to a HID.
                    ' Returns: True on success, False on failure.

                    If Not (HIDHandle = INVALID_HANDLE_VALUE) Then
                        ' Set the Size property of the HIDD_ATTRIBUTES structure.
                        MyHID.DeviceAttributes.Size = Marshal.SizeOf(MyHID.DeviceAttributes)

                        ' Obtain the Vendor ID, Product ID, and Version Number.

                        Dim Success As Boolean = HidD_GetAttributes(HIDHandle, MyHID.DeviceAttributes)

                        If (Success) Then
                            ' A match needs the vendor ID from the text box, a product ID from
                            ' &H816 to &H819 and "mi_00" or "mi_02" in the device path. IndexOf is
                            ' case-sensitive here, and the text must be found past position 0.
                            If MyHID.DeviceAttributes.VendorID = myVendorID And (MyHID.DeviceAttributes.ProductID <= VALNEMEX_PRODUCT_ID_TYP.PID_HID) And (MyHID.DeviceAttributes.ProductID >= VALNEMEX_PRODUCT_ID_TYP.PID_CDC_ONLY) And ((Buffer(MemberIndex).IndexOf("mi_00") > 0) Or (Buffer(MemberIndex).IndexOf("mi_02") > 0)) Then

                                ' Shown only on a match; OnDeviceChange hides it again when the
                                ' unit is removed.
                                frmMain.DefInstance.cmdOnce.Show()
                                ' Re-arms the one-time removal message for this newly found unit.
                                RemoveMessageSent = False
                                'Daten aus MyHID.DeviceAttributes.ProductID nach Hex konvertieren und mit 0 auf 4 Stellen aufzufüllen und dahinter IS_HID oder IS_CDC
                                If MyHID.DeviceAttributes.ProductID = VALNEMEX_PRODUCT_ID_TYP.PID_HID Then
                                    ' Pads the hex product ID to four digits: Hex(&H819) is "819",
                                    ' so StrDup adds one "0" to give "0819", followed by the type
                                    ' suffix.
                                    frmMain.DefInstance.cboProductId.Items.Insert(ProductIdIndex, StrDup(4 - Hex(VALNEMEX_PRODUCT_ID_TYP.PID_HID).Length, "0") & Hex(VALNEMEX_PRODUCT_ID_TYP.PID_HID) & "-HID-ADMITTO")
                                    lstResults.Items.Add("HID-ADMITTO with HID-Control channel detected:")
                                ElseIf MyHID.DeviceAttributes.ProductID = VALNEMEX_PRODUCT_ID_TYP.PID_CDC Then
                                    frmMain.DefInstance.cboProductId.Items.Insert(ProductIdIndex, StrDup(4 - Hex(VALNEMEX_PRODUCT_ID_TYP.PID_CDC).Length, "0") & Hex(VALNEMEX_PRODUCT_ID_TYP.PID_CDC) & "-CDC-ADMITTO")
                                    lstResults.Items.Add("CDC-ADMITTO with HID-Control channel detected:")
                                ElseIf MyHID.DeviceAttributes.ProductID = VALNEMEX_PRODUCT_ID_TYP.PID_CDC_ONLY Then
                                    frmMain.DefInstance.cboProductId.Items.Insert(ProductIdIndex, StrDup(4 - Hex(VALNEMEX_PRODUCT_ID_TYP.PID_CDC_ONLY).Length, "0") & Hex(VALNEMEX_PRODUCT_ID_TYP.PID_CDC_ONLY) & "-CDC-ONLY-ADMITTO")
                                    lstResults.Items.Add("CDC-ADMITTO without HID-Control channel detected:")
                                ElseIf MyHID.DeviceAttributes.ProductID = VALNEMEX_PRODUCT_ID_TYP.PID_HID_ONLY Then
                                    frmMain.DefInstance.cboProductId.Items.Insert(ProductIdIndex, StrDup(4 - Hex(VALNEMEX_PRODUCT_ID_TYP.PID_HID_ONLY).Length, "0") & Hex(VALNEMEX_PRODUCT_ID_TYP.PID_HID_ONLY) & "- ADMITTO ohne Steuerkanal")
                                    lstResults.Items.Add("HID-ADMITTO without HID-Control channel detected:")
                                Else
                                    frmMain.DefInstance.cboProductId.Items.Insert(ProductIdIndex, StrDup(4 - Hex(MyHID.DeviceAttributes.ProductID).Length, "0") & Hex(MyHID.DeviceAttributes.ProductID) & "-kein valnemex-ADMITTO")
                                    lstResults.Items.Add("no ADMITTO detected:")
                                End If
                                ' The list holds only the entry inserted above, so index 0 is
                                ' valid here.
                                frmMain.DefInstance.cboProductId.SelectedIndex = 0

                                ProductIdIndex = ProductIdIndex + 1

                                ScrollToBottomOfListBox()

                                ' Save the DevicePathName for OnDeviceChange().

                                MyDeviceDetected = True
                                ' OnDeviceChange compares against this path to tell this unit's
                                ' arrival and removal from other devices, and the read and write
                                ' handles are opened on it.
                                MyDevicePathName = Buffer(MemberIndex)

                            Else
                                MyDeviceDetected = False
                                ' A non-matching device has its handle closed. Only the matching
                                ' device's handle stays open in HIDHandle for the capability and
                                ' buffer queries below.
                                Success = CloseHandle(HIDHandle)
                            End If
                        Else
                            MyDeviceDetected = False
                            Success = CloseHandle(HIDHandle)
                        End If
                    End If

                    MemberIndex = MemberIndex + 1
                Loop Until (MyDeviceDetected = True) Or (MemberIndex = UBound(Buffer) + 1)

            End If

            If MyDeviceDetected = True Then

                ' Register to receive device notifications.

                ' Perform registration, releasing the one from an earlier search.

                MyDeviceManagement.StopReceivingDeviceNotifications(DeviceNotificationHandle)
                Dim Success As Boolean = MyDeviceManagement.RegisterForDeviceNotifications(MyDevicePathName, _
                                                                                           frmMy.Handle, _
                                                                                           HidGuid, _
                                                                                           DeviceNotificationHandle)

                ' Get the device's capablities.

                MyHID.Capabilities = MyHID.GetDeviceCapabilities(HIDHandle)

                ' Read and write handles are opened only when registering for notifications
                ' succeeded.
                If (Success = True) Then
                    ' Find out if the device is a system mouse or keyboard.

                    HIDUsage = MyHID.GetHIDUsage(MyHID.Capabilities)

                    ' Get the number of input buffers.

                    GetInputReportBufferSize()

                    ' ***
                    ' Get a handle for reading from the device.

                    ReadHandle = CreateFile _
                           (MyDevicePathName, _
                           GENERIC_READ, _
                           FILE_SHARE_READ Or FILE_SHARE_WRITE, _
                           SecurityAttributes, _
                           OPEN_EXISTING, _
                           &H40000000, _
                           0)

                    ' An invalid read handle is treated as a unit working as a system keyboard
                    ' without a control channel. WriteHandle is not opened then, and no report can
                    ' be sent.
                    If ReadHandle = INVALID_HANDLE_VALUE Then
                        ExclusiveAccess = True
                        lstResults.Items.Add("ADMITTO is configured as a system Keyboard.")
                        lstResults.Items.Add("Please activate HID control channel for configuration of the ADMITTO.")
                        lstResults.Items.Add("")
                        ScrollToBottomOfListBox()
                    Else
                        ' Allows Input and Output reports to be read from the HID even though it's under the control of a system driver.
                        WriteHandle = CreateFile _
                              (MyDevicePathName, _
                              (GENERIC_WRITE), _
                               (FILE_SHARE_READ Or FILE_SHARE_WRITE), _
                               SecurityAttributes, _
                               OPEN_EXISTING, _
                               0, _
                               0)

                        ' Flush any waiting reports in the input buffer. (optional)

                        MyHID.FlushQueue(ReadHandle)

                    End If

                End If
            Else
                lstResults.Items.Add("No valnemex ADMITTO detected.")
                cmdOnce.Enabled = True
                ScrollToBottomOfListBox()
            End If

            FindTheHid = MyDeviceDetected


        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Function

    ' Access form-related properties through a delegate. 

    Private Sub AccessForm(ByVal action As String, ByVal formText As String)

        Try


            ' Action names must match the Case labels exactly; an unknown name does nothing.
            Select Case action

                Case "AddItemToListBox"
                    ' Adds items to the ListBox that displays incoming data.

                    lstResults.Items.Add(formText)

                Case "EnableCmdOnce"
                    ' Enables the button that sends the parameters.

                    cmdOnce.Enabled = True

                Case "ScrollToBottomOfListBox"
                    ' Scrolls to the bottom of the ListBox.

                    lstResults.SelectedIndex = lstResults.Items.Count - 1

                Case Else

            End Select
        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' ------------------------------------------------------------------------------------

    ' Finds and displays matching devices.

    Private Sub cmdFindDevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindDevice.Click

        Try


            FindTheHid()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Send the selected parameters to the device.

    Private Sub cmdOnce_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOnce.Click

        Try


            ' The button stays disabled until something re-enables it: a failed search, an
            ' exchange without valid handles, an exchange where the unit reports an input report
            ' length, or a completed asynchronous read.
            cmdOnce.Enabled = False

            ReadAndWriteToDevice()


        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Function for readability

    Private Sub DeviceHasChanged()

        Try


            ' Notifications are registered only after a successful detection, so only then is
            ' there a handle to release.
            If (MyDeviceDetected = True) Then
                ' Stop receiving notification messages. 

                ' Call StopReceivingDeviceNotifications() to stop receiving notification messages.

                MyDeviceManagement.StopReceivingDeviceNotifications(DeviceNotificationHandle)
                DeviceNotificationHandle = IntPtr.Zero

            End If

            ' After a vendor ID change, the next send searches again instead of using the old
            ' device.
            MyDeviceDetected = False

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Read and write to the sample device.
    ' API functions: CloseHandle
    ' CreateFile
    ' WriteFile
    ' Exchanges the byte arrays between Output and Input Reports
    ' Purpose: receives one Input report from the device
    '          sends one Output report to the device
    ' Accessible values: The methods use these variables:
    '                    private numberOfInputBuffers
    '                    myDeviceDetected (tested by all methods)
    '                    Readhandle
    '                    WriteHandle
    ' Accessible values: This method uses these variables:
    '                    private inputReportByteLength
    '                    private inputReportBuffer For receiving an Input report.
    '                    private outputReportBuffer(OutputReportByteLength) For sending an Output report.
    '                    OutputReportByteLength

    ' Results are displayed to lstResults.

    Private Sub ExchangeInputAndOutputReports()

        Try


            Dim StringToDisplay As String   ' A string to display the contents of the Output report
            ' Stores the handles that allow access to the device.

            Dim ByteIndex As Integer    ' Loop control variable
            Dim MyInputReportBuffer() As Byte
            Dim MyOutputReportBuffer() As Byte
            Dim Steuerbits As Byte
            ' Initialize.

            Dim Success As Boolean = False

            ' ***
            ' Verify that the device has been detected, a device has been detected, and a device is attached.

            If (Not (ReadHandle = INVALID_HANDLE_VALUE) And Not (WriteHandle = INVALID_HANDLE_VALUE)) Then

                ' Don't attempt to exchange reports if valid handles aren't available (as with a mouse or keyboard under
                ' Windows 2000 and later.

                'The ADMITTO only has the ability to send input report data and will ignore any data sent to it with the
                'OutputReport in HID-Mode over control channel. Nevertheless, this is the way to get configuration data to the
                'PRIMO here according to our known documentation. To configure in CDC-Mode a Terminal software like Tera-Term is
                'mandatory

                If (MyHID.Capabilities.OutputReportByteLength > 0) Then

                    ' Set the size of the Output report buffer.

                    ReDim MyOutputReportBuffer(MyHID.Capabilities.OutputReportByteLength - 1)

                    ' ***
                    ' Set the first byte of the Output and Feature reports to 0 for output data.
                    ' (Report IDs are only required when more than one report is present for the item.
                    ' When a device uses just one report, its value is 0.)

                    MyOutputReportBuffer(0) = 0

                    ' CByte throws OverflowException when SelectedIndex is -1, so every combo box
                    ' read here needs a selection; InitializeDisplay sets one for each.
                    If (CByte(cboOpMode.SelectedIndex) = 0) Then
                        MyOutputReportBuffer(1) = 1
                    Else
                        MyOutputReportBuffer(1) = 0
                    End If


                    If (CByte(cboBootloader.SelectedIndex) = 0) Then
                            ' bootloader off
                            Steuerbits = &H0
                        Else
                            ' bootloader on
                            Steuerbits = &H2
                        End If

                        'HID control channel needs to be enabled everytime, when the CDC control channel was configured over the HID control channel
                        MyOutputReportBuffer(1) = MyOutputReportBuffer(1) + Steuerbits

                        ' Byte 2 is the baud rate index: 0 for 9600 up to 4 for 115200.
                        MyOutputReportBuffer(2) = CType(cboBaudrate.SelectedIndex, Byte)

                        ' The data bits index 0-3 (5 to 8 bits) fills bits 0-1; stop bits and
                        ' parity are added on top.
                        MyOutputReportBuffer(3) = CType(cboDatabits.SelectedIndex, Byte)


                    ' stop bits

                    If (CByte(cboStopbits.SelectedIndex) = 0) Then
                        ' 1 stop bit
                        Steuerbits = &H0
                    Else
                        ' 2 stopbits
                        Steuerbits = &H4
                    End If

                    MyOutputReportBuffer(3) = MyOutputReportBuffer(3) + Steuerbits

                    If (CByte(cboParity.SelectedIndex) = 0) Then
                        ' kein parity
                        Steuerbits = &H0

                        'has parity
                    ElseIf (CByte(cboParity.SelectedIndex) = 1) Then
                        Steuerbits = &H8
                    ElseIf (CByte(cboParity.SelectedIndex) = 2) Then
                        Steuerbits = &H18
                    ElseIf (CByte(cboParity.SelectedIndex) = 3) Then
                        Steuerbits = &H28
                    Else
                        Steuerbits = &H38
                    End If

                    ' Byte 3 holds the data bits in bits 0-1, two stop bits in bit 2 and parity in
                    ' bits 3-5. The fields don't overlap, so the sums never carry: 8 data bits, 2
                    ' stop bits and even parity give 3 + &H4 + &H18 = &H1F. The largest value is
                    ' &H3F.
                    MyOutputReportBuffer(3) = MyOutputReportBuffer(3) + Steuerbits

                    If (CByte(cboIfType.SelectedIndex) = 0) Then
                        ' Beeper deactivated.
                        Steuerbits = &H0
                    Else
                        Steuerbits = &H1
                    End If

                    ' Byte 4: bit 0 turns the beeper on.
                    MyOutputReportBuffer(4) = Steuerbits

                    'This is the language setting for the German vs. English PRIMO version. For the ADMITTO and the power PRIMO
                    'PRO this settings is always german
                    ' Byte 5 is the language index 0-6, in the order of InitializeDisplay.
                    MyOutputReportBuffer(5) = CType(cboSprache.SelectedIndex, Byte)

                    ' Bytes 6-8 are always sent as zero.
                    MyOutputReportBuffer(6) = &H0  'unused
                    MyOutputReportBuffer(7) = &H0  'unused
                    MyOutputReportBuffer(8) = &H0  'unused

                    Dim myHidReport As New Hid.OutputReportViaControlTransfer
                    ' Needs WriteHandle, opened with GENERIC_WRITE in FindTheHid.
                    Success = myHidReport.Write(MyOutputReportBuffer, WriteHandle)

                    If (Success) Then
                        lstResults.Items.Add("")
                        lstResults.Items.Add("Parameters sent to ADMITTO:")
                        ' Display the Output report buffer.
                        lstResults.Items.Add("Output Report Data:")
                        ' The first byte is the report ID
                        For ByteIndex = 1 To 8
                            ' Pads a one-digit hex value to two digits: &H3 shows as "03" and &H1F
                            ' as "1F".
                            If (Len(Hex(MyOutputReportBuffer(ByteIndex))) < 2) Then
                                StringToDisplay = "0" & Hex(MyOutputReportBuffer(ByteIndex))
                            Else
                                StringToDisplay = Hex(MyOutputReportBuffer(ByteIndex))
                            End If
                            lstResults.Items.Add(" " & StringToDisplay)

                        Next

                    Else
                        lstResults.Items.Add("")
                        lstResults.Items.Add("Error while sending parameters to ADMITTO.")

                    End If

          
                Else

                    lstResults.Items.Add("")
                    lstResults.Items.Add("ADMITTOs control channel deactivated.")

                End If

                ' Blocks the UI thread for one second after the write; the window doesn't repaint
                ' or respond meanwhile.
                System.Threading.Thread.Sleep(1000)
                Success = False

                'INPUT REPORT NICHT BENUTZT

                If (MyHID.Capabilities.InputReportByteLength > 0) Then

                    ' ***
                    ' Set the InputReportBuffer array to the size required for the longest report.
                    ' The first byte is the report ID

                    ReDim MyInputReportBuffer(MyHID.Capabilities.InputReportByteLength - 1)

                    ScrollToBottomOfListBox()

                    ' Re-enable the Send button.

                    cmdOnce.Enabled = True

                Else
                    lstResults.Items.Add("")
                    lstResults.Items.Add("Error while sending parameters to ADMITTO.")
                    lstResults.Items.Add("ADMITTO doesn't support USB Input report.")

                End If

            Else

                ' The device wasn't detected.
                lstResults.Items.Add("")
                lstResults.Items.Add("Configuration of ADMITTO over HID control channel failed.")
                lstResults.Items.Add("The ADMITTO is maybe configured as a System Keyboard without HID control channel.")
                lstResults.Items.Add("")
                ' The send can be tried again.
                cmdOnce.Enabled = True

            End If
            ScrollToBottomOfListBox()
        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub


    Private Sub frmMain_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed

        Try


            ' Perform necessary shutdown operations.

            Call Shutdown()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Try


            ' FindTheHid passes frmMy's window handle for device notifications, and OnDeviceChange
            ' clears its flag, so this must be set before either runs.
            frmMy = Me
            ' When this is the start-up form, DefInstance is this form, so this shows the form
            ' being loaded.
            frmMain.DefInstance.Show()

            ' Displays the initial form and then the initialized controls.

            ' Perform start-up operations.

            Startup()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Read InputReportBufferSize using HidD_GetNumInputBuffers.
    ' Windows XP and 2000 provide HidD_SetNumInputBuffers API function to allow users to set
    ' the number of input reports that Windows can store. (Windows Me and 98 store 32 reports.)
    ' Use case: for input reports that arrive faster than user code can handle the data.
    ' Buffering reports helps to prevent data loss.

    Private Sub GetInputReportBufferSize()

        Dim NumberOfInputBuffers As Integer
        Try

            ' Needs HIDHandle to be open from FindTheHid.
            Call MyHID.GetNumberOfInputBuffers(HIDHandle, NumberOfInputBuffers)

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Completion routine for an asynchronous Input report read.
    ' Because this call occurs on a different thread than the form's thread, the form could throw an exception if the sub 
    ' accesses it directly, so the results are passed to the form through MyMarshalToForm.

    Private Sub GetInputReportData(ByVal ar As System.IAsyncResult)


        Dim i As Integer    ' Loop counter
        Dim StringToDisplay As String   ' A message to display to the user in lstResults.

        ' The delegate that started the asynchronous call.
        Dim readInputReport As ReadInputReportDelegate

        Dim Success As Boolean

        Try
            ' Don't access the form's list box control from a different thread,
            ' because exceptions may result.
            Dim myInputReportBuffer As Byte()
            myInputReportBuffer = Nothing
            ' AsyncState must hold the delegate that began the call; any other object makes CType
            ' throw.
            readInputReport = CType(ar.AsyncState, ReadInputReportDelegate)

            ' Retrieve the return value of the asynchronous call.

            readInputReport.EndInvoke(MyDeviceDetected, myInputReportBuffer, Success, ar)
            If (ar.IsCompleted And Success = True) Then


                ' You cannot access the form's controls on the worker thread.
                ' Because this code executes on the worker thread,
                ' MarshalToForm.Invoke is used to allow the main thread to access
                ' the list box.

                ' Fill a string with the contents of the Input report buffer to display in the text box.

                MyMarshalToForm("AddItemToListBox", "An Input report has been read.")
                ' Byte 0 is the report ID; the loop below starts at 1, so the ID appears only on
                ' this line.
                MyMarshalToForm("AddItemToListBox", " Input Report ID: " & myInputReportBuffer(0))
                MyMarshalToForm("AddItemToListBox", " Input Report Data:")
                ' The first byte is the report ID

                For I = 1 To UBound(myInputReportBuffer)

                    If (Len(Hex(myInputReportBuffer(I))) < 2) Then
                        StringToDisplay = "0" & Hex(myInputReportBuffer(I))
                    Else
                        StringToDisplay = Hex(myInputReportBuffer(I))
                    End If
                    MyMarshalToForm("AddItemToListBox", " " & StringToDisplay)


                Next I

            Else
                MyMarshalToForm("AddItemToListBox", "The attempt to read an Input report has failed.")

            End If

            MyMarshalToForm("ScrollToBottomOfListBox", "")
            MyMarshalToForm("EnableCmdOnce", "")
        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' The VendorID and ProductId are defined in the declarations module and
    ' can be customized for different vendors and devices.
    ' (The VendorID only occurs with a single value for logo compliance.)
    ' Returns myVendorID and myProductID as Shorts.

    Private Sub GetVendorAndProductIDsFromTextBoxes(ByRef myVendorID As Short, _
                                                    ByRef myProductID As Short)


        ' Val reads the text as hex: "16D0" gives 5840.
        Try

            ' Returns myVendorID and myProductID as Shorts.
            ' The VendorID shows with the TextBox through the Hex value.

            myVendorID = Val("&h" & txtVendorID.Text)

            ' The product ID always comes back 0; products are matched by the product ID range in
            ' FindTheHid.
            myProductID = Val("&h" & 0)

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' List ComboBox entries are hard-coded to value.

    Private Sub InitializeDisplay()

        Try


            ' Each combo box sends its SelectedIndex as the raw code, so the insertion order here
            ' is the encoding the unit receives. Reordering or inserting items changes the bytes
            ' sent.
            frmMain.DefInstance.cboBaudrate.Items.Insert(0, "9600")
            frmMain.DefInstance.cboBaudrate.Items.Insert(1, "19200")
            frmMain.DefInstance.cboBaudrate.Items.Insert(2, "38400")
            frmMain.DefInstance.cboBaudrate.Items.Insert(3, "57600")
            frmMain.DefInstance.cboBaudrate.Items.Insert(4, "115200")
            frmMain.DefInstance.cboDatabits.Items.Insert(0, "5 data bits")
            frmMain.DefInstance.cboDatabits.Items.Insert(1, "6 data bits")
            frmMain.DefInstance.cboDatabits.Items.Insert(2, "7 data bits")
            frmMain.DefInstance.cboDatabits.Items.Insert(3, "8 data bits")
            frmMain.DefInstance.cboStopbits.Items.Insert(0, "1 stop bit")
            frmMain.DefInstance.cboStopbits.Items.Insert(1, "2 stop bits")
            frmMain.DefInstance.cboParity.Items.Insert(0, "No Parity")
            frmMain.DefInstance.cboParity.Items.Insert(1, "Odd Parity")
            frmMain.DefInstance.cboParity.Items.Insert(2, "Even Parity")
            frmMain.DefInstance.cboParity.Items.Insert(3, "Mark Parity")
            frmMain.DefInstance.cboParity.Items.Insert(4, "Space Parity")
            frmMain.DefInstance.cboSprache.Items.Insert(0, "de - german")
            frmMain.DefInstance.cboSprache.Items.Insert(1, "us - english")
            frmMain.DefInstance.cboSprache.Items.Insert(2, "fr - french")
            frmMain.DefInstance.cboSprache.Items.Insert(3, "es - spanish")
            frmMain.DefInstance.cboSprache.Items.Insert(4, "pt - portuguese")
            frmMain.DefInstance.cboSprache.Items.Insert(5, "it - italian")
            frmMain.DefInstance.cboSprache.Items.Insert(6, "ro - romanian")


            ' Operating Mode
            frmMain.DefInstance.cboOpMode.Items.Insert(0, "CDC-Mode")
            frmMain.DefInstance.cboOpMode.Items.Insert(1, "HID-Mode")

            ' Bootloader
            frmMain.DefInstance.cboBootloader.Items.Insert(0, "Bootloader inactive")
            frmMain.DefInstance.cboBootloader.Items.Insert(1, "BL active - FW-Update")

            frmMain.DefInstance.cboIfType.Items.Insert(0, "Beeper on interface inactive")
            frmMain.DefInstance.cboIfType.Items.Insert(1, "Beeper on interface active")

            frmMain.DefInstance.cboBaudrate.SelectedIndex = 0
            ' Index 3 is "8 data bits".
            frmMain.DefInstance.cboDatabits.SelectedIndex = 3
            frmMain.DefInstance.cboStopbits.SelectedIndex = 0
            frmMain.DefInstance.cboParity.SelectedIndex = 0
            frmMain.DefInstance.cboSprache.SelectedIndex = 0
            frmMain.DefInstance.cboOpMode.SelectedIndex = 0
            frmMain.DefInstance.cboBootloader.SelectedIndex = 0
            frmMain.DefInstance.cboIfType.SelectedIndex = 0
            ' The send button stays hidden until FindTheHid finds a match.
            frmMain.DefInstance.cmdOnce.Hide()
        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Marshal to the UI thread to access the form's controls from the worker thread.
    ' Uses a delegate with Invoke.

    Private Sub MyMarshalToForm(ByVal action As String, ByVal textToDisplay As String)

        ' Define and initialize an array for the parameters passed.

        Dim myArray() As Object = {action, _
                                   textToDisplay}

        ' Me.Invoke runs AccessForm on the UI thread and waits for it. The array must match
        ' MarshalToForm's two String parameters, in order.
        Dim myDelegate As New MarshalToForm(AddressOf Me.AccessForm)

        ' Invoke thread-safe method AccessForm on the main thread to 
        ' access the form controls.
        ' Myform passed myDelegate with the address of whatever method and myArray with the parameters.

        Me.Invoke(myDelegate, myArray)

    End Sub

    ' Find and configure the ADMITTO

    Private Sub ReadAndWriteToDevice()

        Try


            ' FindTheHid returns False when it throws, because its result is assigned only at its
            ' end, so a failed search leaves MyDeviceDetected False.
            If Not MyDeviceDetected Then

                ' Look for the device.

                MyDeviceDetected = FindTheHid()
                ' This pause and the one after the exchange both run on the UI thread, adding half
                ' a second each to the click.
                System.Threading.Thread.Sleep(500)
            End If

            If MyDeviceDetected Then

                ' Exchange Input and Output reports with the device.

                ExchangeInputAndOutputReports()
                System.Threading.Thread.Sleep(500)
            End If

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Scroll to the bottom of ListBox1.

    Private Sub ScrollToBottomOfListBox()
        Dim i As Int32
        Try
            ' Select the last item.

            lstResults.SelectedIndex = lstResults.Items.Count - 1

            ' Remove old lines when the list grows too long.
            If lstResults.Items.Count > 1000 Then
                ' When the list passes 1000 items, 800 are removed starting at index 1, keeping
                ' the first line: 1001 items leave 201.
                For i = 1 To 800
                    lstResults.Items.RemoveAt(1)
                Next

            End If

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Set and read InputReportBufferSize using HidP_GetCaps and HidD_SetNumInputBuffers
    ' to improve throughput for Windows XP and later.
    ' Windows XP and 2000 provide HidD_SetNumInputBuffers API function to allow users to set
    ' the number of input reports that Windows can store. (Windows Me and 98 store 32 reports.)
    ' Use case: for input reports that arrive faster than user code can handle the data.
    ' Buffering reports helps to prevent data loss.

    Private Sub SetInputReportBufferSize()

        Try


            Dim NumberOfInputBuffers As Integer


            ' Set the number of input buffers.

            NumberOfInputBuffers = 8

            ' Asks Windows to queue 8 input reports, then reads the count back; HIDHandle must be
            ' open.
            MyHID.SetNumberOfInputBuffers(HIDHandle, NumberOfInputBuffers)

            ' Get the number of input buffers.

            GetInputReportBufferSize()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Perform necessary shutdown operations.

    Private Sub Shutdown()

        Try


            ' Close open handles to the device.

            If Not (HIDHandle = 0) Then
                Call CloseHandle(HIDHandle)
            End If

            ' Close handles to the device.

            If Not (ReadHandle = 0) Then
                Call CloseHandle(ReadHandle)
            End If


            ' Close handles to the device.

            If Not (WriteHandle = 0) Then
                Call CloseHandle(WriteHandle)
            End If


            MyDeviceManagement.StopReceivingDeviceNotifications(DeviceNotificationHandle)

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    Private Sub Startup()

        Try


            ' Perform start-up operations.

            ' Initialize globals.

            MyHID = New Hid

            InitializeDisplay()

            ' Initialize the timer.

            tmrContinuousDataCollect.Enabled = False
            ' Overrides the designer's 1 ms interval. The timer stays disabled; once enabled, each
            ' tick runs one search and send.
            tmrContinuousDataCollect.Interval = 1000

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub


    Sub AddItemsToLstResults(ByRef ItemsToAdd As String)

        lstResults.Items.Add(ItemsToAdd)
    End Sub
    ' Read and write to the device.
    Private Sub tmrContinuousDataCollect_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrContinuousDataCollect.Tick

        Try


            ReadAndWriteToDevice()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' Stop using the current device when the Product ID changes.
    ' Requirements and accessible values: None. 
    ' Returns: None.

    Private Sub txtProductID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Try


            DeviceHasChanged()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    Private Sub txtVendorID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtVendorID.TextChanged

        Try


            DeviceHasChanged()

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Try


            ' Process device notifications while this is the active window.

            If m.Msg = DeviceManagement.WM_DEVICECHANGE Then


                ' Device notifications are handled first; the message still goes on to the base
                ' form afterwards.
                OnDeviceChange(m)
            End If


            ' Let the base form process the message.

            MyBase.WndProc(m)

        Catch ex As Exception
            HandleException(Me.Name, ex)
        End Try

    End Sub

    ' **************************************************************************************
    ' General purpose routines for debugging and displaying results

    ' A general exception handler that displays a message for unhandled exceptions.

    Public Shared Sub HandleException(ByVal moduleName As String, ByVal e As System.Exception)

        Try

            Dim sInfo As String
            Dim sTitle As String

            ' Display a message box.

            sInfo = "Exception: " & e.Message _
                & vbCrLf & "Module: " & moduleName _
                & vbCrLf & "Method: " & e.TargetSite.Name

            sTitle = "Unexpected Exception"

            MessageBox.Show(sInfo, sTitle, MessageBoxButtons.OK)

        Finally

        End Try

    End Sub


    Private Sub lstResults_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstResults.SelectedIndexChanged

    End Sub

    Private Sub GroupBoxSettings_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupBoxSettings.Enter

    End Sub

    Private Sub lblInterface_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInterface.Click

    End Sub

    Private Sub cboSprache_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSprache.SelectedIndexChanged

    End Sub
End Class
