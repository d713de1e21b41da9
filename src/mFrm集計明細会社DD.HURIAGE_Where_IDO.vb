' Builds the Oracle SQL text for a summary over the IDOTZ table from module-level string pieces
' that the methods share. subMake_SQL_IDO resets the pieces and the join-tracking flags, then adds
' the fixed filters. It then calls subIDO_基本, subIDO_Item and subIDO_Where in that order and joins
' the pieces into mstrSQL. subIDO_Item picks the KUBN record type and has subItemI_通常 add one SUM
' column per requested detail. subHURIAGE_Where adds AND conditions for each enabled basic
' parameter. When a condition reads a joined alias (B, C, D or I), it first calls a join helper
' guarded by a blnTable flag.
Imports Oracle.DataAccess.Client

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form


    Private Sub subHURIAGE_Where()
        ' Index into gPara基本, which is read at 1 to C_基本.
        Dim int基本 As Integer '20040114汎用クローズ参加

        For int基本 = 1 To C_基本 '20040114汎用クローズ参加
            With gPara基本(int基本)
                ' Only parameters whose blnWhereFlag is set add a condition. All others leave
                ' mstrSQL_Where unchanged.
                If .blnWhereFlag Then
                    ' The parameter number picks the column. Cases 1, 2, 17, 18, 20 to 25, 30 and
                    ' 31 have no body and add nothing even when flagged.
                    Select Case int基本

                        Case 1   '年度
                        Case 2   '期首月
                        Case 3   '店番
                            ' A free-entry store list takes precedence over the From/To range.
                            ' mstrWhereInTenpo is appended straight after the column name, so it
                            ' must carry its own operator and values.
                            If mblnTenpoFree Then                               '20100928
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo   '97.10.02 V5対応
                            ' Traced example: From 5 and To 5 give " AND A.TENPO = 5". From 10 and
                            ' To 20 give "BETWEEN 10 AND 20".
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom     '97.10.02 V5対応
                            Else
                                ' From 0 with To at or above 99999 is treated as the whole range,
                                ' and no condition is written.
                                If .lngFrom = 0 And .lngTo >= 99999 Then '20130214
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo   '97.10.02 V5対応
                                End If
                            End If
                        Case 4   '売上部門分類
                            ' Same full-range skip as the store case. When it applies, neither
                            ' join helper is called.
                            If .lngFrom = 0 And .lngTo >= 99999 Then '20130214
                            Else
                                ' C.GRUP needs aliases B and C. subBUMON_Add runs before
                                ' subBUNRI_Add, and each runs only while its blnTable flag is
                                ' False.
                                If blnTable(1) = False Then subBUMON_Add() '20130214
                                If blnTable(2) = False Then subBUNRI_Add() '20130214
                                If .lngFrom = .lngTo Then
                                    ' NVL makes a missing or NULL group compare as 0. Filtering on
                                    ' group 0 therefore also keeps rows with no match in C.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & .lngFrom   '20130213 GTOKO → GRUP
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo   '20130213 GTOKO → GRUP
                                End If
                            End If
                        Case 5   '部門GRUP
                            If .lngFrom = 0 And .lngTo >= 9999 Then '20130214
                            Else
                                ' B.GRUP only needs the department join, so only blnTable(1) is
                                ' checked here.
                                If blnTable(1) = False Then subBUMON_Add() '20130214
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 6   '部門
                            ' As with stores, a free-entry department list replaces the range test
                            ' entirely.
                            If mblnBumonFree Then                   '20100928
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                            ' Empty branch: 0 to 9999 or wider means every department, so nothing
                            ' is added.
                            ElseIf .lngFrom = 0 And .lngTo >= 9999 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 7   '仕入先
                            If mblnSiireFree Then                   '20100928
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
                            ' The full-range upper bound differs per column: 999999 here,
                            ' 999999999 for makers and 9999999999999 for JAN, staff and customer.
                            ElseIf .lngFrom = 0 And .lngTo >= 999999 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 8   'メーカ
                            If mblnMakerFree Then                   '20100928
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
                            ' Full maker range gives no condition. Otherwise equal bounds give "="
                            ' and different bounds give BETWEEN.
                            ElseIf .lngFrom = 0 And .lngTo >= 999999999 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 9   '商品種類
                            If .lngFrom = 0 And .lngTo >= 9999 Then '20130214
                            Else
                                ' Cases 9, 14, 15, 16, 34 and 35 read alias D. subSYOHN_Add is
                                ' called when blnTable(3) is False.
                                If blnTable(3) = False Then subSYOHN_Add() '20130214
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 10  'JANｺｰﾄﾞ
                            ' The bound 9999999999999 has 13 digits, so lngFrom and lngTo must
                            ' hold values beyond the Integer range.
                            If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 11  '担当者
                            If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 12  '帳票顧客
                            ' Customer filter uses the same three-way choice: skip, equality or
                            ' BETWEEN.
                            If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 13  '顧客層別
                            ' Customer tier treats 0 to 999 as unrestricted.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 14  'シュッシュー
                            ' Only 0 to 99 counts as the whole range here. With From 0 and To 50,
                            ' the condition is "BETWEEN 0 AND 50".
                            If .lngFrom = 0 And .lngTo >= 99 Then '20130214
                            Else
                                If blnTable(3) = False Then subSYOHN_Add() '20130214
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 15  '取り扱い
                            If .lngFrom = 0 And .lngTo >= 9999 Then '20130214
                            Else
                                If blnTable(3) = False Then subSYOHN_Add() '20130214
                                If .lngFrom = .lngTo Then
                                    ' NVL(D.REPOT, 0) lets rows without a match in D fall into
                                    ' handling value 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 16  '棚番
                            ' Shelf numbers use an 8-digit full range: 0 to 99999999 adds nothing.
                            If .lngFrom = 0 And .lngTo >= 99999999 Then '20130214
                            Else
                                If blnTable(3) = False Then subSYOHN_Add() '20130214
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 17  '伝票番号
                        Case 18  '伝票行mNo. '2005/02/16

                        Case 19  'KBKOD項目
                            ' This column's full range is 0 to 9, and the condition compares
                            ' NVL(A.ITAK, 0).
                            If .lngFrom = 0 And .lngTo >= 9 Then
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.ITAK , 0) = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.ITAK , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 20  '未設定?
                        Case 21  '台帳B区分
                        Case 22  '明細MNO
                        Case 23  '商品Planno
                        Case 24  'ﾊﾞｰｺｰﾄﾞ
                        Case 25  '返品区分
                        Case 26  '品番   '2005/01/09

                            ' Equal trimmed bounds are checked first and give an exact match.
                            ' Single quotes are doubled so they stay inside the SQL literal.
                            If gstrHINBANFrom.Trim = gstrHINBANTo.Trim Then '20100920
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & gstrHINBANFrom.Trim.Replace("'", "''") & "'"
                            ElseIf gstrHINBANFrom.Trim = "" And gstrHINBANTo.Trim = "zzzzzzzzzzzzzzz" Then
                            Else
                                ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  BETWEEN '" & gstrHINBANFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrHINBANTo.Trim.Replace("'", "''") & "'"
                            End If

                        ' The equality test comes before the full-range test here. From 0 and To 0
                        ' therefore still add "A.COLONO = 0" instead of being skipped.
                        Case 27  'ｶﾗｰNO.2005/01/09
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & .lngFrom
                            ElseIf .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        ' Same ordering as colour number: equal bounds win over the full-range
                        ' skip.
                        Case 28  'ｻｲｽﾞＮＯ　2005/01/09
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & .lngFrom
                            ElseIf .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 29  '季節区分'2005/02/08
                            ' A free-entry season list comes first. Then equal bounds, then the 0
                            ' to 9999 skip, then BETWEEN.
                            If mblnKisetuFree Then                  '20100928
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
                            ElseIf .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If
                        Case 30  '実売区分'2005/02/08

                        Case 31  '調査進行区分'2005/02/08

                        Case 32  'ｶﾗｰ'2005/02/08
                            ' Colour names follow the product-number rules. Blank to ten z's is
                            ' the unrestricted range, and PadRight(1) makes a blank lower bound a
                            ' single space.
                            If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then '20100920
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
                            ElseIf gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                            Else
                                ' With From "" and To "RED", the clause becomes "A.COLOR BETWEEN '
                                ' ' AND 'RED'".
                                mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
                            End If

                        Case 33  'ｻｲｽﾞ'2005/02/08

                            ' Size names use the same equality, skip and BETWEEN logic as colour
                            ' names, with ten z's as the open upper bound.
                            If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then '20100920
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
                            ElseIf gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrSIZENMTo.Trim.Replace("'", "''") & "'"
                            End If

                        Case 34  '担当者コード(消費者)'2009/06/20
                            ' Here subSYOHN_Add is called before any range test. The D join can be
                            ' added even when the full-range branch writes no condition.
                            If blnTable(3) = False Then subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) = " & .lngFrom
                            ' The full-range check is only reached when the bounds differ, because
                            ' equality is tested first.
                            ElseIf .lngFrom = 0 And .lngTo >= 9999999999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 35  'ＳＳ発注NO.2013/12/02
                            ' Same order as case 34: join first, then equality, then the 0 to
                            ' 99999999 skip.
                            If blnTable(3) = False Then subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                ' NVL maps a missing SSDATE to 0 before the comparison.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & .lngFrom
                            ElseIf .lngFrom = 0 And .lngTo >= 99999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 36 '店番グループ 20130214 ADD
                            If .lngFrom = 0 And .lngTo >= 999 Then '20130214
                            Else
                                ' Cases 36 and 37 read alias I. subTENPO_ADD is called when
                                ' blnTable(7) is False.
                                If blnTable(7) = False Then subTENPO_ADD() '20130214
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 37 '20130403 業態コードブレークにてSEL_SQL無し <20130725 SEL_SQL復活>
                            ' From 0 with To at or above 999 adds nothing, and the store join is
                            ' not triggered.
                            If .lngFrom = 0 And .lngTo >= 999 Then '20130214
                            Else
                                If blnTable(7) = False Then subTENPO_ADD() '20130214
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                    End Select
                End If
            End With
        Next
        ' When this flag is set, rows whose department ZKUBN is 2 are dropped. NVL keeps rows with
        ' a NULL ZKUBN, since they compare as 0.
        If gblnBumonZkubnNot2 Then                'True = 部門全店在庫２で出力しない。 False = 出力する  20130726
            If blnTable(1) = False Then subBUMON_Add()
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds mstrSQL from scratch for the given aggregation type. Every piece is reset here, so
    ''' earlier calls leave no conditions behind.
    ''' </summary>
    Private Sub subMake_SQL_IDO(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' The optimizer hint text from gParaヒント(8) goes directly after SELECT, before any column.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(8).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  IDOTZ A "
        ' Starts the WHERE with the not-deleted test, so every later piece can begin with AND.
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "
        ' Without the company-range flag, one company from gintIni会社 is used. Otherwise
        ' gintKaisya_S to gintKaisya_E is used, inclusive.
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else

            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If
        mstrSQL_Group = ""
        ' Clears the join-tracking state before any helper can add a join. Otherwise a join from
        ' an earlier query would be skipped.
        Call subTable_Chk_Clear()        '2005/03/16
        ' gintBaraType 0 keeps MKUBN 0 and 1. Any other value keeps MKUBN 0 and 2.
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If
        ' The fifth FROM and WHERE pieces are emptied here, before the optional condition helpers
        ' run.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        ' Only one of the two extra condition sets is applied. The department flag wins when both
        ' flags are set.
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加()
        End If
        ' Order matters: the basic columns come before the SUM items, and the item step adds the
        ' KUBN filter before the other conditions.
        Call subIDO_基本()
        Call subIDO_Item(int取得)
        Call subIDO_Where()
        ' Final order is head, items, both FROM pieces, both WHERE pieces, then GROUP BY. Each SUM
        ' item starts with a comma, so a column must already follow SELECT.
        mstrSQL = mstrSQL_Head & mstrSQL_Item _
                & mstrSQL_From & mstrSQL_From5 _
                & mstrSQL_Where & mstrSQL_Where5 _
                & mstrSQL_Group
    End Sub

    ''' <summary>
    ''' Maps the aggregation type to one KUBN value: 17 to 1, 18 to 2, 19 to 11, 20 to 12, 21 to 3
    ''' and 22 to 4. Any other value adds neither a filter nor SUM columns.
    ''' </summary>
    Private Sub subIDO_Item(ByVal int取得 As Integer)
        Select Case int取得
            Case 17 '伝票単位
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 1 "
                Call subItemI_通常(int取得)
            Case 18 '移動単位'2005/02/08
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 2 "
                Call subItemI_通常(int取得)
            Case 19 '入庫単位
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 11 "
                Call subItemI_通常(int取得)
            Case 20 '出庫単位
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 12 "
                Call subItemI_通常(int取得)
            Case 21 '仮伝移動単位 20130626 ADD
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 3  "
                Call subItemI_通常(int取得)
            Case 22 '仮伝入出庫単位 20130616 ADD
                mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 4  "
                Call subItemI_通常(int取得)

        End Select
    End Sub

    ''' <summary>
    ''' Adds one SUM column for each requested detail item. The alias is mstr取得(int取得) followed by
    ''' mstr明細(int明細), so both arrays need entries at those indexes.
    ''' </summary>
    Private Sub subItemI_通常(ByVal int取得 As Integer)
        ' Alias for the current SUM column, built from the type prefix and the detail suffix.
        Dim strFLD As String
        Dim str取得 As String
        Dim int明細 As Integer

        ' The prefix is read once, since int取得 stays the same for the whole loop.
        str取得 = mstr取得(int取得)
        ' gPara明細 and mstr明細 are read at indexes 1 to C_明細.
        For int明細 = 1 To C_明細
            With gPara明細(int明細)
                ' Only details with blnGetFlag set produce a column. With none set, mstrSQL_Item
                ' is left as it was.
                If .blnGetFlag = True Then
                    strFLD = str取得 & mstr明細(int明細)
                    ' Details 4 to 10 have no body, and 11 to 13 are not listed, so these add no
                    ' column even when requested.
                    Select Case int明細
                        Case 1 '個数
                            ' NVL inside SUM counts NULL quantities as 0. SUM still gives NULL if
                            ' a group has no rows at all.
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.KOSU   ,0 )) AS " & strFLD
                        Case 2 '税抜原価金額
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKEI   ,0 )) AS " & strFLD
                        Case 3 '税込原価金額
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEI   ,0 )) AS " & strFLD
                        Case 4 '税抜売価金額
                        Case 5 '消費税額
                        Case 6 '税込売価金額
                        Case 7 '値引重複適用額
                        Case 8 'マークダウン額
                        Case 9 'PPT対象外額
                        Case 10 '値下売価額
                        Case 14 '税抜売上売価額
                            ' Detail 14 sums the tax-exclusive sales price column DKEIS, and
                            ' detail 15 sums the tax-inclusive UKEIS.
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKEIS   ,0 )) AS " & strFLD
                        Case 15 '税込売上売価額
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEIS   ,0 )) AS " & strFLD
                    End Select
                End If
            End With
        Next
    End Sub

End Class
