Option Strict Off
Option Explicit On

''' <summary>
''' The report view without printing (key REPORTVIEWNOPRINT). modTHRIFTYGetForm clears
''' bmFormReportViewCanPrint before building it; the view itself is FormReportView.
''' </summary>
Friend Class FormReportViewNoPrint
    Inherits FormReportView

End Class
