Option Explicit On

' frmMain keeps one of these for debugging; it holds nothing yet.

Friend Class Debugging

End Class
