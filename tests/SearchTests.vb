' Search ADMITTO: cmdFindDevice_Click → FindTheHid through the stand-in's device list.
Public Class SearchTests
    Inherits FormTest

    ''' <summary>
    ''' Builds a line like AdmittoLine: the vendor ID is lower-cased inside the path and kept as
    ''' given in its field, and usage holds usage page then usage; productId 0818 gives a path with
    ''' vid_16d0&amp;pid_0818&amp;mi_00.
    ''' </summary>
    Private Shared Function AdmittoWith(productId As String, Optional usage As String = "FF00 0001", Optional vendorId As String = "16D0", Optional interfaceName As String = "mi_00") As String
        Return "\\?\hid#vid_" & vendorId.ToLower() & "&pid_" & productId & "&" & interfaceName & "#7&1a2b3c&0&0000#{4d1e55b2-f16f-11cf-88cb-001111000030} " & vendorId & " " & productId & " " & usage & " 9 9"
    End Function

    <Fact>
    Public Sub SearchListsTheDefaultAdmittoAndShowsSend()
        Dim form = Searched()

        Assert.Equal({"0819-HID-ADMITTO"}, form.cboProductId.Items.Cast(Of String)().ToArray())
        Assert.Equal("0819-HID-ADMITTO", form.cboProductId.Text)
        Assert.Contains("HID-ADMITTO with HID-Control channel detected:", Results(form))
        Assert.True(form.cmdOnce.Visible)
    End Sub

    ''' <summary>
    ''' Each product ID has its own combo entry and detection message; 0819 is covered by the test
    ''' above.
    ''' </summary>
    <Theory>
    <InlineData("0818", "0818-CDC-ADMITTO", "CDC-ADMITTO with HID-Control channel detected:")>
    <InlineData("0817", "0817- ADMITTO ohne Steuerkanal", "HID-ADMITTO without HID-Control channel detected:")>
    <InlineData("0816", "0816-CDC-ONLY-ADMITTO", "CDC-ADMITTO without HID-Control channel detected:")>
    Public Sub EachProductIdHasItsEntry(productId As String, entry As String, line As String)
        Attach(KeyboardLine, AdmittoWith(productId))
        Dim form = Searched()

        Assert.Equal(entry, form.cboProductId.Text)
        Assert.Contains(line, Results(form))
    End Sub

    ''' <summary>
    ''' An empty vendor text, a second interface (mi_01) and a device vendor differing from the
    ''' entered 16D0 must each give the not-found message, no entries and no send button.
    ''' </summary>
    <Theory>
    <InlineData("")>
    <InlineData("16D0", "mi_01")>
    <InlineData("16D0", "mi_00", "16C0")>
    Public Sub NoAdmittoFound(vendorText As String, Optional interfaceName As String = "mi_00", Optional deviceVendor As String = "16D0")
        Attach(KeyboardLine, AdmittoWith("0819", vendorId:=deviceVendor, interfaceName:=interfaceName))
        ' Shown rather than Searched, so the vendor text is set before the search runs.
        Dim form = Shown()
        form.txtVendorID.Text = vendorText
        form.cmdFindDevice.PerformClick()

        Assert.Equal({"No valnemex ADMITTO detected."}, Results(form))
        Assert.Empty(form.cboProductId.Items)
        Assert.False(form.cmdOnce.Visible)
    End Sub

    <Fact>
    Public Sub AdmittoAsSystemKeyboardIsNotOpenedForReading()
        ' Usage page 0001 with usage 0006 makes the device a system keyboard, which the search
        ' must report instead of opening it for reading.
        Attach(AdmittoWith("0819", usage:="0001 0006"))
        Dim form = Searched()

        Assert.Contains("ADMITTO is configured as a system Keyboard.", Results(form))
    End Sub

End Class
