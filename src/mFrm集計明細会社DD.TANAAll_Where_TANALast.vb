' Builds Oracle SQL text for inventory queries by concatenating strings into form-level fields.
' subTANAAll_Where walks the gPara基本 condition slots and appends one AND clause per enabled slot
' to mstrSQL_Where, first calling a table-add helper when blnTable shows that the column's joined
' table is not there yet. subMake_SQL_TANALast resets every SQL segment and fills the fixed parts
' of a query that keeps only the latest row per company, store, shelf and JAN. It then runs the
' helper steps in a fixed order and joins the segments in one set sequence. What each segment
' holds therefore depends on call order: helpers must run after the resets and before the final
' concatenation.
Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form


    ''2003/05/23 棚卸条件追加↓

    Private Sub subTANAAll_Where()

        ' Start and end of a combined date-time key (date times 1,000,000 plus a six-digit time),
        ' used only by slot 2.
        Dim lngDATETIME_S As Long
        Dim lngDATETIME_E As Long

        Dim int番号 As Integer
        ' Slots 1 to C_基本 are condition slots; only slots whose blnWhereFlag is set add SQL, and
        ' the Select maps each slot number to one column.
        For int番号 = 1 To C_基本

            If gPara基本(int番号).blnWhereFlag = True Then

                Select Case int番号
                    Case 1    '発生日 / 発生月

                        ' When the time slot is also enabled, slot 2 emits one combined date-time
                        ' range that already bounds SDATE, so the plain date clause is skipped.
                        If gPara基本(C_時間).blnWhereFlag = True Then
                            Exit Select
                        End If

                        ' Pattern used by most numeric slots: equal bounds give an equality test,
                        ' the default full range (0 up to the column's all-nines maximum, here
                        ' 99999999) adds nothing, and any other range gives BETWEEN. Example: 0 to
                        ' 99999999 adds no clause, 5 to 5 adds "= 5", and 5 to 9 adds "BETWEEN 5
                        ' AND 9".
                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SDATE = " & gPara基本(int番号).lngFrom
                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 99999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SDATE BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 2    '発生時刻 / --

                        ' Applies only when the date slot is also on; a time range alone adds
                        ' nothing. Example: date bounds D1..D2 with times 90000..180000 give
                        ' D1*1000000+90000 through D2*1000000+180000, so the time window limits
                        ' only the first and last days.
                        If gPara基本(C_日付).blnWhereFlag = True Then
                            lngDATETIME_S = gPara基本(C_日付).lngFrom * 1000000 + gPara基本(int番号).lngFrom

                            lngDATETIME_E = gPara基本(C_日付).lngTo * 1000000 + gPara基本(int番号).lngTo

                            ' The SQL side builds the same key from SDATE and STIME, so both sides
                            ' compare numbers with six digits reserved for the time.
                            mstrSQL_Where = mstrSQL_Where & "  AND  (A.SDATE * 1000000) + A.STIME " & " BETWEEN " & lngDATETIME_S & " AND " & lngDATETIME_E
                        End If

                    Case 3    '店CD / 店   (店舗)

                        ' In free mode the prebuilt mstrWhereInTenpo fragment goes straight after
                        ' the column name, so it must carry its own operator. The From/To bounds
                        ' are ignored in that mode.
                        If mblnTenpoFree = True Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & mstrWhereInTenpo
                        Else
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & gPara基本(int番号).lngFrom
                            Else
                                If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 99999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                                End If
                            End If
                        End If

                    Case 4    '部門グループ / 部門グループ

                        ' For joined columns the full-range check comes first and jumps past the
                        ' table-add calls through GoTo SET_NEXT, so an unrestricted group slot
                        ' never adds a join. C.GRUP needs tables 1 and 2.
                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                            GoTo SET_NEXT
                        Else
                            If blnTable(1) = False Then
                                subBUMON_Add()
                            End If
                            If blnTable(2) = False Then
                                subBUNRI_Add()
                            End If

                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                ' NVL turns a missing group into 0, so a range starting at 0 also
                                ' keeps rows that have no group value.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 5    '部門グループ / 部門グループ (部門)

                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                            GoTo SET_NEXT
                        Else
                            ' B.GRUP needs only table 1, added by subBUMON_Add.
                            If blnTable(1) = False Then
                                subBUMON_Add()
                            End If
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If

                        End If

                    Case 6    '部門CD / 部門  (部門)

                        ' Same free-mode rule as the store slot, using mstrWhereInBumon.
                        If mblnBumonFree = True Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                        Else
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & gPara基本(int番号).lngFrom
                            Else
                                If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & _
                                                    gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo

                                End If
                            End If
                        End If

                    Case 7    '仕入先CD / 仕入先

                        If mblnSiireFree = True Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
                        Else
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & gPara基本(int番号).lngFrom
                            Else
                                If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                                End If
                            End If
                        End If

                    Case 8    'メーカーCD / メーカー

                        If mblnMakerFree = True Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
                        Else
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & gPara基本(int番号).lngFrom
                            Else
                                ' Each column has its own full-range maximum, here nine digits. If
                                ' a code length changes, this limit must change too, or an
                                ' all-inclusive range will add a needless BETWEEN.
                                If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                                End If
                            End If
                        End If

                    Case 9    '商品分類 / 商品分類

                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                            GoTo SET_NEXT
                        Else
                            ' Columns under alias D come from table 3, added by subSYOHN_Add.
                            ' Slots 14, 15, 19, 34 and 35 use the same check.
                            If blnTable(3) = False Then
                                subSYOHN_Add()
                            End If

                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 10    'JANコード

                        ' JAN has no free mode and no joined table. Its open upper bound is
                        ' thirteen nines, which still fits in a Long.
                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & gPara基本(int番号).lngFrom
                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999999999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 11    '担当者CD / 担当者

                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & gPara基本(int番号).lngFrom
                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999999999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    ' VB Select Case does not fall through, so a slot with an empty Case, such as
                    ' 12 or 13, adds no condition even when it is enabled.
                    Case 12   'レジスタNO / ﾚｼﾞ
                    Case 13   'レシートNO

                    Case 14    '食区分 / 食区分

                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 99 Then
                            GoTo SET_NEXT
                        Else
                            If blnTable(3) = False Then
                                subSYOHN_Add()
                            End If
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 15    'Re分類 / Re分類

                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                            GoTo SET_NEXT
                        Else
                            If blnTable(3) = False Then
                                subSYOHN_Add()
                            End If
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 16    '棚コード / 棚コード

                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then

                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TANA = " & gPara基本(int番号).lngFrom

                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 99999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANA BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 17    '帳票NO / 帳票NO

                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.HTNO = " & gPara基本(int番号).lngFrom
                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.HTNO BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    ' Slot 18 is empty and does not share slot 19's body.
                    Case 18    '行番号 / 行№
                    Case 19    '扱区分

                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9 Then
                            GoTo SET_NEXT
                        Else
                            If blnTable(3) = False Then
                                subSYOHN_Add()
                            End If

                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.ITAK , 0) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.ITAK , 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 20   'Ｘ軸 / Ｘ軸
                    Case 21   'Ｙ軸 / Ｙ軸
                    Case 22   'Ｚ軸 / Ｚ軸
                    Case 23   'チェックボックス

                    Case 24   'データ選択
                    Case 25   '汎用
                    Case 26   '品番

                        ' Text bounds are compared after Trim, and single quotes are doubled so
                        ' that a value containing ' stays inside its literal. The open range is a
                        ' blank lower bound up to fifteen z's.
                        If gstrHINBANFrom.Trim = gstrHINBANTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & gstrHINBANFrom.Trim.Replace("'", "''") & "'"
                        Else
                            If gstrHINBANFrom.Trim = "" And gstrHINBANTo.Trim = "zzzzzzzzzzzzzzz" Then
                            Else
                                ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  BETWEEN '" & gstrHINBANFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrHINBANTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 27   '(商品登録)色

                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & gPara基本(int番号).lngFrom
                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & _
                                                gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 28    '(商品登録)サイズ

                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & gPara基本(int番号).lngFrom
                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & _
                                                gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 29    '季節CD / 季節

                        If mblnKisetuFree = True Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                        Else
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & gPara基本(int番号).lngFrom
                            Else
                                If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & _
                                                    gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo

                                End If
                            End If
                        End If

                    Case 30   'データ区分
                    Case 31   'インチェック
                    Case 32   '(商品登録)色

                        ' Same text-range rules as the HINBAN slot, with ten z's as the open upper
                        ' bound.
                        If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
                        Else
                            If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 33    '(商品登録)サイズ

                        If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
                        Else
                            If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrSIZENMTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 34    '商品登録担当者
                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 9999999999999 Then
                            GoTo SET_NEXT
                        Else
                            If blnTable(3) = False Then
                                subSYOHN_Add()
                            End If
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If
                    Case 35    '商品.作成年月日
                        ' Here table 3 is added before any range check, so even the default range
                        ' joins the product table although no clause follows.
                        If blnTable(3) = False Then
                            subSYOHN_Add()
                        End If
                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & gPara基本(int番号).lngFrom
                        Else
                            If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 99999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo

                            End If
                        End If


                    Case 36 '店舗グループ

                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 999 Then
                            GoTo SET_NEXT
                        Else
                            If blnTable(7) = False Then
                                subTENPO_ADD()
                            End If
                            If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & gPara基本(int番号).lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                            End If
                        End If

                    Case 37  ''業態
                        ' The GoTo leaves this slot before the join is added, so the missing Else
                        ' behaves the same as in the other joined slots.
                        If gPara基本(int番号).lngFrom = 0 And gPara基本(int番号).lngTo >= 999 Then
                            GoTo SET_NEXT
                        End If
                        If blnTable(7) = False Then
                            subTENPO_ADD()
                        End If
                        If gPara基本(int番号).lngFrom = gPara基本(int番号).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & gPara基本(int番号).lngFrom
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & gPara基本(int番号).lngFrom & " AND " & gPara基本(int番号).lngTo
                        End If

                End Select


            End If
' Target of every GoTo above. It sits just before Next, so the loop moves on to the next slot.
SET_NEXT:
        Next

        ' Applied after the loop regardless of the slot flags. It excludes rows whose department
        ' ZKUBN is 2, and NVL keeps rows that have no department value.
        If gblnBumonZkubnNot2 Then
            If blnTable(1) = False Then
                subBUMON_Add()
            End If
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If

    End Sub

    ''' <summary>
    ''' Builds the whole query into mstrSQL. int取得 is only passed on to subItemI_通常.
    ''' </summary>
    Private Sub subMake_SQL_TANALast(ByVal int取得 As Integer)

        ''--------------------------------------------------------------------------------------------------
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' Optimizer hint text from hint slot 9 is placed right after SELECT.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(9).strHinto

        mstrSQL_Item = ""

        mstrSQL_From = " FROM  TNATZ A  "
        ' Inline view Z gives, for each company, store, shelf and JAN, the latest
        ' SDATE*1000000+STIME among TNATZ rows that pass the Y filters. The text stays open here;
        ' mstrSQL_Where and mstrSQL_From1 complete it.
        mstrSQL_From0 = " , ( SELECT NVL(Y.KAISYA,0) AS ZKAISYA ," & _
                            "NVL(Y.TENPO ,0) AS ZTENPO  ," & _
                            "NVL(Y.TANA  ,0) AS ZTANA   ," & _
                            "NVL(Y.JAN   ,0) AS ZJAN    ," & _
                            "MAX(Y.SDATE * 1000000 + Y.STIME ) AS ZDATETIME FROM TNATZ Y "

        ' In this query mstrSQL_Where is the inner WHERE of the inline view. At assembly it comes
        ' before GROUP BY, so anything appended to it filters Y rows, not A rows.
        mstrSQL_Where = " WHERE  Y.DELDATE = 0 AND Y.TNAERR = 0 "

        '会社条件
        If gblnKaisya_FT = False Then
            ' One company, gintIni会社, unless gblnKaisya_FT asks for the range gintKaisya_S to
            ' gintKaisya_E.
            mstrSQL_Where = mstrSQL_Where & " AND Y.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND Y.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If


        mstrSQL_Where = mstrSQL_Where & "  AND  Y.KUBN = 1 "

        ' Closes the view and opens the outer WHERE. An A row is kept only when its own date-time
        ' equals its key's latest value, so two rows sharing that latest date-time are both
        ' returned.
        mstrSQL_From1 = " GROUP BY Y.KAISYA , Y.TENPO , Y.TANA , Y.JAN  ) Z " & _
                        " WHERE  A.KAISYA = ZKAISYA    AND  A.TENPO  = ZTENPO    AND  A.TANA   = ZTANA    AND  A.JAN    = ZJAN    AND  (A.SDATE * 1000000 + A.STIME ) = ZDATETIME "

        mstrSQL_Group = ""

        ' Runs before every step below that may add tables or conditions.
        Call subTable_Chk_Clear()

        ' The inner view always considers MKUBN 0 and 1 only.
        mstrSQL_Where = mstrSQL_Where & " AND Y.MKUBN IN ( 0 , 1 ) "

        ' The outer filter varies. When gintBaraType is nonzero, A rows with MKUBN 2 are allowed,
        ' but the latest date-time still comes from MKUBN 0/1 rows, so such a row returns only
        ' when its date-time equals that value.
        If gintBaraType = 0 Then
            mstrSQL_Where1 = " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where1 = " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        mstrSQL_Where1 = mstrSQL_Where1 & "  AND  A.KUBN = 1 "

        ' Cleared so that the optional fifth segments start empty. The ElseIf lets at most one of
        ' the two condition adders run, and gblnTanaFlag takes priority.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        '2003/05/26
        If gblnTanaFlag = True Then
            Call sub部門条件追加_棚卸()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加_棚卸()
        End If

        ' These steps extend the segments set above, so they must stay after the resets, which
        ' would otherwise wipe what they append.
        Call subTANALast_基本()


        Call subItemI_通常(int取得)

        Call subTANALast_Where()


        ' Fixed order: From5 sits between table A and the inline view, so any table it adds is
        ' listed in the outer FROM. From0, mstrSQL_Where and From1 together form the view and the
        ' start of the outer WHERE. Where1, Where5 and Group follow as outer clauses.
        mstrSQL = mstrSQL_Head & _
                  mstrSQL_Item & _
                  mstrSQL_From & _
                  mstrSQL_From5 & _
                  mstrSQL_From0 & _
                  mstrSQL_Where & _
                  mstrSQL_From1 & _
                  mstrSQL_Where1 & _
                  mstrSQL_Where5 & _
                  mstrSQL_Group


    End Sub

End Class
