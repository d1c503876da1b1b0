Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

Partial Module ModDocVALREREL

    Friend Sub modsubUSCsetSamRecord(ByVal swho As String)


        'Set up VALREREL SamRecord arrays from here 
        'AND ALSO - PDF from here - as using TESSI fields in place of OTHER fields! 

        Select Case swho
            Case "500"
                imMaxFields = 75
            Case "1", "2", "58", "3", "9", "10", "11", "109", "110", "111", "209", "210", "211", "310", "311", "141"
                'NOTE Case "3" = NONFORS which is NOT supported! 
                imMaxFields = 41 'More data now?
                imMaxFields = 42
                imMaxFields = 43
                imMaxFields = 44
                imMaxFields = 45

                imMaxFields = 49
                imMaxFields = 52
                imMaxFields = 53
                imMaxFields = 54
                imMaxFields = 55 'check purps53
                imMaxFields = 61
                imMaxFields = 64
                imMaxFields = 65
                imMaxFields = 66
                imMaxFields = 68
                imMaxFields = 70 'CauseCount
                imMaxFields = 71 'collateral
            Case "4", "5", "12", "13", "51", "52", "53", "55", "56", "57", "54", "44", "45", "47", "48", "49", "41", "42", "43", "35", "36", "172", "171", "170", "176", "179", "276", "271", "270", "71", "76", "471", "70", "80", "81", "83", "84"
                imMaxFields = 35 'TESTING 
                imMaxFields = 36
                imMaxFields = 40 'RUFN
                imMaxFields = 41
                imMaxFields = 42
                imMaxFields = 44
                imMaxFields = 46
                imMaxFields = 47
                imMaxFields = 50
                imMaxFields = 52
                imMaxFields = 55
                imMaxFields = 62
                imMaxFields = 63
                imMaxFields = 66
                imMaxFields = 67
                imMaxFields = 69
                imMaxFields = 70
                imMaxFields = 72 'ratings highcommentary settle number
                imMaxFields = 73 'loantype
                imMaxFields = 74 'top25 special desc
                imMaxFields = 75 'Default file type

            Case "40", "59"
                imMaxFields = 57
            Case Else
                imMaxFields = 30
        End Select
        ' ReDim without Preserve clears any earlier contents; each array gets imMaxFields + 1
        ' slots, so 75 gives indexes 0 to 75.
        ReDim samRecord(imMaxFields)
        ReDim saFName(imMaxFields)
        ReDim saShortFName(imMaxFields)
        ReDim saFType(imMaxFields)
        ReDim iaFLen(imMaxFields)
        samRecord(0) = " " 'line counter here? Not yet as well later

        Select Case swho
            Case "500"
                modsubUSCFASBsetFieldnames(False)


                'New for RETRO 
                modsubUSCFASBaddRETROFieldnames()
            Case "1", "2", "58", "3", "9", "10", "11", "109", "110", "111", "209", "210", "211", "310", "311", "141"
                modsubUSCFASBsetFieldnames(True) 'hoping to set the TFC fields first - sort of working but too keen to add everything - maybe add savariablenames first?!
                ' Slots 17 and 14 are written after the TFC field names so these labels and
                ' defaults replace whatever was set there; needs imMaxFields of at least 17.
                saFType(17) = "R" : saFName(17) = "Override EIR"
                saShortFName(17) = saFName(17)
                'this field gets pcrevted to full if appu = pcme even if not thisappu!
                samRecord(17) = "0.00000"
                saFType(14) = "N" : saFName(14) = "Balloon Term"
                saShortFName(14) = saFName(14)
                samRecord(14) = "0"
            Case "5", "13", "52", "53", "55", "56", "54", "44", "45", "47", "48", "49", "41", "42", "43", "35", "36", "172", "171", "170", "176", "179", "276", "271", "270", "71", "76", "471", "70", "80", "81", "83", "84"
                modsubUSCFASBsetFieldnames(False)
                modsubInitializeExtraBondFields()
            Case "40", "59"
                modsubUSCFASBsetFieldnames(False)

            ' These four codes are sized with the bond group above (75) but take the standard PPQ
            ' layout here, then the extra bond fields.
            Case "4", "12", "51", "57"
                modsubUSCFASBSetSLFields()
                modsubInitializeExtraBondFields()

            Case Else 'TESSI or PPQ fields
                'New FEB16 Case - set to PPQ!
                Dim myAppu As String
                ' smAPPU is switched to PPQ just for this call and restored after it returns, so
                ' unknown codes get the PPQ layout without changing the caller's APPU.
                myAppu = smAPPU
                smAPPU = "PPQ"
                psubModCustomerPPQ()
                smAPPU = myAppu
        End Select


        ' Runs for every code, after the field names for that code are in place.
        psubModDocUSCzeroSam()

    End Sub
    'Used above

    Friend Sub modsubUSCFASBSetSLFields()
        Dim iHoldValue As Integer
        iHoldValue = imMaxFields

        'Set up STANDARD PPQ fields first - beware ur samfileinuse has its own fields for custom new tokens(25 x newembed or highcomm) and
        'how we handle the 'blank quantity for extrafields at PCME appu! Later - need to check how all this works!
        imMaxFields = 30
        Dim myAppu As String
        myAppu = smAPPU
        smAPPU = "PPQ"
        psubModCustomerPPQ()
        smAPPU = myAppu

        imMaxFields = iHoldValue
        ' psubModCustomerPPQ sized the record for its 30 fields: give it back the bond fields.
        ReDim Preserve samRecord(imMaxFields)

    End Sub


End Module
