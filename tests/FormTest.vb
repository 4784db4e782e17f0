<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Base of the tests: the stand-in's device list and report file, and the program's own form.
Public MustInherit Class FormTest
    Implements IDisposable

    ''' <summary>
    ''' Device lines hold the path, vendor ID, product ID, usage page, usage and two further fields;
    ''' KeyboardLine's usage page 0001 and usage 0006 make it a system keyboard, as Hid.GetHIDUsage
    ''' tells.
    ''' </summary>
    Public Const AdmittoPath As String = "\\?\hid#vid_16d0&pid_0819&mi_00#7&1a2b3c&0&0000#{4d1e55b2-f16f-11cf-88cb-001111000030}"
    Public Const KeyboardLine As String = "\\?\hid#vid_04d9&pid_1702&mi_00#7&2c3d4e&0&0000#{4d1e55b2-f16f-11cf-88cb-001111000030} 04D9 1702 0001 0006 9 2"
    Public Const AdmittoLine As String = AdmittoPath & " 16D0 0819 FF00 0001 9 9"

    ''' <summary>
    ''' Each test gets its own temporary folder; parallel runs are disabled because the environment
    ''' variables and frmMain.DefInstance are shared by the whole process.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())

    Protected Sub New()
        Directory.CreateDirectory(folder)
        Environment.SetEnvironmentVariable("ADMITTO_HID_DEVICES", Path.Combine(folder, "devices.txt"))
        Environment.SetEnvironmentVariable("ADMITTO_HID_REPORTS", Path.Combine(folder, "reports.txt"))
        ' Every test starts with the keyboard and the default device attached; tests needing
        ' another set call Attach again.
        Attach(KeyboardLine, AdmittoLine)
    End Sub

    ' Writes the list of attached devices, one line each.
    Protected Sub Attach(ParamArray deviceLines() As String)
        File.WriteAllLines(Environment.GetEnvironmentVariable("ADMITTO_HID_DEVICES"), deviceLines)
    End Sub

    Protected Function Reports() As String()
        Dim name = Environment.GetEnvironmentVariable("ADMITTO_HID_REPORTS")
        ' A missing report file means nothing was written yet, so an empty array is returned.
        Return If(File.Exists(name), File.ReadAllLines(name), New String() {})
    End Function

    ' The default form, shown as the program shows it.
    Friend Function Shown() As frmMain
        frmMain.DefInstance.Show()
        Return frmMain.DefInstance
    End Function

    Friend Function Results(form As frmMain) As String()
        Return form.lstResults.Items.Cast(Of String)().ToArray()
    End Function

    Friend Function Searched() As frmMain
        Dim form = Shown()
        form.cmdFindDevice.PerformClick()
        Return form
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The form is closed before its folder is deleted, so reports written while it shuts down
        ' still have a place; an already closed form is skipped.
        If Not frmMain.DefInstance.IsDisposed Then frmMain.DefInstance.Close()
        Directory.Delete(folder, True)
    End Sub

End Class
