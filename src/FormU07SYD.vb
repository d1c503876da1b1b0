''' <summary>
''' U07, Calculate Sum of Years Digits: the accounting calculator (FormVALREREL08More) on its
''' "SYD, rule 78's" choice 6. An Amount and a Term of 1 to 999 months give each month's
''' recognition, the accumulated recognition and the balance (ModDocU07).
''' </summary>
Public Class FormU07SYD
    Inherits FormVALREREL08More

    ''' <summary>
    ''' The calculator's choice, working files and record layout with its sample values, as the
    ''' Amortization Schedules menu sets them before it opens a calculator; the Load that reads
    ''' them follows construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ModDocVALREREL.smVALRERELFilePath = modfungetVALRERELUserFolderpath()
        ModDocVALREREL.smUSCchoice = "6"
        modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
        modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
    End Sub

End Class
