' Send parameters to ADMITTO: cmdOnce_Click → ReadAndWriteToDevice → ExchangeInputAndOutputReports.
Public Class SendTests
    Inherits FormTest

    <Fact>
    Public Sub ChosenSettingsReachTheAdmittoAsOneReport()
        Dim form = Searched()
        form.cboOpMode.Text = "HID-Mode"
        form.cboBootloader.Text = "BL active - FW-Update"
        form.cboBaudrate.Text = "19200"
        form.cboDatabits.Text = "7 data bits"
        form.cboStopbits.Text = "2 stop bits"
        form.cboParity.Text = "Even Parity"
        form.cboIfType.Text = "Beeper on interface active"
        form.cboSprache.Text = "fr - french"
        form.cmdOnce.PerformClick()

        ' The report line is the path, then the buffer in hex: report ID 00 first, then eight data
        ' bytes.
        Assert.Equal({AdmittoPath & " 00 02 01 1E 01 02 00 00 00"}, Reports().Where(Function(line) line.StartsWith(AdmittoPath)).ToArray())
        Dim lines = Results(form)
        Dim sent = Array.IndexOf(lines, "Parameters sent to ADMITTO:")
        ' Nine lines follow the sent message: the header and the same eight data bytes, without
        ' the report ID.
        Assert.Equal({"Output Report Data:", " 02", " 01", " 1E", " 01", " 02", " 00", " 00", " 00"}, lines.Skip(sent + 1).Take(9).ToArray())
        ' The button is enabled again after the send, so another send can follow.
        Assert.True(form.cmdOnce.Enabled)
    End Sub

    ''' <summary>
    ''' A zero in the last field of the device line must give the deactivated control channel
    ''' message, a zero in the field before it the missing Input report message.
    ''' </summary>
    <Theory>
    <InlineData(" 16D0 0819 FF00 0001 9 0", "ADMITTOs control channel deactivated.")>
    <InlineData(" 16D0 0819 FF00 0001 0 9", "ADMITTO doesn't support USB Input report.")>
    Public Sub SendFailsWithItsReason(device As String, reason As String)
        Attach(AdmittoPath & device)
        Dim form = Searched()
        form.cmdOnce.PerformClick()

        Assert.Contains(reason, Results(form))
    End Sub

    <Fact>
    Public Sub SendToAnAdmittoWorkingAsSystemKeyboardFailsAndCanBeRetried()
        ' Usage page 0001 with usage 0006 again marks a system keyboard; the send must fail with
        ' its message and leave the button enabled for a retry.
        Attach(AdmittoPath & " 16D0 0819 0001 0006 9 9")
        Dim form = Searched()
        form.cmdOnce.PerformClick()

        Assert.Contains("Configuration of ADMITTO over HID control channel failed.", Results(form))
        Assert.True(form.cmdOnce.Enabled)
    End Sub

    <Fact>
    Public Sub SendToARemovedAdmittoFails()
        Dim form = Searched()
        ' Rewriting the list after the search removes the device, so the send must fail and write
        ' no report for its path.
        Attach(KeyboardLine)
        form.cmdOnce.PerformClick()

        Assert.Contains("Error while sending parameters to ADMITTO.", Results(form))
        Assert.Empty(Reports().Where(Function(line) line.StartsWith(AdmittoPath)))
    End Sub

End Class
