Partial Class FormVALREREL71CyleVia

    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents LabelF2 As System.Windows.Forms.Label
    Friend WithEvents LBar3 As System.Windows.Forms.Label
    Friend WithEvents LBar4 As System.Windows.Forms.Label
    Friend WithEvents LBar6 As System.Windows.Forms.Label
    Friend WithEvents LBAR8 As System.Windows.Forms.Label
    Friend WithEvents PanelScreens As System.Windows.Forms.Panel

    Private bDoingAConvertibleBond As Boolean = False
    Private bIShowedColumnFNarrowWidthMessage As Boolean = False
    Private bIShowedScheduleTerminationMessage As Boolean = False
    Private dAnnualBookValue As Double = 0.0
    Private dAnnualDeferralBalance As Double = 0.0
    Private dprincipal As Double
    Private dQuarterlyBookValue As Double = 0.0
    Private dQuarterlyDeferralBalance As Double = 0.0

End Class
