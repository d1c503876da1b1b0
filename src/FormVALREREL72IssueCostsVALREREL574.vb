' Declares the controls of a form that inherits MasterForm, as Friend WithEvents fields of a
' partial class: radio buttons, labels, text boxes, combo boxes, date pickers, group boxes, a rich
' text box, a context menu and list column headers. Because the class is Partial, these fields
' belong to the same class as its other declarations. Because they are WithEvents, any method of
' that class with a Handles clause naming one of them is attached to that control's events.
Imports System.Drawing.Printing
Imports System.Data.SqlClient
Imports System.io
Partial Public Class FormVALREREL72IssueCostsVALREREL574
    Inherits MasterForm

    ''' <summary>
    ''' A WithEvents field hooks its Handles methods only while it holds a control; assigning a new
    ''' control moves them from the old one to the new one, and Nothing leaves them detached.
    ''' </summary>
    Friend WithEvents RB2 As System.Windows.Forms.RadioButton
    Friend WithEvents RB3 As System.Windows.Forms.RadioButton
    Friend WithEvents RB5 As System.Windows.Forms.RadioButton
    Friend WithEvents RB4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelF4 As System.Windows.Forms.Label
    Friend WithEvents LabelF5 As System.Windows.Forms.Label
    Friend WithEvents TBoxOverride As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RB6 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    ''' <summary>
    ''' DateTimePicker.Value is a DateTime kept within the picker's MinDate and MaxDate, so reading
    ''' it needs no null check.
    ''' </summary>
    Friend WithEvents DP1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents DP2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents RB7 As System.Windows.Forms.RadioButton
    Friend WithEvents RTB2 As System.Windows.Forms.RichTextBox
    ''' <summary>
    ''' ContextMenu is the older Windows Forms menu class, attached through a control's ContextMenu
    ''' property rather than ContextMenuStrip.
    ''' </summary>
    Friend WithEvents ContextMenu2 As System.Windows.Forms.ContextMenu
    Friend WithEvents LabelF6 As System.Windows.Forms.Label
    ''' <summary>
    ''' A ColumnHeader appears only once added to a ListView's Columns collection, and its position
    ''' there, not the number in its name, sets the column order.
    ''' </summary>
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LabelF7 As System.Windows.Forms.Label
    Friend WithEvents LabelCopyRow As System.Windows.Forms.Label
    Friend WithEvents TboxCopyRow As System.Windows.Forms.TextBox
    Friend WithEvents LabelF8 As System.Windows.Forms.Label
    Friend WithEvents LabelF9 As System.Windows.Forms.Label
    Friend WithEvents LabelF11 As System.Windows.Forms.Label
    Friend WithEvents CBFontSize As System.Windows.Forms.ComboBox
    Friend WithEvents LabelMonthsToCalculate As System.Windows.Forms.Label
    Friend WithEvents CBQuickCalcs As System.Windows.Forms.ComboBox
    Friend WithEvents LabelMaturedRecords As System.Windows.Forms.Label
    Friend WithEvents GroupBoxBeginDate As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' With AutoCheck on, checking a radio button clears the others in the same container, so the
    ''' container that holds each button decides which choices exclude each other.
    ''' </summary>
    Friend WithEvents RB9 As System.Windows.Forms.RadioButton
    Friend WithEvents RB8 As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBoxDisplayPremium As System.Windows.Forms.GroupBox
    Friend WithEvents RBPremiumIsMinus As System.Windows.Forms.RadioButton
    Friend WithEvents RBPremiumIsPlus As System.Windows.Forms.RadioButton
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
End Class
