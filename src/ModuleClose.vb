Option Strict Off
Option Explicit On

' State shared by the VALREREL screens about closing: bmCloseVALREREL is set when a nested
' screen (for example the one-bond calculator opened from a portfolio row) asks its caller to
' close as well.
Module ModuleClose
    Friend bmCloseVALREREL As Boolean = False
End Module
