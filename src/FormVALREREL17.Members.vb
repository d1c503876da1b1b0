Option Strict Off
Option Explicit On

Imports System.IO

Partial Public Class FormVALREREL17

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The screen's own event handlers (they carry no Handles clause).
        AddHandler Me.Load, AddressOf FormVALREREL17_Load
        AddHandler Me.KeyDown, AddressOf FormJournalPaste_KeyDown
        AddHandler Me.Closing, AddressOf FormVALREREL17_Closing
        AddHandler Me.Closed, AddressOf FormJournalPaste_Closed
        AddHandler Me.Resize, AddressOf FormVALREREL17_Resize
        AddHandler ContextMenu1.Popup, AddressOf ContextMenu1_Popup
        AddHandler RTB1.MouseUp, AddressOf RTB1_mouseup
        AddHandler LabelF1.MouseUp, AddressOf LabelF1_MouseUp
        AddHandler LabelF2.MouseUp, AddressOf LabelF2_MouseUp
        AddHandler LabelF3.MouseUp, AddressOf LabelF3_MouseUp
        AddHandler ListView1.DoubleClick, AddressOf ListView1_DoubleClick
    End Sub

    ''' <summary>
    ''' A list row for messages and recap headings: sText in the first column and an empty cell for
    ''' every other column of lv, so the caller can colour any cell by index.
    ''' </summary>
    Private Function modfunLVCreateABlankFiller(ByVal lv As ListView, ByVal sText As String) As ListViewItem
        Dim lvi As ListViewItem = pfunLVNewWHITEFiller(sText)
        For iCol As Integer = 1 To lv.Columns.Count - 1
            lvi.SubItems.Add("")
        Next
        Return lvi
    End Function

    ''' <summary>
    ''' True when sFile can be opened for exclusive reading, that is, no other program (Excel) holds
    ''' it. Otherwise tells the user (unless bQuiet) that the file is busy and returns False.
    ''' </summary>
    Private Function qfunTestIfImportFileIsBusy(ByVal frm As Form, ByVal sFile As String, ByVal sTitle As String, ByVal bQuiet As Boolean) As Boolean
        Try
            Dim FS As FileStream = File.Open(sFile, FileMode.Open, FileAccess.Read, FileShare.None)
            FS.Close()
            Return True
        Catch ex As Exception
            If Not bQuiet Then
                Dim smsg As String = cmBold & cmRed & sTitle & " is busy" & smFeed
                smsg = smsg & "The file," & smFeed
                smsg = smsg & sFile & smFeed
                smsg = smsg & "appears to be open and can not be imported." & smFeed
                smsg = smsg & smFeed
                smsg = smsg & "If open, please close the file and try again." & smFeed
                smsg = smsg & smFeed
                qsubOK(smsg & qfunPadForBiggerMsgBox(200), sTitle & " is busy")
                Try
                    frm.Refresh()
                Catch
                End Try
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Prints the deferred income reports: trial balance with the SD/SC accounts, journal voucher
    ''' and posting file, on the journal-voucher thread.
    ''' </summary>
    Private Sub psubF8PrintJournal()
        smReportViewBigTitle = ""
        oThread = New System.Threading.Thread(AddressOf psubF8ThreadForJV)
        qsubPBarStartoThread(Me, "Journal Voucher")
        imRVWidthReportNumber = 1
        bmCancelPBar = False
        imError = 0
        ModForm.qsubMoveCursor(alMoveCursorArray)
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
