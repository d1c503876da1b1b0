Partial Class FormVALREREL81


    Private alBoxes As ArrayList
    Private bIamAfile As Boolean
    Private iCurrentBox As TextBox
    Private mMenuRefresh As MenuItem
    Private sQuarterFile As String

End Class
