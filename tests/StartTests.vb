''' <summary>
''' Checks the form as first shown, before any search: each settings combo holds its default text,
''' the baud rate list offers five entries, and the send button stays hidden until a device is
''' found.
''' </summary>
Public Class StartTests
    Inherits FormTest

    <Fact>
    Public Sub ShownFormHasDefaultSettingsAndNoSendButton()
        Dim form = Shown()

        Assert.Equal("9600", form.cboBaudrate.Text)
        Assert.Equal("8 data bits", form.cboDatabits.Text)
        Assert.Equal("1 stop bit", form.cboStopbits.Text)
        Assert.Equal("No Parity", form.cboParity.Text)
        Assert.Equal("de - german", form.cboSprache.Text)
        Assert.Equal("CDC-Mode", form.cboOpMode.Text)
        Assert.Equal("Bootloader inactive", form.cboBootloader.Text)
        Assert.Equal("Beeper on interface inactive", form.cboIfType.Text)
        Assert.Equal(5, form.cboBaudrate.Items.Count)
        Assert.False(form.cmdOnce.Visible)
    End Sub

End Class
