Option Strict Off
Option Explicit On

''' <summary>
''' FDS Record Listing: the Record Listing screen (SetupEditListing) for the rentals and leases records,
''' edited by field type on the SetUp Edit records screen FieldsGL, without its posting part, with the
''' field names of psubModBELTERAGetFieldNames.
''' </summary>
Partial Public Class SetupEditBELTERA

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' FieldsGL: FieldsABC's boxes are the prepaid layout's (dates at fields 3, 8, 12 and 18),
    ''' which these records do not have.
    ''' </summary>
    Friend Overrides Function pfunFieldsScreen() As Form
        Return New FieldsGL
    End Function

    Private Sub SetupEditBELTERA_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        Try
            psubListViewAddHorizontalBar(ListView1, MyLVBar)
        Catch
        End Try
    End Sub

#Region "Invoice and Maintenance"

    ''' <summary>
    ''' F3 Invoice and the Maintenance label: the invoice and maintenance layouts are not in this
    ''' source (ModFDSSInew keeps only their helpers), so the Load hides both labels and F3, which
    ''' runs only while LabelF3 is visible, says so. FDS reports are not in it either.
    ''' </summary>
    Private Sub psubF3()
        qsubOK("Invoices are not part of this version of the Record Listing screen.", "Invoice")
        psubFocus()
    End Sub

    Private Sub SetupEditBELTERA_HideInvoiceLabels(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LabelF3.Visible = False
        LabelMaintenance.Visible = False
        ' The System Menu gives FDS no reports, so the listing offers no Trial Balance either.
        LabelTrialBalance.Visible = False
        menuCopyList.Enabled = bmAdditionalReporting
    End Sub

#End Region

End Class
