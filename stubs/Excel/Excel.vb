' Stand-in for Microsoft Excel's automation library (Microsoft.Office.Interop.Excel), which these machines
' lack and no registry serves. Excel's objects keep the cells, formulas and formats the program sets in a
' ClosedXML workbook, give back what the workbook computes, and SaveAs writes a real .xlsx. Only the members
' the program calls are here. This file: the Application, its Workbooks and its window, and the enums.
Imports System.Runtime.InteropServices

Namespace Global.Microsoft.Office.Interop.Excel

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlFileFormat
        xlOpenXMLWorkbook = 51
    End Enum

    Public Enum XlSaveAsAccessMode
        xlExclusive = 3
    End Enum

    Public Enum XlBorderWeight
        xlThin = 2
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
    End Enum

    ''' <summary>
    ''' One running Excel. After Quit every call on it fails, as on a process that has ended.
    ''' </summary>
    Public Class Application
        Private ReadOnly mWorkbooks As Workbooks
        Private mQuit As Boolean = False
        ''' <summary>Number of the next new workbook's name, Book1, Book2 ...</summary>
        Friend iNextBook As Integer = 1

        Public Sub New()
            mWorkbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Workbooks As Workbooks
            Get
                CheckRunning()
                Return mWorkbooks
            End Get
        End Property

        ''' <summary>The window of the active (last opened) workbook, or Nothing when none is open.</summary>
        Public ReadOnly Property ActiveWindow As Window
            Get
                CheckRunning()
                If mWorkbooks.All.Count = 0 Then Return Nothing
                Return mWorkbooks.All(mWorkbooks.All.Count - 1).Window
            End Get
        End Property

        ''' <summary>Closes every workbook without saving and ends this Excel.</summary>
        Public Sub Quit()
            CheckRunning()
            For Each wb As Workbook In mWorkbooks.All.ToArray()
                wb.Close(False)
            Next
            mQuit = True
        End Sub

        Friend Sub CheckRunning()
            If mQuit Then Throw New COMException("The RPC server is unavailable.", &H800706BA)
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly mApp As Application
        Friend ReadOnly All As New List(Of Workbook)

        Friend Sub New(ByVal app As Application)
            mApp = app
        End Sub

        ''' <summary>A new workbook with one empty sheet, Sheet1. Templates are not read.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            mApp.CheckRunning()
            If Template IsNot Nothing AndAlso Not TypeOf Template Is System.Reflection.Missing Then
                Throw New COMException("Workbooks.Add takes no template here.", &H800A03EC)
            End If
            Dim wb As New Workbook(mApp, Me, "Book" & mApp.iNextBook)
            mApp.iNextBook += 1
            All.Add(wb)
            Return wb
        End Function

        ''' <summary>An open workbook by its 1-based number or by its name (any case).</summary>
        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                mApp.CheckRunning()
                If TypeOf Index Is String Then
                    For Each wb As Workbook In All
                        If String.Equals(wb.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return wb
                    Next
                ElseIf IsNumeric(Index) AndAlso CInt(Index) >= 1 AndAlso CInt(Index) <= All.Count Then
                    Return All(CInt(Index) - 1)
                End If
                Throw New COMException("Invalid index.", &H8002000B)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A workbook's window: SplitRow and SplitColumn place the split, FreezePanes freezes the panes there.
    ''' </summary>
    Public Class Window
        Private ReadOnly mBook As Workbook
        Private mSplitRow As Integer = 0
        Private mSplitColumn As Integer = 0
        Private mFreeze As Boolean = False

        Friend Sub New(ByVal book As Workbook)
            mBook = book
        End Sub

        Public Property SplitRow As Integer
            Get
                Return mSplitRow
            End Get
            Set(ByVal value As Integer)
                mSplitRow = value
                Apply()
            End Set
        End Property

        Public Property SplitColumn As Integer
            Get
                Return mSplitColumn
            End Get
            Set(ByVal value As Integer)
                mSplitColumn = value
                Apply()
            End Set
        End Property

        Public Property FreezePanes As Boolean
            Get
                Return mFreeze
            End Get
            Set(ByVal value As Boolean)
                mFreeze = value
                Apply()
            End Set
        End Property

        ''' <summary>
        ''' The active sheet's view gets the frozen panes; a split that is not frozen is not kept, since
        ''' the file writer stores frozen panes only.
        ''' </summary>
        Private Sub Apply()
            Dim view As ClosedXML.Excel.IXLSheetView = mBook.ActiveSheet.XL.SheetView
            If mFreeze Then
                view.Freeze(mSplitRow, mSplitColumn)
            Else
                view.SplitRow = 0
                view.SplitColumn = 0
            End If
        End Sub
    End Class

End Namespace
