' Plugging and unplugging (WndProc → OnDeviceChange), a new vendor ID (DeviceHasChanged) and
' closing the window (Shutdown).
Public Class DeviceChangeTests
    Inherits FormTest

    ' Hands the form a WM_DEVICECHANGE as Windows sends it: LParam points at a
    ' DEV_BROADCAST_DEVICEINTERFACE_W that names the device.
    Friend Shared Sub SendDeviceChange(form As frmMain, eventType As Integer, devicePath As String)
        ' The name is UTF-16 with a closing NUL because DeviceNameMatch reads it with
        ' PtrToStringUni, which stops at the first zero character.
        Dim name = Text.Encoding.Unicode.GetBytes(devicePath & ChrW(0))
        ' Size, device type, reserved word and the 16-byte class GUID take 28 bytes before the
        ' name, matching DEV_BROADCAST_NAME_OFFSET; a 10-character path gives 28 + 22 = 50.
        Dim size = 28 + name.Length
        Dim broadcast = Marshal.AllocHGlobal(size)
        Try
            Marshal.WriteInt32(broadcast, 0, size)
            ' Device type 5 is DBT_DEVTYP_DEVICEINTERFACE, the only type whose name
            ' DeviceNameMatch compares.
            Marshal.WriteInt32(broadcast, 4, 5)
            Marshal.WriteInt32(broadcast, 8, 0)
            Marshal.Copy(New Guid("4d1e55b2-f16f-11cf-88cb-001111000030").ToByteArray(), 0, broadcast + 12, 16)
            Marshal.Copy(name, 0, broadcast + 28, name.Length)
            Dim deviceChange = Message.Create(form.Handle, DeviceManagement.WM_DEVICECHANGE, New IntPtr(eventType), broadcast)
            ' WndProc is protected, so reflection invokes it, running the form's message handling
            ' synchronously before the buffer is freed.
            GetType(frmMain).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {deviceChange})
        Finally
            Marshal.FreeHGlobal(broadcast)
        End Try
    End Sub

    <Fact>
    Public Sub ArrivalAndRemovalOfTheFoundAdmitto()
        Dim form = Searched()
        Dim before = Results(form).Length

        ' Arrival and removal of the keyboard must leave the results list unchanged, since its
        ' path differs from the device the search found.
        SendDeviceChange(form, DeviceManagement.DBT_DEVICEARRIVAL, KeyboardLine.Split(" "c)(0))
        SendDeviceChange(form, DeviceManagement.DBT_DEVICEREMOVECOMPLETE, KeyboardLine.Split(" "c)(0))
        Assert.Equal(before, Results(form).Length)

        ' Upper-casing the path checks that matching ignores case; the repeated removal must add
        ' no second line.
        SendDeviceChange(form, DeviceManagement.DBT_DEVICEARRIVAL, AdmittoPath.ToUpper())
        SendDeviceChange(form, DeviceManagement.DBT_DEVICEREMOVECOMPLETE, AdmittoPath)
        SendDeviceChange(form, DeviceManagement.DBT_DEVICEREMOVECOMPLETE, AdmittoPath)
        Assert.Equal({"ADMITTO detected.", "ADMITTO removed."}, Results(form).Skip(before).ToArray())
        Assert.False(form.cmdOnce.Visible)
        Assert.Empty(form.cboProductId.Items)

        ' The device list still holds the device, so a new search finds it again and brings back
        ' the entry and the send button.
        form.cmdFindDevice.PerformClick()
        Assert.Equal("0819-HID-ADMITTO", form.cboProductId.Text)
        Assert.True(form.cmdOnce.Visible)
    End Sub

    <Fact>
    Public Sub RemovalOfAnotherDeviceLeavesTheAdmittoConfigurable()
        Dim form = Searched()

        SendDeviceChange(form, DeviceManagement.DBT_DEVICEREMOVECOMPLETE, KeyboardLine.Split(" "c)(0))
        form.cmdOnce.PerformClick()

        Assert.Contains("Parameters sent to ADMITTO:", Results(form))
    End Sub

    <Fact>
    Public Sub NewVendorIdMakesTheNextSendSearchAgain()
        Dim form = Searched()

        ' A vendor ID no listed device has makes the send search again and fail; restoring 16D0
        ' lets the next send find and configure the device.
        form.txtVendorID.Text = "1234"
        form.cmdOnce.PerformClick()
        Assert.Equal({"No valnemex ADMITTO detected."}, Results(form))

        form.txtVendorID.Text = "16D0"
        form.cmdOnce.PerformClick()
        Assert.Contains("HID-ADMITTO with HID-Control channel detected:", Results(form))
        Assert.Contains("Parameters sent to ADMITTO:", Results(form))
    End Sub

    <Fact>
    Public Sub ClosingTheWindowClosesHandlesAndStopsNotifications()
        Dim form = Searched()
        ' Counts the report lines written so far, so only those caused by closing are checked.
        Dim opened = Reports().Length

        form.Close()

        Dim closed = Reports().Skip(opened).ToArray()
        ' Closing must close three handles on the device's path and unregister exactly one
        ' notification.
        Assert.Equal(3, closed.Count(Function(line) line.StartsWith("closed ") AndAlso line.EndsWith(AdmittoPath)))
        Assert.Equal(1, closed.Count(Function(line) line.StartsWith("unregistered ")))
    End Sub

End Class
