''' <summary>
''' Turns a list of delimited import lines into bond records and collects a message for each
''' rejected row in ModFASB.alFASBErrors. For each line, modFASBbondImportTableCreate fills the
''' shared samRecord array with defaults. MyTable then picks a column parser by
''' sFASBImportTableName, and that parser overwrites fields from the line's columns. MyTestSamRecord
''' then checks the record, normalizes it and derives values from it. Because all three work on
''' samRecord in place, they must run in this order for each row. Only rows that pass both steps add
''' modPack to the result, and a failing row is skipped without stopping the rest.
''' </summary>
Module ModFASBbondImportTable

   Friend Function modFASBbondImportTableCreate(ByVal alIn As ArrayList) As ArrayList
      modFASBbondImportTableCreate = New ArrayList

      ModForm.qsubPBar(-1, alIn.Count, "Processing Import Table. Please wait ....")

      Try
         For i As Integer = 0 To alIn.Count - 1
            ' Progress is reported at rows 0, 25, 50 and so on, and the cancel flag is read only
            ' at those rows, so a cancel takes effect at the next multiple of 25.
            If i Mod 25 = 0 Then
               ModForm.qsubPBar(i, 0, " ")
               If bmCancelPBar Then Exit For
            End If
            ' The row label is 1-based, so i = 0 gives "Imported Row 1 " as the prefix of every
            ' message for that row.
            Dim srow As String = "Imported Row " & Format(i + 1, "##") & " "

            Dim samIn() As String
            Try
               ' A split failure stops the whole import, not just this row.
               samIn = Split(alIn(i), cmChar, -1, CompareMethod.Text)
            Catch
               ModFASB.alFASBErrors.Add(srow & "Contains invalid data.")
               Exit For
            End Try
            ' A line with at least two fields and a blank first field counts as an empty line and
            ' ends processing of all later rows. A single blank field falls through and is handled
            ' as a normal row.
            If UBound(samIn) > 0 Then
               If samIn(0).Trim = "" Then
                  ModFASB.bIAmEmptyLine = True
                  Exit For
               End If
            End If

            ' ReDim clears the previous row's values. Any field the chosen parser doesn't supply
            ' keeps these defaults, such as frequency 20 = "2", method 14 = "1" and denominator 21
            ' = "360".
            ReDim samRecord(imMaxFields)
            For j As Integer = 1 To imMaxFields
               Select Case j
                  Case 1, 16 : samRecord(j) = "0.00000"
                  Case 2, 4, 5, 8, 19, 24, 25, 26, 27, 29 : samRecord(j) = "0.00"
                  Case 9 : samRecord(j) = "Debit"
                  Case 10 : samRecord(j) = "Credit"
                  Case "15" : samRecord(j) = "Y"
                  Case 20 : samRecord(j) = "2"
                  Case 7 : samRecord(j) = "0"
                  Case 3, 22 : samRecord(j) = sFASBImportBeginDate
                  Case 14 : samRecord(j) = "1"
                  Case 21 : samRecord(j) = "360"
                  Case 28 : samRecord(j) = "100.00"
                  Case Else : samRecord(j) = ""
               End Select
            Next

            ' The fields are joined back with cmChar because each table parser splits the line
            ' itself.
            If MyTable(Join(samIn, cmChar), srow) Then
               If MyTestSamRecord(srow) Then
                  samRecord(0) = " "
                  modFASBbondImportTableCreate.Add(modPack)
               End If
            End If
         Next
      Catch ex As Exception
         ' Any unexpected exception discards every row collected so far, so the caller gets an
         ' empty list plus one system error.
         modFASBbondImportTableCreate = New ArrayList
         ModFASB.alFASBErrors.Add("System Error in modFASBbondImportTableCreate: " & ex.Message.ToString)
      End Try

      ModForm.qsubPBar(alIn.Count + 1, 0, "")

   End Function

   ''' <summary>
   ''' Checks run in a fixed order and stop at the first failure, so each rejected row gets exactly
   ''' one message. Both dates are replaced by the result of ModDataTestImportDate before imError is
   ''' read.
   ''' </summary>
   Private Function MyTestSamRecord(ByVal srow As String) As Boolean
      MyTestSamRecord = True
      If samRecord(30).Trim = "" Then ModFASB.alFASBErrors.Add(srow & "ID Record number can not be blank") : Return False

      If samRecord(3).Trim = "" Then ModFASB.alFASBErrors.Add(srow & "Purchase Date can not be blank") : Return False
      samRecord(3) = ModDataTestImportDate(samRecord(3))
      If imError Then ModFASB.alFASBErrors.Add(srow & "Invalid Purchase Date: " & samRecord(3)) : Return False

      If samRecord(22).Trim = "" Then ModFASB.alFASBErrors.Add(srow & "Maturity Date can not be blank") : Return False
      samRecord(22) = ModDataTestImportDate(samRecord(22))
      If imError Then imError = 0 : ModFASB.alFASBErrors.Add(srow & "Invalid Maturity Date: " & samRecord(22)) : Return False
      If modDateYYYY(samRecord(22)) < modDateYYYY(samRecord(3)) Then ModFASB.alFASBErrors.Add(srow & "Maturity Date:" & samRecord(22) & "  earlier than Purchase:" & samRecord(3)) : Return False

      Dim dj As Double = -1
      ' The coupon must parse to a value from 0 up to but not including 100: "5.25" passes, while
      ' "100" and "-1" are rejected.
      Try : dj = CDbl(samRecord(1)) : If dj >= 100 Then dj = -1
      Catch : dj = -1
      End Try
      If dj < 0 Then ModFASB.alFASBErrors.Add(srow & "Invalid Coupon Rate: " & samRecord(1)) : Return False

      ' The effective rate is only validated when field 15 is not "Y".
      If UCase(samRecord(15)) <> "Y" Then
         dj = -1
         Try : dj = CDbl(samRecord(16)) : If dj >= 100 Then dj = -1
         Catch : dj = -1
         End Try
         If dj < 0 Then ModFASB.alFASBErrors.Add(srow & "Invalid imported Effective Rate: " & samRecord(16)) : Return False
      End If

      ' Only calculation method "1" is accepted, and with it only frequencies 1, 2, 4 and 12.
      Select Case samRecord(14)
         Case "1"
            Select Case samRecord(20)
               Case "1", "2", "4", "12"
               Case Else : ModFASB.alFASBErrors.Add(srow & "Invalid Coupon Payment Frequency: " & samRecord(20) & " for Calc Method: " & samRecord(14)) : Return False
            End Select
         Case Else : ModFASB.alFASBErrors.Add(srow & "Invalid Calculation Method: " & samRecord(14)) : Return False
      End Select

      Select Case samRecord(21)
         Case "360", "365", "366"
         Case Else : ModFASB.alFASBErrors.Add(srow & "Invalid 360/365/366 Denominator: " & samRecord(21)) : Return False
      End Select

      ' Both parsers have already converted par and purchase price inside Try blocks, so these
      ' fields hold numbers by this point.
      Dim djpar As Double = CDbl(samRecord(2))
      Dim djpan As Double = CDbl(samRecord(27))

      If djpar <= 0 Then ModFASB.alFASBErrors.Add(srow & "Par must be greater than zero:" & samRecord(2)) : Return False
      If djpan <= 0 Then ModFASB.alFASBErrors.Add(srow & "Purchase Price must be greater than zero:" & samRecord(27)) : Return False

      ' Par 1000 with price 980 gives field 8 = "20.00", field 6 = "I" and field 4 = "20.00". A
      ' price above par gives "E" with the difference in field 5. Equal values keep "Z" and the
      ' "0.00" defaults.
      samRecord(6) = "Z"
      If djpar > djpan Then samRecord(8) = Format(djpar - djpan, "#,##0.00") : samRecord(6) = "I" : samRecord(4) = samRecord(8)
      If djpan > djpar Then samRecord(8) = Format(djpan - djpar, "#,##0.00") : samRecord(6) = "E" : samRecord(5) = samRecord(8)

      Try
         ' Rates are stored with five decimals and money amounts with thousands separators and two
         ' decimals.
         samRecord(1) = Format(CDbl(samRecord(1)), "#0.00000")
         samRecord(16) = Format(CDbl(samRecord(16)), "#0.00000")
         samRecord(28) = Format(CDbl(samRecord(28)), "#0.00000")

         samRecord(2) = Format(CDbl(samRecord(2)), "#,##0.00")
         samRecord(27) = Format(CDbl(samRecord(27)), "#,##0.00")
      Catch
         ModFASB.alFASBErrors.Add(srow & "Error occurred while trying to make import value consistent.") : Return False
      End Try

   End Function

   ''' <summary>
   ''' The table name is matched ignoring case. An unknown name adds an error without a row prefix,
   ''' once for each row processed.
   ''' </summary>
   Private Function MyTable(ByVal st As String, ByVal srow As String) As Boolean
      MyTable = True 'why
      Select Case UCase(sFASBImportTableName)
         Case "BCOMMON" : Return MTBCOMMON(st, srow)
         Case "BWELTETEC" : Return MTBWELTETEC(st, srow)
         Case Else : ModFASB.alFASBErrors.Add("Can't find Import Table: " & sFASBImportTableName) : Return False
      End Select
   End Function

   ''' <summary>
   ''' Expects at least six columns: ID, par, purchase date, maturity date, coupon as a fraction and
   ''' purchase value, plus an optional seventh for frequency. A coupon of 0.05 becomes "5.00000".
   ''' </summary>
   Private Function MTBCOMMON(ByVal st As String, ByVal srow As String) As Boolean
      MTBCOMMON = True 'why
      Dim samIn() As String
      Try
         samIn = Split(st, cmChar, -1, CompareMethod.Text)
      Catch
         ModFASB.alFASBErrors.Add(srow & "Contains invalid data.")
         Return False
      End Try
      If UBound(samIn) < 5 Then ModFASB.alFASBErrors.Add(srow & "Contains insufficient number of columns.") : Return False
      samRecord(30) = Trim$(samIn(0)) 'ID record number
      samRecord(2) = Trim$(samIn(1)) 'PAR
      samRecord(3) = Trim$(samIn(2)) 'PURCHASE DATE
      samRecord(22) = Trim$(samIn(3)) 'MATURITY DATE
      samRecord(1) = Trim$(samIn(4)) 'COUPON RATE
      Dim dj As Double
      Try
         dj = CDbl(samRecord(1))
         samRecord(1) = Format(dj * 100, "#0.00000")
      Catch
         ModFASB.alFASBErrors.Add(srow & "Invalid Coupon Rate: " & samRecord(1)) : Return False
      End Try
      samRecord(27) = Trim$(samIn(5)) 'PURCHASE AMT

      ' A blank seventh column becomes "2". A missing seventh column leaves the default, which is
      ' also "2".
      If UBound(samIn) > 5 Then
         samRecord(20) = Trim$(samIn(6)) 'PMT FREQ
         If Trim$(samRecord(20)) = "" Then samRecord(20) = "2"
      End If

      Try
         Dim djY As Double = CDbl(samRecord(27))
         ' A value under 200 is read as a price percentage: par 1000 with 98.5 gives field 28 =
         ' "98.5" and field 27 = "985.00". Otherwise it is read as an amount: 990 gives field 28 =
         ' "99.00000".
         If djY < 200 Then
            samRecord(28) = samRecord(27)
            samRecord(27) = Format(CDbl(samRecord(28)) * CDbl(samRecord(2)) / 100, "#0.00")
         Else
            Dim djX As Double = CDbl(samRecord(27)) / CDbl(samRecord(2))
            samRecord(28) = Format(djX * 100, "#0.00000")
         End If
      Catch
         ModFASB.alFASBErrors.Add(srow & "Invalid Par or Cost/Purchase Price: " & samRecord(2) & "  " & samRecord(27)) : Return False
      End Try
   End Function

   ''' <summary>
   ''' Requires seven columns. The purchase percent gives the amount, so par 1000 at 98.5 gives
   ''' field 27 = "985.00". The coupon is multiplied by 100 as in MTBCOMMON.
   ''' </summary>
   Private Function MTBWELTETEC(ByVal st As String, ByVal srow As String) As Boolean
      MTBWELTETEC = True 'why
      Dim samIn() As String
      Try
         samIn = Split(st, cmChar, -1, CompareMethod.Text)
      Catch
         ModFASB.alFASBErrors.Add(srow & "Contains invalid data.")
         Return False
      End Try
      'ID	ParAmount	InputPurchaseDate	InputMaturityDate	Coupon_Rate	Purchase_Percent	Coupon_Freq
      If UBound(samIn) < 6 Then ModFASB.alFASBErrors.Add(srow & "Contains insufficient number of columns.") : Return False
      samRecord(30) = Trim$(samIn(0)) 'ID record number
      samRecord(2) = Trim$(samIn(1)) 'PAR
      samRecord(3) = Trim$(samIn(2)) 'PURCHASE DATE
      samRecord(22) = Trim$(samIn(3)) 'MATURITY DATE
      samRecord(1) = Trim$(samIn(4)) 'COUPON RATE
      samRecord(28) = Trim$(samIn(5)) 'PURCHASE %
      samRecord(20) = Trim$(samIn(6)) 'COUPON FREQUENCY
      Dim dj As Double
      Try
         dj = CDbl(samRecord(2)) * (CDbl(samRecord(28)) / 100)
         samRecord(27) = Format(dj, "#,##0.00")
      Catch
         ModFASB.alFASBErrors.Add(srow & "Invalid Par or Purchase Price: " & samRecord(2) & "  " & samRecord(27)) : Return False
      End Try
      Try
         dj = CDbl(samRecord(1))
         samRecord(1) = Format(dj * 100, "#0.00000")
      Catch
         ModFASB.alFASBErrors.Add(srow & "Invalid Coupon Rate: " & samRecord(1)) : Return False
      End Try
      '   ANN SEM QUA MON
      If Len(samRecord(20)) > 3 Then
         Select Case UCase(samIn(6).Substring(0, 3))
            Case "ANN" : samRecord(20) = "1"
            Case "SEM" : samRecord(20) = "2"
            Case "QUA" : samRecord(20) = "4"
            Case "MON" : samRecord(20) = "4"
            Case Else : ModFASB.alFASBErrors.Add(srow & "Invalid Coupon Frequency: " & samRecord(20)) : Return False
         End Select
         Exit Function
      End If
      ' Values of three characters or fewer, including bare codes such as "ANN", come here and
      ' must convert to 1, 2 or 4.
      Try : Select Case CDbl(samIn(6))
            Case 1, 2, 4
            Case Else : ModFASB.alFASBErrors.Add(srow & "Invalid Coupon Frequency: " & samRecord(20)) : Return False
         End Select
      Catch
         ModFASB.alFASBErrors.Add(srow & "Invalid Coupon Frequency: " & samRecord(20)) : Return False
      End Try
   End Function

End Module
