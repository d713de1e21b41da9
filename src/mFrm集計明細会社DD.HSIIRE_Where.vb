Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form


#Region " WHERE句を設定するサブルーチン "
    ''' <summary>
    ''' Reads gPara基本, the blnTable flags, the mblnxxxFree flags and the gstr… text bounds, and only
    ''' ever appends to mstrSQL_Where. Calling it twice without resetting that string appends every
    ''' condition a second time. The order of the entries fixes the order of the added conditions.
    ''' </summary>
    Private Sub subHSIIRE_Where()

        Dim int基本 As Integer     '// ループ制御

        ' The index picks the column. For example, entry 3 filters A.TENPO, 6 filters A.BUMON and
        ' 7 filters A.SIIRE. An index with no Case below, or an empty Case, adds nothing.
        For int基本 = 1 To C_基本
            '//***項目入力されている物に該当する項目をWHERE条件に追加
            With gPara基本(int基本)
                ' Unflagged entries are skipped before the Select, so any lngFrom/lngTo values
                ' they hold never reach the SQL.
                If Not .blnWhereFlag Then
                    GoTo NextLoop
                End If

                Select Case int基本
                    ' These are skipped even when blnWhereFlag is True.
                    Case 1, 2   '// 上限、下限はWHERE条件に加えない
                        GoTo NextLoop

                    Case 3  '店舗指定
                        ' In free mode, mstrWhereInTenpo is appended directly after the column
                        ' name, so it has to be a complete IN expression already. lngFrom and
                        ' lngTo are then ignored.
                        If mblnTenpoFree Then
                            '店番に対するIn
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
                        Else
                            ' The equality test runs before the full-range test, so From = To = 0
                            ' yields "A.TENPO = 0" and not an empty condition.
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & CStr(.lngFrom)
                            Else
                                ' For example, From 0 and To 99999 adds nothing. From 10 and To 20
                                ' appends "  AND  A.TENPO  BETWEEN 10 AND 20", and both ends are
                                ' inclusive.
                                If .lngFrom = 0 And .lngTo >= 99999 Then
                                    '// 何もしない
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " _
                                                                  & " BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End If
                    Case 4  '//グループの設定
                        ' Here the full-range test comes first and jumps to NextLoop. A 0–9999
                        ' group range therefore adds neither table nor condition.
                        If .lngFrom = 0 And .lngTo >= 9999 Then
                            '// 何もしない
                            GoTo NextLoop
                        End If

                        ' The condition below uses alias C. The BUMON addition runs and then the
                        ' BUNRI addition, each only while its blnTable flag is still False.
                        If Not blnTable(1) Then     '//BUMON

                            subBUMON_Add()
                        End If

                        If Not blnTable(2) Then     '//BUNRI

                            subBUNRI_Add()
                        End If

                        ' NVL turns a NULL group into 0. With From = To = 0 the filter selects
                        ' rows that have no group, and any range starting at 0 includes them.
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & CStr(.lngFrom)
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 )" _
                                                          & " BETWEEN " & .lngFrom & " AND " & .lngTo
                        End If

                    Case 5  '//グループの設定(分類用)
                        ' Works like entry 4, but the group is read from alias B, so only the
                        ' BUMON addition is needed.
                        If .lngFrom = 0 And .lngTo >= 9999 Then
                            '// 何もしない
                            GoTo NextLoop
                        End If

                        If Not blnTable(1) Then     '//BUMON

                            subBUMON_Add()
                        End If

                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & CStr(.lngFrom)
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 )" _
                                                          & " BETWEEN " & .lngFrom & " AND " & .lngTo
                        End If

                    Case 6  '部門指定
                        ' When mblnBumonFree is True, the prepared list mstrWhereInBumon replaces
                        ' the range.
                        If mblnBumonFree Then
                            '// In条件
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                        Else
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & CStr(.lngFrom)
                            Else
                                ' For departments the "all" range is 0 to 9999 or more. From 0 and
                                ' To 9999 adds nothing, while From 0 and To 500 gives "A.BUMON
                                ' BETWEEN 0 AND 500".
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                    '// 何もしない
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON" _
                                                                  & " BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End If

                    Case 7  '仕入先指定
                        ' Supplier filter. The full range is 0 to 999999.
                        If mblnSiireFree Then
                            '// In条件
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
                        Else
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 999999 Then
                                    '// 何もしない
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE" _
                                                                  & " BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End If

                    Case 8  'メーカー指定
                        ' Maker filter. Its full range needs an upper bound of at least 999999999.
                        If mblnMakerFree Then
                            '// In条件
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
                        Else
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 999999999 Then
                                    '// 何もしない
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER" _
                                                                  & " BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End If

                    Case 9  '// クラス
                        ' Like entries 4 and 5, the full-range test comes first, so subSYOHN_Add
                        ' is only called when a class condition will really be added.
                        If .lngFrom = 0 And .lngTo >= 9999 Then
                            '// 何もしない
                            GoTo NextLoop
                        End If
                        '// 商品テーブル作成
                        If Not blnTable(3) Then
                            subSYOHN_Add()
                        End If
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.CLASS , 0 ) = " & CStr(.lngFrom)
                        Else
                            mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.CLASS , 0 )" _
                                        & " BETWEEN " & .lngFrom & " AND " & .lngTo
                        End If

                    Case 10  '// JANコード
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & CStr(.lngFrom)
                        Else
                            ' Bounds are joined into the SQL unquoted, so JAN is compared as a
                            ' number. The full range is 0 to 9999999999999.
                            If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  A.JAN  " _
                                            & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    Case 11  '// 担当者コード
                        ' Filters A.TANTO the same way as JAN, with the same 13-digit upper limit
                        ' for "all".
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & CStr(.lngFrom)
                        Else
                            If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  A.TANTO" _
                                            & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If
                    ' Entries 12 and 13 add no condition even when flagged.
                    Case 12  '// 行数に関する項目
                    Case 13

                    Case 14  '//用品区分の設定
                        ' Unlike entries 9 and 16, the SYOHN addition happens before the range
                        ' test. A 0–99 range that adds no condition still triggers it.
                        If Not blnTable(3) Then
                            subSYOHN_Add()
                        End If
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.SYUKYU , 0) = " & CStr(.lngFrom)
                        Else
                            ' Full range 0 to 99. For example, From 0 and To 50 gives
                            ' "NVL(D.SYUKYU , 0 ) BETWEEN 0 AND 50", which also takes in rows
                            ' whose SYUKYU is NULL.
                            If .lngFrom = 0 And .lngTo >= 99 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.SYUKYU , 0 )" _
                                        & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    Case 15  '//レポート区分の設定
                        ' Report class on D.REPOT. As in entry 14, the table addition comes before
                        ' the full-range test.
                        If Not blnTable(3) Then
                            subSYOHN_Add()
                        End If
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.REPOT , 0) = " & CStr(.lngFrom)
                        Else
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.REPOT , 0 )" _
                                        & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    Case 16  '//棚番の設定
                        ' The full-range test wraps the table addition here, so a 0–99999999 shelf
                        ' range touches neither the tables nor the condition.
                        If .lngFrom = 0 And .lngTo >= 99999999 Then
                            '// 何もしない
                        Else
                            If Not blnTable(3) Then
                                subSYOHN_Add()
                            End If
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  NVL(D.TANABAN, 0 ) = " & CStr(.lngFrom)
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  NVL(D.TANABAN, 0 )" _
                                            & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    ' Entries 17 and 18 add nothing.
                    Case 17  '// 手動訂正日
                    Case 18

                    Case 19  '//伝票区分の設定
                        If Not blnTable(3) Then
                            subSYOHN_Add()
                        End If
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.ITAK , 0) = " & CStr(.lngFrom)
                        Else
                            ' The full range is 0 to 9. For example, From 1 and To 3 gives
                            ' "NVL(D.ITAK , 0 ) BETWEEN 1 AND 3", and From 0 and To 9 adds
                            ' nothing.
                            If .lngFrom = 0 And .lngTo >= 9 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.ITAK , 0 )" _
                                        & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    ' Entries 20 through 25 add nothing.
                    Case 20
                    Case 21
                    Case 22
                    Case 23
                    Case 24
                    Case 25

                    Case 26 '// CSV品番
                        ' Entry 26 ignores lngFrom/lngTo and compares the trimmed
                        ' gstrHINBANFrom/To text. Each single quote is doubled, so AB'C is written
                        ' as 'AB''C'.
                        If gstrHINBANFrom.Trim = gstrHINBANTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & gstrHINBANFrom.Trim.Replace("'", "''") & "'"
                        Else
                            ' A blank lower bound with fifteen z's as the upper bound counts as
                            ' "all" and adds nothing. A blank lower bound with any other upper
                            ' bound still produces a BETWEEN.
                            If gstrHINBANFrom.Trim = "" And gstrHINBANTo.Trim = "zzzzzzzzzzzzzzz" Then
                                '// 何もしない
                            Else
                                ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                mstrSQL_Where = mstrSQL_Where _
                                                    & " AND  A.HINBAN  BETWEEN '" & gstrHINBANFrom.Trim.PadRight(1).Replace("'", "''") _
                                                    & "' AND '" & gstrHINBANTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 27 '// 色番
                        ' Color number has no IN-list mode. The full range is 0 to 9999.
                        If .lngFrom = .lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & CStr(.lngFrom)
                        Else
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  A.COLONO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    Case 28 '// サイズ
                        ' Size number on A.SIZENO follows the same rules as color number,
                        ' including the 0–9999 full range.
                        If .lngFrom = .lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & CStr(.lngFrom)
                        Else
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  A.SIZENO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    Case 29  '// 季節指定
                        ' Season filter. mblnKisetuFree selects the IN list mstrWhereInKisetu, and
                        ' otherwise the usual equality or range applies.
                        If mblnKisetuFree Then
                            '// In条件
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                        Else
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                    '// 何もしない
                                Else
                                    mstrSQL_Where = mstrSQL_Where _
                                                & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End If
                    ' Entry 30 adds nothing.
                    Case 30

                    Case 31 '// 仲介先指定
                        ' Uses the same mblnSiireFree flag and mstrWhereInSiire list as entry 7,
                        ' but on A.CYOUAI. When both entries are flagged in free mode, both
                        ' columns get the same IN list.
                        If mblnSiireFree Then
                            '// In条件
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI " & mstrWhereInSiire
                        Else
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 999999 Then
                                    '// 何もしない
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI BETWEEN " _
                                                                  & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End If

                    Case 32  '// カラー
                        ' Color name is text taken from gstrCOLORNMFrom/To. Equal trimmed values
                        ' give an equality test with quotes doubled.
                        If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
                        Else
                            ' The "all" case is blank to ten z's. For example, From "" and To
                            ' "RED" gives "A.COLOR  BETWEEN ' ' AND 'RED'", because PadRight(1)
                            ' turns the blank bound into one space.
                            If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") _
                                                              & "' AND '" & gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 33  '// サイズ
                        ' Size name on A.SSIZE follows the color-name rules, with ten z's as the
                        ' "all" upper bound.
                        If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
                        Else
                            If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") _
                                                              & "' AND '" & gstrSIZENMTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 34  '// 手動訂正担当者コード
                        ' Filters the correction person stored in D.TANTO, which is separate from
                        ' A.TANTO used by entry 11. The table is added before the range test.
                        If Not blnTable(3) Then
                            subSYOHN_Add()
                        End If
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.TANTO , 0 ) = " & CStr(.lngFrom)
                        Else
                            If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.TANTO , 0 )" _
                                        & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    Case 35  '// 処分年月日
                        If Not blnTable(3) Then
                            subSYOHN_Add()
                        End If
                        ' NVL makes a missing disposal date read as 0. A range starting at 0, such
                        ' as 0 to 20001231, therefore also keeps rows with no date.
                        If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                            mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.SSDATE , 0 ) = " & CStr(.lngFrom)
                        Else
                            If .lngFrom = 0 And .lngTo >= 99999999 Then
                                '// 何もしない
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                        & "  AND  NVL(D.SSDATE , 0 )" _
                                        & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If

                    Case 36  '//店舗の設定
                        ' Entries 36 and 37 filter on alias I. The TENPO addition (blnTable(7))
                        ' runs only when the range is narrower than 0 to 999.
                        If .lngFrom = 0 And .lngTo >= 999 Then
                            '// 何もしない
                        Else
                            If Not blnTable(7) Then '//TENPO
                                subTENPO_ADD()
                            End If
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  NVL(I.GRUP, 0 ) = " & CStr(.lngFrom)
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  NVL(I.GRUP, 0 )" _
                                            & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If
                    Case 37  '//業態の設定
                        ' Business type on I.GYOUTAICD follows the same full-range rule (0 to 999)
                        ' and the same addition order as entry 36.
                        If .lngFrom = 0 And .lngTo >= 999 Then
                            '// 何もしない
                        Else
                            If Not blnTable(7) Then '//TENPO
                                subTENPO_ADD()
                            End If
                            If .lngFrom = .lngTo Then   '// 1:1比較（From = To の場合）
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  NVL(I.GYOUTAICD, 0 ) = " & CStr(.lngFrom)
                            Else
                                mstrSQL_Where = mstrSQL_Where _
                                            & "  AND  NVL(I.GYOUTAICD, 0 )" _
                                            & " BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        End If
                End Select
            End With
' Every GoTo NextLoop jumps here and moves on to the next entry without appending anything.
NextLoop:
        Next
        ' This runs after the loop whatever gPara基本 holds. When gblnBumonZkubnNot2 is True, rows
        ' whose B.ZKUBN is 2 are dropped, and a NULL ZKUBN reads as 0 and is kept. The BUMON
        ' addition runs first if it has not been done yet.
        If gblnBumonZkubnNot2 Then
            If Not blnTable(1) Then
                subBUMON_Add()
            End If
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If
    End Sub
#End Region

End Class
