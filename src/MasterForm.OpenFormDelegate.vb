' Declares a private delegate type inside MasterForm for Subs taking a form and a string.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports System.Deployment.Application

Partial Public Class MasterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only code within MasterForm can name this type; targets must match Form-then-String
    ''' parameters.
    ''' </summary>
    Private Delegate Sub qfunInvokeOpenAFormdelegate(ByVal CallingForm As System.Windows.Forms.Form, ByVal sFormName As String)

End Class
