''' <summary>
''' U06, Calculate Effective Rate: the one-loan calculator (FormVALREREL01, Amortization Schedules
''' code 1). Three of Principal, Rate, Payment and Term give the fourth; with fee Income and Costs
''' it calculates the effective rate and shows the paydown and deferral schedule (ModDocU06).
''' </summary>
Public Class FormU06EffectiveRate
    Inherits FormVALREREL01

    ''' <summary>
    ''' The calculator's choice, working files and record layout with its sample values, as the
    ''' Amortization Schedules menu sets them before it opens a calculator; the Load that reads
    ''' them follows construction.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ModDocVALREREL.smVALRERELFilePath = modfungetVALRERELUserFolderpath()
        ModDocVALREREL.smUSCchoice = "1"
        modsetVALRERELWorkingFileNames(ModDocVALREREL.smUSCchoice)
        modsubUSCsetSamRecord(ModDocVALREREL.smUSCchoice)
    End Sub

End Class
