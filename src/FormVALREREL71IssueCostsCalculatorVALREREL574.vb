Partial Public Class FormVALREREL71IssueCostsCalculatorVALREREL574
    Inherits MasterForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' These fields are declared WithEvents so Handles clauses in this partial class can bind to
    ''' them. Assigning a different control to a field moves its handlers to the new control, and
    ''' setting it to Nothing leaves them attached to no control.
    ''' </summary>
    Friend WithEvents RB1 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Radio buttons that share a parent container uncheck one another by default (AutoCheck), so
    ''' the container each one sits in decides which options exclude each other, not its field name
    ''' or number.
    ''' </summary>
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Field order has no effect at run time: declaring RB4 after RB5 changes neither tab order nor
    ''' layout, which come from property settings such as TabIndex and Location.
    ''' </summary>
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' Friend scope makes each control reachable from any code in this assembly, so renaming or
    ''' removing one can break code outside this form.
    ''' </summary>
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    ''' <summary>
    ''' A TextBox's Text is a String, so any numeric or date use of this and the other TBox fields
    ''' needs parsing that copes with blank or malformed input.
    ''' </summary>
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    ''' <summary>
    ''' GroupBox and Panel are containers: a child's Location is measured from the container's
    ''' corner, and hiding or disabling the container also affects every child inside it.
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' DateTimePicker.Value is always a valid DateTime, so these need no parsing, but two pickers
    ''' do not by themselves keep one date before the other.
    ''' </summary>
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RB7 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxTotals As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Checked is a Boolean, and CheckedChanged fires whenever the value changes, whether by a
    ''' click or by code, so handlers also run when code sets the box.
    ''' </summary>
    Friend WithEvents CB1 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' SelectedIndex is -1 while no item is chosen, so code that reads the selection should allow
    ''' for that case.
    ''' </summary>
    Friend WithEvents CBFiscalMonth As System.Windows.Forms.ComboBox
    Friend WithEvents LabelFiscal As System.Windows.Forms.Label
    Friend WithEvents TBoxDesired As System.Windows.Forms.TextBox
    Friend WithEvents TBoxDesiredPriceDollars As System.Windows.Forms.TextBox
    Friend WithEvents TBoxDesiredPricePercent As System.Windows.Forms.TextBox
    Friend WithEvents TBoxDesiredDiscount As System.Windows.Forms.TextBox
    Friend WithEvents PanelDesired As System.Windows.Forms.Panel
    Friend WithEvents LabelDPrice As System.Windows.Forms.Label
    Friend WithEvents LabelDPriceP As System.Windows.Forms.Label
    Friend WithEvents LabelDDiscount As System.Windows.Forms.Label
    Friend WithEvents LabelDesired As System.Windows.Forms.Label
    Friend WithEvents TBoxCallDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelCallDate As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TBoxConvertibleDate As System.Windows.Forms.TextBox
    Friend WithEvents LabelConvertibleDate As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LabelConvertibleRate As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TBoxConvertibleRate As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TboxNewCallDate As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LblNewCallDate As System.Windows.Forms.Label
    Friend WithEvents LblNewCallPrice As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TboxNewCallPrice As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents CBTotalsOnly As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' ColumnHeader is a Component, not a Control, so WithEvents here can only bind to Disposed,
    ''' and a header takes effect only once it is added to a ListView's Columns collection.
    ''' </summary>
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader

#End Region

End Class
