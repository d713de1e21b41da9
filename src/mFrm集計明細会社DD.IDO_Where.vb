Imports clsCommDB
Imports clsZAIDY
Imports clsKMF
Imports clsSNAME

Partial Public Class mFrm集計明細会社DD

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every fragment begins with "  AND", so mstrSQL_Where must already end in a complete
    ''' condition for the result to parse. Calling this twice appends every condition a second time.
    ''' </summary>
    Private Sub subIDO_Where()

        Dim i As Integer
        ' Runs from 1 to C_基本 inclusive, so slot 0 of gPara基本 is never read. Entries whose
        ' blnWhereFlag is False add nothing, whatever their From/To values hold.
        For i = 1 To C_基本
            With gPara基本(i)
                If .blnWhereFlag Then
                    ' Flagged indices with no code here add no condition. These are 2, 12, 13, 17,
                    ' 18, 20 to 25 and 30, plus unlisted ones such as 38 and 40.
                    Select Case i
                        Case 1
                            ' The common pattern: equal bounds give "=", and otherwise a BETWEEN
                            ' is used unless the bounds are the full-range sentinel. For example,
                            ' From=To=5 gives "A.DDATE = 5", From=100 and To=250 gives "BETWEEN
                            ' 100 AND 250", and From=0 with To=99999999 adds nothing.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                               "  AND  A.DDATE = " & .lngFrom
                            Else
                                ' The empty Then branch is the "no limit" case. From 0 together
                                ' with a To at or above this entry's maximum adds no condition, so
                                ' an unrestricted range costs nothing in the query.
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.DDATE BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        ' Case 2 adds nothing even when flagged.
                        Case 2
                        Case 3   '注意 
                            ' When mblnTenpoFree is set, From/To are ignored. mstrWhereInTenpo is
                            ' appended right after the column name, so it must carry the operator
                            ' and values itself, with A.TENPO as its left operand.
                            If mblnTenpoFree Then
                                mstrSQL_Where = mstrSQL_Where & _
                       "  AND  A.TENPO  " & mstrWhereInTenpo
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.TENPO = " & .lngFrom
                                Else
                                    ' The full-range bound for TENPO is 99999, so From=0 and
                                    ' To=99999 leaves the store column unfiltered.
                                    If .lngFrom = 0 And .lngTo >= 99999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 4
                            ' Here the sentinel test comes first, so the join helpers are called
                            ' only when a condition will really be added. Since From=0 and
                            ' To>=9999 can never be equal, this order gives the same filter as the
                            ' equality-first cases.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                ' The condition uses alias C, so both helpers are requested before
                                ' it: subBUMON_Add when blnTable(1) is False and subBUNRI_Add when
                                ' blnTable(2) is False.
                                If Not blnTable(1) Then
                                    subBUMON_Add()
                                End If
                                If Not blnTable(2) Then
                                    subBUNRI_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    ' NVL maps a NULL C.GRUP to 0, so rows with no value there are
                                    ' kept only by a range that includes 0.
                                    mstrSQL_Where = mstrSQL_Where & _
                                "  AND  NVL(C.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                               "  AND  NVL(C.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 5           '部'
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                ' Alias B is used next, so subBUMON_Add is requested only while
                                ' blnTable(1) is False. This is the same check used by case 4 and
                                ' by the ZKUBN condition after the loop.
                                If Not blnTable(1) Then
                                    subBUMON_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  NVL(B.GRUP , 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  NVL(B.GRUP , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 6
                            ' Like the TENPO case, a set mblnBumonFree replaces the From/To test
                            ' with the stored mstrWhereInBumon fragment, appended after "A.BUMON
                            ' ".
                            If mblnBumonFree Then
                                mstrSQL_Where = mstrSQL_Where & _
                       "  AND  A.BUMON " & mstrWhereInBumon
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.BUMON = " & .lngFrom
                                Else
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.BUMON BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 7
                            ' A set mblnSiireFree appends mstrWhereInSiire after A.SIIRE.
                            ' Otherwise the range logic applies with a full-range bound of 999999.
                            If mblnSiireFree Then
                                mstrSQL_Where = mstrSQL_Where & _
                       "  AND  A.SIIRE " & mstrWhereInSiire
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.SIIRE = " & .lngFrom
                                Else
                                    If .lngFrom = 0 And .lngTo >= 999999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & _
                                        "  AND  A.SIIRE BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 8
                            ' A set mblnMakerFree appends mstrWhereInMaker after A.MAKER.
                            ' Otherwise the bound 999999999 marks the full range.
                            If mblnMakerFree Then
                                mstrSQL_Where = mstrSQL_Where & _
                       "  AND  A.MAKER " & mstrWhereInMaker
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.MAKER = " & .lngFrom
                                Else
                                    If .lngFrom = 0 And .lngTo >= 999999999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.MAKER BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 9   '商品°
                            ' Unlike cases 14 to 16, this asks for subSYOHN_Add before the range
                            ' test. The helper is therefore requested even when From=0 and
                            ' To>=99999999 leave D.CLASS unfiltered.
                            If Not blnTable(3) Then
                                subSYOHN_Add()
                            End If
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                        "  AND  NVL(D.CLASS , 0 ) = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                          "  AND  NVL(D.CLASS , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 10  'JAN
                            ' JAN is compared as a number, and the full-range bound has 13 digits.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.JAN   = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                               "  AND  A.JAN   BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 11        '担当'
                            ' TANTO on alias A uses the same 13-digit full-range bound as JAN.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.TANTO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                "  AND  A.TANTO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 12       '性別'
                        Case 13      '年代'

                        Case 14      '集計区分'
                            ' D.SYUKYU has a full-range bound of 99. subSYOHN_Add is requested
                            ' only once a condition will be written.
                            If .lngFrom = 0 And .lngTo >= 99 Then
                            Else
                                If Not blnTable(3) Then
                                    subSYOHN_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  NVL(D.SYUKYU , 0) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 15
                            ' Same shape as case 14, on D.REPOT with a full-range bound of 9999.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If Not blnTable(3) Then
                                    subSYOHN_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                                 "  AND  NVL(D.REPOT, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  NVL(D.REPOT, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 16               '商品棚番
                            ' Same shape again, on D.TANABAN with a full-range bound of 99999999.
                            If .lngFrom = 0 And .lngTo >= 99999999 Then
                            Else
                                If Not blnTable(3) Then
                                    subSYOHN_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                                 "  AND  NVL(D.TANABAN, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                 "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 17         '品名ﾛｰﾏ'

                        Case 18        '品名漢字'

                        Case 19   '委託'
                            ' A.ITAK uses a one-digit full-range bound. From=0 and To=9 add
                            ' nothing, while From=To=0 gives "A.ITAK = 0".
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.ITAK = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.ITAK BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 20       '修正'
                        Case 21       '品名'
                        Case 22       '仮品名'
                        Case 23       'BC品名'
                        Case 24       'GS品名'
                        Case 25       'JF品名'
                        Case 26      '品番コード
                            ' This entry ignores lngFrom/lngTo and reads the global strings
                            ' gstrHINBANFrom and gstrHINBANTo. They are compared exactly, without
                            ' trimming.
                            If gstrHINBANFrom = gstrHINBANTo Then
                                ' Replace doubles each single quote so the value stays one string
                                ' literal. For example, AB'C is written as 'AB''C'.
                                mstrSQL_Where = mstrSQL_Where & _
                                 "  AND  A.HINBAN = '" & Replace(gstrHINBANFrom, "'", "''") & "'"
                            Else
                                ' The full-range sentinel is a single space for From and fifteen
                                ' z's for To. Any other pair, including an empty From, produces a
                                ' BETWEEN.
                                If gstrHINBANFrom = " " And gstrHINBANTo = "zzzzzzzzzzzzzzz" Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                   " AND  A.HINBAN  BETWEEN '" & Replace(gstrHINBANFrom, "'", "''") & "' AND '" & Replace(gstrHINBANTo, "'", "''") & "'"
                                End If
                            End If
                        Case 27       'コロ
                            ' A.COLONO follows the numeric pattern with a full-range bound of
                            ' 9999.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                                  "  AND  A.COLONO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                     "  AND  A.COLONO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 28        'サイズ'
                            ' A.SIZENO follows the same pattern and bound as COLONO.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                                  "  AND  A.SIZENO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                     "  AND  A.SIZENO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 29   '季節'
                            ' A set mblnKisetuFree appends mstrWhereInKisetu after A.KISETU.
                            ' Otherwise the range logic applies with bound 9999.
                            If mblnKisetuFree Then
                                mstrSQL_Where = mstrSQL_Where & _
                       "  AND  A.KISETU " & mstrWhereInKisetu
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.KISETU = " & .lngFrom
                                Else
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 30   '品区分2'

                        Case 31   '調合'
                            ' A.CYOUAI uses the numeric pattern with a full-range bound of 999999.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                                    "  AND  A.CYOUAI = " & .lngFrom

                            Else
                                If .lngFrom = 0 And .lngTo >= 999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                        "  AND  A.CYOUAI BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 32            'COLOR'
                            ' Both bounds are trimmed before comparing, so "  RED" and "RED" count
                            ' as equal and produce an equality on the trimmed value.
                            If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & _
                                  "  AND  A.COLOR = '" & Replace(gstrCOLORNMFrom.Trim, "'", "''") & "'"
                            Else
                                ' After trimming, an empty From with ten z's in To means no COLOR
                                ' limit. The trimmed To value is written unpadded.
                                If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                    ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                    mstrSQL_Where = mstrSQL_Where & _
                                     " AND  A.COLOR  BETWEEN '" & Replace(gstrCOLORNMFrom.Trim.PadRight(1), "'", "''") & "' AND '" & Replace(gstrCOLORNMTo.Trim, "'", "''") & "'"
                                End If
                            End If
                        Case 33
                            ' SSIZE mirrors the COLOR case using gstrSIZENMFrom and gstrSIZENMTo,
                            ' with the same trimming and the same empty / ten-z sentinel.
                            If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & _
                                    "  AND  A.SSIZE = '" & Replace(gstrSIZENMFrom.Trim, "'", "''") & "'"
                            Else
                                If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    ' As in the COLOR case, the trimmed From is padded to at least
                                    ' one character before quoting.
                                    mstrSQL_Where = mstrSQL_Where & _
                                        " AND  A.SSIZE  BETWEEN '" & Replace(gstrSIZENMFrom.Trim.PadRight(1), "'", "''") & "' AND '" & Replace(gstrSIZENMTo.Trim, "'", "''") & "'"
                                End If

                            End If
                        Case 34
                            ' Like case 9, this requests subSYOHN_Add whether or not a condition
                            ' follows. It filters D.TANTO with the 13-digit full-range bound.
                            If Not blnTable(3) Then
                                subSYOHN_Add()
                            End If

                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                        "  AND  NVL(D.TANTO , 0 ) = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                          "  AND  NVL(D.TANTO , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 35
                            ' D.SSDATE gets the same unconditional helper request as cases 9 and
                            ' 34, with a full-range bound of 99999999.
                            If Not blnTable(3) Then
                                subSYOHN_Add()
                            End If

                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                        "  AND  NVL(D.SSDATE , 0 ) = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                          "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 36          'テーブル'
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If Not blnTable(7) Then
                                    subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                                "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                               "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 37          'テーブル'
                            ' Same as case 36 but on I.GYOUTAICD. A NULL is read as 0 through NVL.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If Not blnTable(7) Then
                                    subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                                "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                               "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 39
                            ' This repeats case 1 on A.DDATE. If both are flagged, both conditions
                            ' are ANDed, so the effective range is their overlap. For example,
                            ' 100–200 with 150–300 keeps rows from 150 to 200.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.DDATE = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                              "  AND  A.DDATE BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 41      '店
                            ' A.ATEN follows the numeric pattern with the same 99999 bound as
                            ' TENPO.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & _
                                  "  AND  A.ATEN = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                                     "  AND  A.ATEN  BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 42          'テーブル'
                            ' Cases 42 and 43 use alias J, guarded by blnTable(8) and subATEN_ADD,
                            ' in the same way cases 36 and 37 use I.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If Not blnTable(8) Then
                                    subATEN_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                                "  AND  NVL(J.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                               "  AND  NVL(J.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 43          'テーブル'
                            ' Same as case 42 but on J.GYOUTAICD, again only when the range is not
                            ' the full 0–999 span.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If Not blnTable(8) Then
                                    subATEN_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & _
                                "  AND  NVL(J.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & _
                               "  AND  NVL(J.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                    End Select
                End If
            End With

        Next
        ' This runs after the loop, so it applies whether or not any entry touched alias B. It
        ' requests subBUMON_Add only if nothing earlier already set blnTable(1).
        If gblnBumonZkubnNot2 Then
            If Not blnTable(1) Then
                subBUMON_Add()
            End If
            ' NVL turns a NULL ZKUBN into 0, so rows without a value are kept. Only rows whose
            ' ZKUBN is exactly 2 are dropped.
            mstrSQL_Where = mstrSQL_Where & _
                 "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If

    End Sub



End Class
