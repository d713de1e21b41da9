Imports clsCommDB
Imports clsZAIDY
Imports clsKMF
Imports clsSNAME

Partial Public Class mFrm集計明細会社DD
    Inherits Form

    ''' <summary>
    ''' Appends to mstrSQL_Where without resetting it, so any text already there is kept and each
    ''' new fragment begins with AND. The rows tested run from 1 to C_基本, and each row's lngFrom and
    ''' lngTo are read through the With block.
    ''' </summary>
    Private Sub subSURIAGE_Where()
        Dim i As Integer
        For i = 1 To C_基本
            With gPara基本(i)
                ' The flag on the date row only chooses strict or inclusive: with lngFrom = 500, a
                ' flagged row gives A.DDATE < 500 and an unflagged one gives A.DDATE <= 500. A
                ' flagged date row also goes on into the Select Case below.
                If i = C_日付 Then
                    If .blnWhereFlag = True Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE  < " & CStr(.lngFrom)
                    Else
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE  <= " & CStr(.lngFrom)
                    End If
                End If
                ' Rows 2, 17, 18, 20 to 25 and 31 have empty cases, so setting their flag adds
                ' nothing here.
                If .blnWhereFlag = True Then
                    Select Case i
                        Case 2

                        ' Store: when mblnTenpoFree is True, mstrWhereInTenpo is placed straight
                        ' after the column with no operator, so that string must carry its own
                        ' comparison. Otherwise equality is tested before the full-range test, so
                        ' From = To = 0 still yields A.TENPO = 0. The filter is dropped only for
                        ' From 0 with To at or above 999999.
                        Case 3
                            '店舗
                            If mblnTenpoFree = True Then
                                mstrSQL_Where += "  AND  A.TENPO  " & mstrWhereInTenpo
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  A.TENPO = " & CStr(.lngFrom)
                                Else
                                    '全部指定(初期時)の時、条件の追加を省略する
                                    If .lngFrom = 0 And .lngTo >= 999999 Then

                                    Else
                                        mstrSQL_Where += "  AND  A.TENPO  BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        ' Group: the full-range test comes first, so the alias helpers run only
                        ' when a filter is actually written. The fragment uses alias C, and
                        ' subBUMON_Add and subBUNRI_Add are each called while their blnTable slot
                        ' is False. NVL maps a null C.GRUP to 0, so a range such as 0 to 5 also
                        ' matches rows with no group.
                        Case 4
                            'グループ
                            If .lngFrom = 0 And .lngTo >= 9999 Then

                            Else
                                If blnTable(1) = False Then subBUMON_Add()
                                If blnTable(2) = False Then subBUNRI_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(C.GRUP, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(C.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Uses B.GRUP under the same NVL-to-0 rule and needs only the alias from
                        ' subBUMON_Add. A range of 0 to at least 9999 adds nothing.
                        Case 5
                            '部門
                            If .lngFrom = 0 And .lngTo >= 9999 Then

                            Else
                                If blnTable(1) = False Then subBUMON_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(B.GRUP , 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(B.GRUP , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' Follows the store pattern on A.BUMON: the free-selection string when
                        ' mblnBumonFree is set, otherwise equality, BETWEEN, or nothing for 0 to
                        ' at least 9999.
                        Case 6
                            '部門
                            If mblnBumonFree = True Then
                                mstrSQL_Where += "  AND  A.BUMON " & mstrWhereInBumon
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  A.BUMON = " & CStr(.lngFrom)
                                Else
                                    '全部指定(初期時)の時、条件の追加を省略する
                                    If .lngFrom = 0 And .lngTo >= 9999 Then

                                    Else
                                        mstrSQL_Where += "  AND  A.BUMON BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        ' Supplier on A.SIIRE follows the store pattern, with mstrWhereInSiire for
                        ' free selection and 999999 as the full-range ceiling.
                        Case 7
                            '仕入先
                            If mblnSiireFree = True Then
                                mstrSQL_Where += "  AND  A.SIIRE " & mstrWhereInSiire
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  A.SIIRE = " & CStr(.lngFrom)
                                Else
                                    '全部指定(初期時)の時、条件の追加を省略する
                                    If .lngFrom = 0 And .lngTo >= 999999 Then

                                    Else
                                        mstrSQL_Where += "  AND  A.SIIRE BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        ' Maker on A.MAKER follows the same pattern with a ceiling of 999999999,
                        ' so From 0 To 999999998 still writes a BETWEEN.
                        Case 8
                            'メーカー
                            If mblnMakerFree = True Then
                                mstrSQL_Where += "  AND  A.MAKER " & mstrWhereInMaker
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  A.MAKER = " & CStr(.lngFrom)
                                Else
                                    '全部指定(初期時)の時、条件の追加を省略する
                                    If .lngFrom = 0 And .lngTo >= 999999999 Then

                                    Else
                                        mstrSQL_Where += "  AND  A.MAKER BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If

                        ' D.CLASS treats nulls as 0. subSYOHN_Add is called only when the range is
                        ' narrower than 0 to 9999.
                        Case 9
                            '分類１
                            If .lngFrom = 0 And .lngTo >= 9999 Then

                            Else
                                If blnTable(3) = False Then subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(D.CLASS , 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(D.CLASS , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' JAN code is compared as a number built with CStr, so no quotes surround
                        ' the value. Equality is checked before the 0 to 9999999999999 skip.
                        Case 10
                            'JANコード
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  A.JAN   = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then

                                Else
                                    mstrSQL_Where += "  AND  A.JAN   BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        ' A.TANTO uses the same numeric scheme of equality, then BETWEEN or skip,
                        ' with the 9999999999999 ceiling.
                        Case 11
                            '担当者
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  A.TANTO = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then

                                Else
                                    mstrSQL_Where += "  AND  A.TANTO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        ' A.KYAKU uses the same 9999999999999 ceiling as the two cases above.
                        Case 12
                            '得意先
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  A.KYAKU = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then

                                Else
                                    mstrSQL_Where += "  AND  A.KYAKU BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        ' A.KYKSO has a ceiling of 999, so From 0 To 998 still filters.
                        Case 13
                            '得意先相手
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  A.KYKSO = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 999 Then

                                Else
                                    mstrSQL_Where += "  AND  A.KYKSO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        ' D.SYUKYU treats nulls as 0. The skip covers 0 to at least 99, and
                        ' subSYOHN_Add runs only when a filter is written.
                        Case 14
                            '商品　祝祭
                            If .lngFrom = 0 And .lngTo >= 99 Then

                            Else
                                If blnTable(3) = False Then subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(D.SYUKYU , 0) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        ' D.REPOT follows the same rules with a ceiling of 9999.
                        Case 15
                            '商品　レポート
                            If .lngFrom = 0 And .lngTo >= 9999 Then

                            Else
                                If blnTable(3) = False Then subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(D.REPOT , 0) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(D.REPOT , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        ' D.TANABAN follows the same rules with a ceiling of 99999999.
                        Case 16
                            '商品　棚番
                            If .lngFrom = 0 And .lngTo >= 99999999 Then

                            Else
                                If blnTable(3) = False Then subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(D.TANABAN, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 17

                        Case 18

                        ' A.ITAK has the smallest ceiling, 9. From 0 To 9 adds nothing, while From
                        ' 1 To 9 writes BETWEEN 1 AND 9.
                        Case 19
                            '構成比区分
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  A.ITAK = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 9 Then

                                Else
                                    mstrSQL_Where += "  AND  A.ITAK BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 20

                        Case 21

                        Case 22

                        Case 23

                        Case 24

                        Case 25

                        Case 26 '品番
                            ' Both text bounds are trimmed before testing, so ' AB' and 'AB '
                            ' count as equal and give A.HINBAN = 'AB'. Doubling each apostrophe
                            ' keeps a value such as O'K inside the literal as 'O''K'.
                            If gstrHINBANFrom.Trim() = gstrHINBANTo.Trim() Then
                                mstrSQL_Where += "  AND  A.HINBAN = " & "'" & gstrHINBANFrom.Trim().Replace("'", "''") & "'"
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If gstrHINBANFrom.Trim() = "" And gstrHINBANTo.Trim() = "zzzzzzzzzzzzzzz" Then

                                Else
                                    ' The filter is skipped only when From is empty and To is
                                    ' exactly fifteen z's. A To of fourteen z's still adds
                                    ' BETWEEN, compared by the database's string ordering.
                                    ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                    ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                    mstrSQL_Where += " AND  A.HINBAN  BETWEEN '" & gstrHINBANFrom.Trim().PadRight(1).Replace("'", "''") & "' AND '" & gstrHINBANTo.Trim().Replace("'", "''") & "'"
                                End If
                            End If

                        ' Colour number on A.COLONO is compared as a number, with a ceiling of
                        ' 9999.
                        Case 27 'カラーNO
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  A.COLONO = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 9999 Then

                                Else
                                    mstrSQL_Where += "  AND  A.COLONO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        ' Size number on A.SIZENO uses the same 9999 ceiling.
                        Case 28 'サイズNo
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  A.SIZENO = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 9999 Then

                                Else
                                    mstrSQL_Where += "  AND  A.SIZENO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        ' Season on A.KISETU follows the store pattern, using mstrWhereInKisetu
                        ' for free selection.
                        Case 29 '季節
                            If mblnKisetuFree = True Then
                                mstrSQL_Where += "  AND  A.KISETU " & mstrWhereInKisetu
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  A.KISETU = " & CStr(.lngFrom)
                                Else
                                    '全部指定(初期時)の時、条件の追加を省略する
                                    If .lngFrom = 0 And .lngTo >= 9999 Then

                                    Else
                                        mstrSQL_Where += "  AND  A.KISETU BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If

                        ' D.HINKUBN2 treats nulls as 0, with a skip ceiling of 99.
                        Case 30
                            '品区分２
                            If .lngFrom = 0 And .lngTo >= 99 Then

                            Else
                                If blnTable(3) = False Then subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(D.HINKUBN2, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(D.HINKUBN2, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 31

                        Case 32 'カラー名
                            ' Colour name mirrors the HINBAN case, but the skip requires To to be
                            ' exactly ten z's. PadRight(1) on the lower bound serves the same
                            ' purpose as in case 26.
                            If gstrCOLORNMFrom.Trim() = gstrCOLORNMTo.Trim() Then
                                mstrSQL_Where += "  AND  A.COLOR = " & "'" & gstrCOLORNMFrom.Trim().Replace("'", "''") & "'"
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If gstrCOLORNMFrom.Trim() = "" And gstrCOLORNMTo.Trim() = "zzzzzzzzzz" Then

                                Else
                                    mstrSQL_Where += " AND  A.COLOR  BETWEEN '" & gstrCOLORNMFrom.Trim().PadRight(1).Replace("'", "''") & "' AND '" & gstrCOLORNMTo.Trim().Replace("'", "''") & "'"
                                End If
                            End If

                        Case 33 'サイズ名
                            ' Size name on A.SSIZE follows the colour-name rules, including the
                            ' same ten-z skip.
                            If gstrSIZENMFrom.Trim() = gstrSIZENMTo.Trim() Then
                                mstrSQL_Where += "  AND  A.SSIZE = " & "'" & gstrSIZENMFrom.Trim().Replace("'", "''") & "'"
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If gstrSIZENMFrom.Trim() = "" And gstrSIZENMTo.Trim() = "zzzzzzzzzz" Then

                                Else
                                    mstrSQL_Where += " AND  A.SSIZE  BETWEEN '" & gstrSIZENMFrom.Trim().PadRight(1).Replace("'", "''") & "' AND '" & gstrSIZENMTo.Trim().Replace("'", "''") & "'"
                                End If
                            End If

                        Case 34 '商品　担当者
                            ' Unlike the other D-alias cases, subSYOHN_Add is called before the
                            ' full-range test, so it runs even when 0 to 9999999999999 adds no
                            ' condition.
                            If blnTable(3) = False Then subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  NVL(D.TANTO , 0 ) = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then

                                Else
                                    mstrSQL_Where += "  AND  NVL(D.TANTO , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        Case 35 '販売日付
                            ' D.SSDATE also calls subSYOHN_Add ahead of the range test. Its skip
                            ' ceiling is 99999999, and nulls compare as 0.
                            If blnTable(3) = False Then subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where += "  AND  NVL(D.SSDATE , 0 ) = " & CStr(.lngFrom)
                            Else
                                '全部指定(初期時)の時、条件の追加を省略する
                                If .lngFrom = 0 And .lngTo >= 99999999 Then

                                Else
                                    mstrSQL_Where += "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 36
                            '店舗Ｇ
                            If .lngFrom = 0 And .lngTo >= 999 Then

                            Else
                                If blnTable(7) = False Then subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(I.GRUP, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(I.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 37 '業態コード
                            ' I.GYOUTAICD follows the store-group rules with the same 999 ceiling.
                            If .lngFrom = 0 And .lngTo >= 999 Then

                            Else
                                If blnTable(7) = False Then subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where += "  AND  NVL(I.GYOUTAICD, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where += "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                    End Select
                End If
            End With
        Next

        '売上TRANZ
        If gblnBumonZkubnNot2 Then
            ' When gblnBumonZkubnNot2 is set, rows whose B.ZKUBN is 2 are excluded after all row
            ' conditions. NVL turns a null ZKUBN into 0, so those rows stay in. The fragment uses
            ' alias B, hence the subBUMON_Add guard.
            If blnTable(1) = False Then subBUMON_Add()
            mstrSQL_Where += "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If

    End Sub

End Class
