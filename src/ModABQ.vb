''' <summary>
''' ABQ, the FASB bond import-table application: the field names its bond records carry.
''' </summary>
Module ModABQ

    ''' <summary>
    ''' Field names, short names, types and lengths of the 30-field FASB bond record, the layout
    ''' the bond import table and its history files use (modsubUSCFASBsetFieldnames for bonds).
    ''' </summary>
    Friend Sub psubABQ()
        imMaxFields = 30
        ReDim samRecord(imMaxFields)
        ReDim saFName(imMaxFields)
        ReDim saShortFName(imMaxFields)
        ReDim saFType(imMaxFields)
        ReDim iaFLen(imMaxFields)
        samRecord(0) = " "
        modsubUSCFASBsetFieldnames(False)
    End Sub

End Module
