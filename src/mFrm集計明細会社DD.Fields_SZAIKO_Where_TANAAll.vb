Imports clsCommDB

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the MKUBN filter in subMake_SQL_TANAAll: 0 keeps MKUBN 0 and 1, and any other value
    ''' keeps MKUBN 0 and 2.
    ''' </summary>
    Public gintBaraType As Integer
    ''' <summary>
    ''' When True, subMake_SQL_TANAAll calls sub部門条件追加_棚卸, and gblnTanaJanFlag is then ignored.
    ''' </summary>
    Public gblnTanaFlag As Boolean
    ''' <summary>
    ''' Checked only when gblnTanaFlag is False; when True, Sub商品条件追加_棚卸 runs instead.
    ''' </summary>
    Public gblnTanaJanFlag As Boolean

    ''' <summary>
    ''' Inclusive lower bound of A.KAISYA, used only when gblnKaisya_FT is True; otherwise the
    ''' single company gintIni会社 is used.
    ''' </summary>
    Public gintKaisya_S As Integer
    ''' <summary>
    ''' Inclusive upper bound of A.KAISYA for the gblnKaisya_FT range, paired with gintKaisya_S.
    ''' </summary>
    Public gintKaisya_E As Integer

    '------------------------------
    Public mblnTenpoFree As Boolean
    ''' <summary>
    ''' Appended right after "A.TENPO " with nothing in between, so it must carry its own operator
    ''' and list; it is used only when mblnTenpoFree is True.
    ''' </summary>
    Public mstrWhereInTenpo As String
    ''' <summary>
    ''' When True, the department condition comes from mstrWhereInBumon and the From/To range is
    ''' ignored.
    ''' </summary>
    Public mblnBumonFree As Boolean
    ''' <summary>
    ''' Raw text placed after "A.BUMON ", so it must start with the operator (for example an IN
    ''' list).
    ''' </summary>
    Public mstrWhereInBumon As String
    ''' <summary>
    ''' When True, the supplier condition uses mstrWhereInSiire on D.SIIRE without NVL, so rows
    ''' whose D.SIIRE is NULL cannot match.
    ''' </summary>
    Public mblnSiireFree As Boolean
    ''' <summary>
    ''' Raw text placed after "D.SIIRE "; the D alias is added first when blnTable(3) is False.
    ''' </summary>
    Public mstrWhereInSiire As String
    ''' <summary>
    ''' When True, the maker condition uses mstrWhereInMaker and the numeric range is skipped.
    ''' </summary>
    Public mblnMakerFree As Boolean
    ''' <summary>
    ''' Raw text placed after "D.MAKER ", with no NVL around the column.
    ''' </summary>
    Public mstrWhereInMaker As String
    ''' <summary>
    ''' When True, the season condition comes from mstrWhereInKisetu instead of the From/To range.
    ''' </summary>
    Public mblnKisetuFree As Boolean
    ''' <summary>
    ''' Raw text placed after "A.KISETU ", so it must supply its own operator.
    ''' </summary>
    Public mstrWhereInKisetu As String

    '------------------------------

    Public gblnBumonZkubnNot2 As Boolean


    '----------------------------------------------- 
    Public gintIni会社 As Integer
    '-----------------------------------------------
    '[SQL作成関連変数]
    '-----------------------------------------------

    Private mstrSQL As String
    ''' <summary>
    ''' Starts as " SELECT " plus the gParaヒント(9) text; the select list itself is kept separately in
    ''' mstrSQL_Item.
    ''' </summary>
    Private mstrSQL_Head As String
    ''' <summary>
    ''' Cleared at the start of each build; filled by the helper routines run from
    ''' subMake_SQL_TANAAll.
    ''' </summary>
    Private mstrSQL_Item As String
    ''' <summary>
    ''' Always starts from TNATZ aliased A, so every A.* column in the conditions refers to the
    ''' inventory rows.
    ''' </summary>
    Private mstrSQL_From As String
    ''' <summary>
    ''' Extra FROM text for the 棚卸 condition routines; it is cleared before they run and placed
    ''' straight after mstrSQL_From.
    ''' </summary>
    Private mstrSQL_From5 As String
    ''' <summary>
    ''' Public, and appended to by subSZAIKO_Where, so every fragment added here begins with its own
    ''' leading space and AND.
    ''' </summary>
    Public mstrSQL_Where As String
    ''' <summary>
    ''' Extra WHERE text from the 棚卸 condition routines, concatenated after mstrSQL_Where with no
    ''' separator.
    ''' </summary>
    Public mstrSQL_Where5 As String
    ''' <summary>
    ''' Reset to empty per build and placed last, after both WHERE parts.
    ''' </summary>
    Private mstrSQL_Group As String

    '2008/04/15
    Private Sub subSZAIKO_Where()
        '----------------------------------------------
        Dim int基本 As Integer

        ' Each index of gPara基本 stands for one filter kind; the Select below maps each index to
        ' its column, and unlisted or empty cases add nothing.
        For int基本 = 1 To C_基本

            With gPara基本(int基本)

                ' Only entries flagged for WHERE use add a condition; the else branch does
                ' nothing.
                If .blnWhereFlag = True Then
                    ' Numeric cases share a pattern: equal bounds give "=", the bounds 0 to the
                    ' top value of that field's width mean no filter, and anything else gives
                    ' BETWEEN.
                    Select Case int基本
                        ' Indexes 1 and 2 have no condition in this routine.
                        Case 1
                        Case 2
                        '-------------------------------------------------------
                        Case 3         '店    別
                            If mblnTenpoFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & mstrWhereInTenpo
                            Else
                                ' Equality is tested before the full-range check, so From=To=0
                                ' still yields "A.TENPO = 0".
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                                Else
                                    ' Example: 0 to 99999 adds nothing, while 10 to 20 adds
                                    ' "A.TENPO BETWEEN 10 AND 20".
                                    If .lngFrom = 0 And .lngTo >= 99999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If

                        Case 4         '商品グループ
                            ' Here the full-range test comes first, so a full range adds no join
                            ' and no condition.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                ' C.GRUP needs both the B and C aliases, so both add routines run
                                ' unless their blnTable flags are already True.
                                If blnTable(1) = False Then
                                    Call subBUMON_Add()
                                End If
                                If blnTable(2) = False Then
                                    Call subBUNRI_Add()
                                End If

                                If .lngFrom = .lngTo Then
                                    ' NVL turns a NULL group into 0, so a range starting at 0 also
                                    ' keeps rows with no group.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 5        '商品部門群
                            ' The upper bound for a full range is 9999 here, and only the B alias
                            ' is needed.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If blnTable(1) = False Then
                                    Call subBUMON_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    ' Rows with NULL B.GRUP count as group 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        Case 6         '部    門
                            ' A free-form list replaces the range entirely, with no full-range
                            ' check.
                            If mblnBumonFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & .lngFrom
                                Else
                                    ' Example: 0 to 9999 adds nothing, and 100 to 199 adds
                                    ' "A.BUMON BETWEEN 100 AND 199".
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If

                        Case 7         '仕入先
                            If mblnSiireFree = True Then
                                ' The D alias is added in both branches, but in the range branch
                                ' only when a real range is given.
                                If blnTable(3) = False Then
                                    Call subSYOHN_Add()
                                End If
                                mstrSQL_Where = mstrSQL_Where & "  AND  D.SIIRE " & mstrWhereInSiire
                            Else
                                ' Supplier codes use six digits, so 0 to 999999 is treated as no
                                ' filter.
                                If .lngFrom = 0 And .lngTo >= 999999 Then
                                Else

                                    If blnTable(3) = False Then
                                        Call subSYOHN_Add()
                                    End If

                                    If .lngFrom = .lngTo Then
                                        ' With NVL, a supplier range starting at 0 keeps products
                                        ' with no supplier.
                                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SIIRE, 0 ) = " & .lngFrom
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SIIRE, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If

                        Case 8        '商品メーカーコード
                            If mblnMakerFree = True Then
                                If blnTable(3) = False Then
                                    Call subSYOHN_Add()
                                End If
                                mstrSQL_Where = mstrSQL_Where & "  AND  D.MAKER " & mstrWhereInMaker
                            Else
                                ' Maker codes use nine digits, so 0 to 999999999 means no filter
                                ' and no D join.
                                If .lngFrom = 0 And .lngTo >= 999999999 Then
                                Else

                                    If blnTable(3) = False Then
                                        Call subSYOHN_Add()
                                    End If

                                    If .lngFrom = .lngTo Then
                                        ' NULL makers compare as 0 through NVL.
                                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.MAKER, 0 ) = " & .lngFrom
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.MAKER, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If

                        Case 9        '商品クラスコード
                            ' A full class range, 0 to 9999, skips both the join and the
                            ' condition.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If blnTable(3) = False Then
                                    Call subSYOHN_Add()
                                End If

                                If .lngFrom = .lngTo Then
                                    ' NULL D.CLASS counts as 0, so From=To=0 keeps unclassified
                                    ' products.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 10       'ＪＡＮコード
                            ' JAN is compared on A directly, so no table is added for this case.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & .lngFrom
                            Else
                                ' Thirteen nines is the full-range top for JAN; equal bounds were
                                ' handled first.
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        ' Indexes 11 to 14 add no condition in this routine.
                        Case 11       'ＰＬＵコード
                        Case 12       'ＭＤコード群
                        Case 13       'ＡＢＣランク
                        Case 14       '特売品区分

                        Case 15       '計画区分
                            ' 0 to 9999 is treated as unrestricted for D.REPOT.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If blnTable(3) = False Then
                                    Call subSYOHN_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    ' NULL plan values compare as 0 through NVL.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 16       '棚ロット
                            ' Eight-digit shelf numbers, so 0 to 99999999 means no filter.
                            If .lngFrom = 0 And .lngTo >= 99999999 Then
                            Else
                                If blnTable(3) = False Then
                                    Call subSYOHN_Add()
                                End If
                                If .lngFrom = .lngTo Then
                                    ' NULL D.TANABAN is treated as shelf 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        ' Indexes 17 and 18 produce no condition.
                        Case 17      ' 無し
                        Case 18      ' 無し
                        Case 19      ' 委託品区分
                            ' 0 to 9999 on the consignment flag means no filter and no D join.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If blnTable(3) = False Then
                                    Call subSYOHN_Add()
                                End If

                                If .lngFrom = .lngTo Then
                                    ' NULL D.ITAK counts as 0, so From=To=0 also keeps rows with
                                    ' no value.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.ITAK, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.ITAK, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        ' Indexes 20 to 25 produce no condition here.
                        Case 20      'BCD
                        Case 21       'ＪＣＯ
                        Case 22       'デモ品区分
                        Case 23       'ＰＯＰ区分
                        Case 24       '特定主要先
                        Case 25       '仕入先商品区分

                        Case 26       '品番
                            ' Uses the global gstrHINBANFrom/To strings rather than lngFrom/lngTo;
                            ' trimmed values are compared, and single quotes are doubled before
                            ' quoting.
                            If gstrHINBANFrom.Trim = gstrHINBANTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & gstrHINBANFrom.Trim.Replace("'", "''") & "'"
                            Else
                                ' An empty lower bound with fifteen z characters as the upper
                                ' bound is the full range and adds nothing.
                                If gstrHINBANFrom.Trim = "" And gstrHINBANTo.Trim = "zzzzzzzzzzzzzzz" Then
                                Else
                                    ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                    ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                    mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  BETWEEN '" & gstrHINBANFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrHINBANTo.Trim.Replace("'", "''") & "'"
                                End If
                            End If

                        Case 27       'コロー№
                            ' The equal test comes before the full-range test, as in the TENPO
                            ' case.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & .lngFrom
                            Else
                                ' 0 to 9999 adds nothing, and any other unequal pair adds BETWEEN
                                ' on A.COLONO.
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 28       'サイズ№
                            ' Size numbers follow the same equal, full-range, BETWEEN order on
                            ' A.SIZENO.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & .lngFrom
                            Else
                                ' 0 to 9999 is treated as the whole size range.
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 29       '季節
                            ' The free list on A.KISETU bypasses the numeric range.
                            If mblnKisetuFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
                                Else
                                    ' Example: 0 to 9999 adds nothing, and 1 to 4 adds "A.KISETU
                                    ' BETWEEN 1 AND 4".
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End If
                        Case 30       '品括区分
                            ' This field uses two digits, so 0 to 99 means no filter.
                            If .lngFrom = 0 And .lngTo >= 99 Then
                            Else
                                If blnTable(3) = False Then
                                    Call subSYOHN_Add()
                                End If

                                If .lngFrom = .lngTo Then
                                    ' NULL D.HINKUBN2 compares as 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        ' Index 31 produces no condition.
                        Case 31      ' 無し

                        Case 32      'ｶﾗｰ
                            ' Works like the HINBAN case, using the global color-name strings on
                            ' A.COLOR.
                            If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
                            Else
                                ' Ten z characters mark the top of the color range here, not
                                ' fifteen as for HINBAN.
                                If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    ' PadRight(1) is used on the lower bound only, as in the
                                    ' HINBAN case.
                                    mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
                                End If
                            End If

                        Case 33      'ｻｲｽﾞ
                            ' Works like the color case, using the global size-name strings on
                            ' A.SSIZE.
                            If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
                            Else
                                ' Empty to ten z characters is treated as all sizes.
                                If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                                Else
                                    ' The lower bound is padded to one space if blank, and the
                                    ' upper bound is quoted as trimmed.
                                    mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrSIZENMTo.Trim.Replace("'", "''") & "'"
                                End If
                            End If

                        Case 34     ' 担当者
                            ' Unlike most D cases, the D alias is added before the range is
                            ' checked, so a full range still triggers subSYOHN_Add.
                            If blnTable(3) = False Then
                                Call subSYOHN_Add()
                            End If

                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) = " & .lngFrom
                            Else
                                ' Thirteen nines is the full-range top for D.TANTO.
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 35     ' 商品開始年月日
                            ' The D alias is added even when the date range turns out to be full.
                            If blnTable(3) = False Then
                                Call subSYOHN_Add()
                            End If

                            ' SSDATE is compared as a number, and NULL dates count as 0.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & .lngFrom
                            Else
                                ' 0 to 99999999 covers every eight-digit date value and adds no
                                ' condition.
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 36     ' 店舗グループ
                            ' Store group and business-type cases use alias I, added through
                            ' subTENPO_ADD when blnTable(7) is False.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If blnTable(7) = False Then
                                    Call subTENPO_ADD()
                                End If

                                If .lngFrom = .lngTo Then
                                    ' NULL I.GRUP counts as group 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        Case 37     ' 業態コード
                            ' 0 to 999 means no filter on I.GYOUTAICD.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If blnTable(7) = False Then
                                    Call subTENPO_ADD()
                                End If

                                If .lngFrom = .lngTo Then
                                    ' NVL keeps rows with a NULL business type when the range
                                    ' includes 0.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If

                        ' Indexes above 37, up to C_基本, add nothing.
                        Case Else
                    End Select
                Else
                    ' 条件無し処理
                End If

            End With
        Next

        ' Applied after the loop whatever the entry flags are, and it makes sure alias B is
        ' present.
        If gblnBumonZkubnNot2 = True Then
            If blnTable(1) = False Then
                Call subBUMON_Add()
            End If

            ' With NVL, departments whose ZKUBN is NULL count as 0 and are kept; only ZKUBN 2 is
            ' excluded.
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If

    End Sub

    ''' <summary>
    ''' int取得 selects the inventory kind: 31 adds KUBN 1, 63 adds KUBN 5, and any other value leaves
    ''' KUBN unfiltered. Every fragment is rebuilt from scratch, so calling this again does not
    ''' accumulate clauses from an earlier run.
    ''' </summary>
    Private Sub subMake_SQL_TANAAll(ByVal int取得 As Integer)

        ' mstrSQL stays empty until the final concatenation at the end of this routine.
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' The text from gParaヒント(9) is placed right after SELECT and before any select item.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(9).strHinto

        mstrSQL_Item = ""
        '--------------------------------------------------------------------------------
        mstrSQL_From = " FROM  TNATZ A "


        ' The base condition keeps only rows with DELDATE 0 and TNAERR 0; all later fragments
        ' append to it with AND.
        mstrSQL_Where = " WHERE  A.DELDATE = 0 AND A.TNAERR = 0 "
        ' False restricts to the single company gintIni会社, and True uses the gintKaisya_S to
        ' gintKaisya_E range.
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        '棚区分で棚卸の種類の条件分けをしていたけど
        'TNATZ棚卸対応
        Select Case int取得
            ' KUBN is chosen from int取得 here, not from a shelf kind.
            Case 31
                '原価管理棚卸
                mstrSQL_Where = mstrSQL_Where & "  AND  A.KUBN = 1 "
            ' Only 31 and 63 are mapped; other values fall through with no KUBN condition.
            Case 63
                'EDI棚卸
                mstrSQL_Where = mstrSQL_Where & "  AND  A.KUBN = 5 "

        End Select


        ' Cleared here so that the helper routines below can fill it.
        mstrSQL_Group = ""
        '----------------------------------------
        Call subTable_Chk_Clear()

        ' Example: gintBaraType 0 adds "A.MKUBN IN ( 0 , 1 )", and 1 or any other value adds "( 0
        ' , 2 )".
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If


        ' Both extra fragments are cleared before the condition routines, which may fill them.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        ' Only one of the two condition routines runs, with the department variant preferred.
        If gblnTanaFlag = True Then
            Call sub部門条件追加_棚卸()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加_棚卸()
        End If

        ' The helpers run after the base WHERE and the table-check reset, so their additions
        ' follow those conditions.
        Call subTANAAll_基本()
        Call subTANAAll_Item(int取得)

        Call subTANAAll_Where()

        ' The pieces are joined with no separators, so each one must bring its own leading space
        ' and keyword; Where5 follows Where directly and GROUP text comes last.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

End Class
