' Prepares ListView1's history columns, label strings and an empty row list before history data is
' shown.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Math


Partial Public Class FormVALREREL584RetroMCA
    Inherits RENLAVO.MasterForm

    Private Sub psubSetLV1ColumnNamesHistories()
        'DO NOT TOUCH
        If Not (bIAmLoaded = True And bCalculatingAnotherFee = False) Then
            ' Inside the outer test this holds only before load, so headers are rebuilt once and
            ' not while another fee is calculated.
            If bCalculatingAnotherFee = False Then
                ModInvokeDelegates.ModInvokeListViewColumnsClear(Me.ListView1)
                With Me.ListView1.Columns
                    .Add("ID")
                    .Add("IRR")
                    .Add("% Owned")
                    .Add("Deferral")
                    .Add("This Month")
                    .Add("Accumulated")
                    .Add("Face Value")
                    .Add("Deferral Balance")
                    .Add("Net Present Value")
                    .Add("First Due")
                    .Add("Final Due")
                    .Add("EI")
                    .Add("File Row")
                    ' The two blank headers bring the total to fifteen columns.
                    .Add("")
                    .Add("")
                End With
            End If
            sExpense = "Expense"
            sIncome = "Income"
            sPurchase = "First Due"
            sMature = "Final Due"
            sPD = "EI"
            ModInvokeDelegates.ModInvokeListViewItemsClear(Me.ListView1)
            ' Same case as the header rebuild, so widths are measured only for freshly built
            ' columns.
            If bIAmLoaded = False AndAlso bCalculatingAnotherFee = False Then
                imRVWidthReportNumber = 1
                modLVsubgetReportWidths(Me.ListView1)
            End If
        End If
    End Sub


End Class
