' Builds one SELECT statement over the HACYU table, applying filters and totals chosen on the
' form. subMake_SQL_HACYU_S resets the shared module-level fragments (mstrSQL_Head, mstrSQL_Item,
' mstrSQL_From, mstrSQL_Where, mstrSQL_Group and the two "5" pieces). It seeds the FROM and WHERE
' text, then calls subHACYU_基本, subHACYU_S_Item and subHACYU_Where, in that order, and joins the
' pieces in a fixed order. subHACYU_Where walks the flagged gPara基本 slots and appends one AND
' condition per restricted item. Before it writes conditions on columns of the aliases B, C, D or
' I, it calls the matching add routine when the blnTable flag for that alias is still False.
Option Strict Off
Option Explicit On

Partial Public Class mFrm集計明細会社DD
	Inherits System.Windows.Forms.Form
	
	'*** 高速化 121105 >>>
	''高速化修正
	''''I.GYOUTAICD ~ の条件分岐を削除!!
	''I.GYOUTAICDを使う平均在庫系の処理を削除!!
	'*** 高速化 121105 <<<
	
	
	''2018/11/28 def.clsPara の値設定
	
    ''============================================================================
    '' 履歴
    ''    2006.10.05  ﾌｫｰﾑの「ＳＴテーブル」欄に'TH'表示の場合の抽出ﾃｰﾌﾞﾙを変更
    ''============================================================================
    ''報告日 2006.11.29 Form上、以下の変更を行う
    ''ラベル． lbl倉移済№ --> 摘要№
    ''ラベル． lbl指定済№ --> 摘要№
    ''============================================================================
    '' 履歴
    ''   2006/11/28 得意先グループ追加
    ''============================================================================

    ''============================================================================
    '' 履歴
    ''     2006.06.05
    ''        1. 発注入荷データの数量処理
    ''  ,SUM(NVL(A.KOSU   ,0 ) - NVL(A.SIKOSU   ,0 )) AS KOSU       --数量
    ''  ,SUM(NVL(A.DKIN   ,0 ) * NVL(A.KOSU   ,0 )) - SUM(NVL(A.DKIN   ,0 ) * NVL(A.SIKOSU   ,0 )) AS DKIN   --売上金額
    ''  ,SUM(NVL(A.UKIN   ,0 ) * NVL(A.KOSU   ,0 )) - SUM(NVL(A.UKIN   ,0 ) * NVL(A.SIKOSU   ,0 )) AS UKIN   --仕入金額
    ''============================================================================

	''=========================================================
	''mstrSQL   SQL文字列格納
	'' mstrSQL_Head   SQL文字列Head格納
	''0  SELECT
	''
	'' mstrSQL_Item   SQL文字列　Item格納　　基本項目と明細項目
	''0  SELECT                                                                             1           2
	''0  SELECT A.NDATE AS データ区分  ,A.MAKER AS 仕入先 | A.BUMON AS 部門,A.HINBAN AS 品番,A.COLORNM AS 色名 | A.KOSU AS 数量 | A.DKIN AS 売上金額
	'' mstrSQL_From  SQL文字列　From格納
	''1   FROM DTRAN
	'' mstrSQL_From5 SQL文字列　From   フラット単票用 格納
	''     mstrSQL_Where  SQL文字列　where格納
	''2   WHERE A.SYMD >= '20010310'
	'' mstrSQL_Where5  SQL文字列　where    フラット単票用 格納
	''3     GROUP BY rollup( A.NDATE , A.MAKER , A.BUMON , A.HINBAN , A.COLORNM ) 
	'' mstrSQL_Group  SQL文字列　GROUPBY格納
	''
	'' 呼び出し順　mstrSQL_Head + mstrSQL_Item + mstrSQL_From + mstrSQL_From5 + mstrSQL_Where + mstrSQL_Where5 + mstrSQL_Group
	''
	''=========================================================
	''=========================================================
	
    ''============================================================================
    '' 履歴
    ''    2006/08/21 不具合対応　　
    ''    　　（発注入荷日の条件が、納期の条件で作成されている.)
    ''============================================================================
    Private Sub subHACYU_Where()
        ' j is the slot number in gPara基本 and also selects the Select Case branch, so each slot is
        ' tied to one fixed column filter.
        Dim j As Integer


        j = 1
        ' Do ... Loop Until tests at the bottom, so slot 1 is always read and every slot up to and
        ' including C_基本 is visited; gPara基本 must cover indexes 1 through C_基本.
        Do

            ''条件設定項目なし 
            If gPara基本(j).blnWhereFlag = False Then
                ' An unflagged slot jumps straight to the increment, so its From/To values are
                ' never read.
                GoTo NextWhere
            End If

            ' Every branch appends text starting with AND, which is valid only because
            ' subMake_SQL_HACYU_S has already put the WHERE clause into mstrSQL_Where. Numeric
            ' bounds are concatenated as bare numbers. String bounds are wrapped in single quotes,
            ' with embedded quotes doubled. A slot number with no matching Case adds nothing.
            Select Case j
                '' 1 - データ区分
                Case 1
                    ' gintH_Type 0 filters on A.NDATE and any other value filters on A.NDATE1,
                    ' with the same three outcomes. Example: From 150, To 150 gives "  AND
                    ' A.NDATE = 150"; From 100, To 200 gives "BETWEEN 100 AND 200"; From 0 with To
                    ' at or above eight nines adds nothing.
                    If gintH_Type = 0 Then      '納期ベース
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.NDATE = " & gPara基本(j).lngFrom
                        Else
                            ' The empty Then branch is the unrestricted case and adds no
                            ' condition. Because the equality test runs first, From 0, To 0 still
                            ' yields "= 0".
                            If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.NDATE BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                            End If
                        End If
                    Else '' 入荷日ベース
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.NDATE1 = " & gPara基本(j).lngFrom
                        Else
                            If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.NDATE1 BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                            End If
                        End If

                    End If


                ' Items 2, 12, 13, 17, 18, 20, 30 and 31 have no statements, so a flagged slot
                ' with one of these numbers adds no condition.
                Case 2
                    '' 13 - 庫主ｺｰﾄﾞ
                    '' 14 - 庫主伝票№
                    '' 15 - ＲＥＰＯＴ№
                    '' 16 - 棚番No.
                    '' 17 - 倉移伝票№

                    ' 3 - 店
                Case 3

                    ''フリーワードを展開する
                    If mblnTenpoFree = True Then
                        ' In free-word mode the From/To values are ignored. mstrWhereInTenpo is
                        ' appended directly after the column name, so it must carry its own
                        ' operator and value list.
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
                    Else

                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & gPara基本(j).lngFrom
                        Else
                            ' The unrestricted upper bound for A.TENPO is five nines, shorter than
                            ' the eight used for the date items.
                            If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                            End If
                        End If
                    End If

                    ' 4 - 分類グループ




                Case 4
                    ' Here the full-range test comes before the equality test and jumps to
                    ' NextWhere, so neither add routine is called for an unrestricted range. From
                    ' 0, To 0 is below 9999 and still reaches the "= 0" branch.
                    If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999 Then
                        GoTo NextWhere
                    End If

                    ''部門テーブル追加がまだの場合 
                    If blnTable(1) = False Then
                        ' For this item subBUMON_Add runs when blnTable(1) is False, and then
                        ' subBUNRI_Add when blnTable(2) is False, both before the C.GRUP condition
                        ' is written.
                        subBUMON_Add()
                    End If

                    ''分類テーブル追加がまだの場合 
                    If blnTable(2) = False Then
                        subBUNRI_Add()
                    End If

                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        ' NVL makes a NULL C.GRUP compare as 0, so a range that starts at 0 also
                        ' matches such rows.
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & gPara基本(j).lngFrom
                    Else

                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo

                    End If

                    ' 5 - 部門グループ
                Case 5
                    If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999 Then
                        GoTo NextWhere
                    End If

                    ''部門テーブル追加がまだの場合 
                    If blnTable(1) = False Then
                        ' Only the B alias is needed for this item, so only subBUMON_Add is
                        ' called.
                        subBUMON_Add()
                    End If

                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & gPara基本(j).lngFrom
                    Else

                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo

                    End If

                    '6 - 部門
                Case 6
                    ' As with store, free-word mode appends mstrWhereInBumon unchanged and skips
                    ' the numeric range.
                    If mblnBumonFree = True Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                    Else
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & gPara基本(j).lngFrom
                        Else
                            If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                            End If
                        End If
                    End If

                    '7 - 仕入先
                Case 7
                    If mblnSiireFree = True Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
                    Else
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & gPara基本(j).lngFrom
                        Else
                            ' The unrestricted upper bound for A.SIIRE is six nines; for A.MAKER
                            ' below it is nine nines.
                            If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                            End If
                        End If
                    End If

                    '8 - メーカー
                Case 8
                    If mblnMakerFree = True Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
                    Else
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & gPara基本(j).lngFrom
                        Else
                            If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 999999999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                            End If
                        End If
                    End If

                    ' 9 - 商品性格
                Case 9
                    ' Unlike items 14 to 16, this item calls subSYOHN_Add before any full-range
                    ' test, so the routine runs even when no D.CLASS condition ends up being
                    ' added.
                    If blnTable(3) = False Then
                        subSYOHN_Add()
                    End If
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & gPara基本(j).lngFrom
                    Else

                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99999999 Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                    '10 - JANｺｰﾄﾞ
                Case 10
                    ' The JAN bounds are compared as bare numbers, not quoted strings. The
                    ' unrestricted upper bound is thirteen nines.
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & gPara基本(j).lngFrom
                    Else
                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999999999999 Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                    '11 - 担当者ｺｰﾄﾞ
                Case 11
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        ' This filters A.TANTO on the main table; item 34 filters D.TANTO through
                        ' the D alias instead.
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & gPara基本(j).lngFrom
                    Else
                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999999999999 Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                    ' 20 -  店種
                Case 20

                Case 12
                    ' 25 -  摘要No.   2013/11/19

                Case 13
                    ' 28 -  オペレータ
                Case 14
                    '29 - 集計区分(集計単位)
                    If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99 Then    ''一要素目なら関係無し
                        ' Leaving early for From 0 with To at or above 99 keeps subSYOHN_Add from
                        ' being called when the range is unrestricted.
                        GoTo NextWhere
                    End If

                    If blnTable(3) = False Then
                        subSYOHN_Add()
                    End If
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0) = " & gPara基本(j).lngFrom
                    Else
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo

                    End If
                Case 15
                    ' Items 15 and 16 get the same effect as the GoTo in item 14 by using an empty
                    ' Then branch: the add routine and the condition run only for a limited range.
                    If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999 Then
                    Else
                        If blnTable(3) = False Then
                            subSYOHN_Add()
                        End If
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) = " & gPara基本(j).lngFrom
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If


                Case 16
                    If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99999999 Then
                    Else
                        If blnTable(3) = False Then
                            subSYOHN_Add()
                        End If
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & gPara基本(j).lngFrom
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                    '22 - ＶＩ区分
                Case 17

                Case 18

                Case 19
                    ' A.ITAK uses a single-digit range. From 0, To 9 adds nothing; From 2, To 5
                    ' gives "BETWEEN 2 AND 5".
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK = " & gPara基本(j).lngFrom
                    Else
                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9 Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                Case 26
                    ' Item 26 ignores its gPara基本 numbers and uses gstrHINBANFrom/To, compared
                    ' untrimmed, unlike items 32 and 33. Replace doubles each quote, so AB'C
                    ' becomes 'AB''C'.
                    If gstrHINBANFrom = gstrHINBANTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & Replace(gstrHINBANFrom, "'", "''") & "'"
                    Else
                        ' The unrestricted pair is exactly one space and fifteen "z" characters.
                        ' Any other differing pair, including an empty From, produces a BETWEEN.
                        If gstrHINBANFrom = " " And gstrHINBANTo = "zzzzzzzzzzzzzzz" Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  BETWEEN '" & Replace(gstrHINBANFrom, "'", "''") & "' AND '" & Replace(gstrHINBANTo, "'", "''") & "'"
                        End If
                    End If

                    '37 - 発注№
                    '38 - 発注行№

                Case 27
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & gPara基本(j).lngFrom
                    Else

                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999 Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                Case 28
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & gPara基本(j).lngFrom
                    Else
                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999 Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                    '45 - 季節
                Case 29
                    ' Free-word mode for A.KISETU works like store and department:
                    ' mstrWhereInKisetu is appended as is.
                    If mblnKisetuFree = True Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                    Else
                        If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & gPara基本(j).lngFrom
                        Else
                            If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999 Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                            End If
                        End If
                    End If

                ' '2006/08/17
                ' 46 - 得意先
                Case 30

                    ' 47 - 物管コード
                Case 31

                    ' '2006/08/17
                    ' 54 - 計量単位
                Case 32

                    ' Both bounds are trimmed before the equality test and before use, so " RED"
                    ' and "RED " count as equal. The unrestricted pair is an empty trimmed From
                    ' with ten "z" characters as To.
                    If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & Replace(gstrCOLORNMFrom.Trim, "'", "''") & "'"
                    Else
                        If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                        Else
                            ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                            ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                            mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  BETWEEN '" & Replace(gstrCOLORNMFrom.Trim.PadRight(1), "'", "''") & "' AND '" & Replace(gstrCOLORNMTo.Trim, "'", "''") & "'"
                        End If
                    End If

                Case 33
                    ' A.SSIZE follows the color pattern exactly, including the one-space lower
                    ' bound when From is blank.
                    If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & Replace(gstrSIZENMFrom.Trim, "'", "''") & "'"
                    Else
                        If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & Replace(gstrSIZENMFrom.Trim.PadRight(1), "'", "''") & "' AND '" & Replace(gstrSIZENMTo.Trim, "'", "''") & "'"
                        End If
                    End If


                Case 34
                    ''2006/10/26
                    If blnTable(3) = False Then
                        subSYOHN_Add()
                    End If
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        ' With From equal to To this adds the condition without any full-range
                        ' test. Because of NVL, a D row with NULL TANTO matches only when the
                        ' value asked for is 0.
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) = " & gPara基本(j).lngFrom
                    Else
                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 9999999999999 Then   ''一要素目なら関係無し
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If


                Case 35
                    ''2006/10/16 移動伝票№範囲指定
                    ''2007/09/21

                    If blnTable(3) = False Then
                        subSYOHN_Add()
                    End If
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        ' D.SSDATE is filtered through the D alias, so subSYOHN_Add is required
                        ' first. The unrestricted upper bound is eight nines, as for the date
                        ' items.
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & gPara基本(j).lngFrom
                    Else
                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99999999 Then   ''一要素目なら関係無し
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

                ''2017/11/04 Case 36, 37追加
                Case 36
                    If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 999 Then    ''一要素目なら関係無し
                        GoTo NextWhere
                    End If
                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & gPara基本(j).lngFrom
                    Else
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                    End If
                Case 37
                    If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 999 Then    ''一要素目なら関係無し
                        GoTo NextWhere
                    End If
                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & gPara基本(j).lngFrom
                    Else
                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                    End If

                Case 38
                    If gPara基本(j).lngFrom = gPara基本(j).lngTo Then
                        ' Item 38 always filters A.NDATE, whatever gintH_Type holds, unlike item
                        ' 1.
                        mstrSQL_Where = mstrSQL_Where & "  AND  A.NDATE = " & gPara基本(j).lngFrom
                    Else
                        If gPara基本(j).lngFrom = 0 And gPara基本(j).lngTo >= 99999999 Then
                        Else
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.NDATE BETWEEN " & gPara基本(j).lngFrom & " AND " & gPara基本(j).lngTo
                        End If
                    End If

            End Select

NextWhere:
            ' Every path, including the GoTo skips, reaches this increment, so no slot is handled
            ' twice.
            j = j + 1

        Loop Until j > C_基本

        ''HN_拡大のカテゴリーが'２'のものは商品管理台帳・移動集計には表示されない
        ''　　　　　かつ、フラグによる
        If gblnBumonZkubnNot2 = True Then
            ' This runs after the loop, so the B alias may already have been added by items 4 to
            ' 6. The flag check avoids asking for it again.
            If blnTable(1) = False Then
                subBUMON_Add()
            End If
            ' NVL turns a NULL ZKUBN into 0, so rows with no B value are kept; only rows whose
            ' ZKUBN is exactly 2 are excluded.
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If

    End Sub

    ''SQLを作成する
    Private Sub subMake_SQL_HACYU_S(ByVal int取得 As Integer)

        ' The fragments are module-level and shared, so each build must reset them before the
        ' sub-builders append to them.
        mstrSQL = ""   ''初期化
        mstrSQL_Head = " SELECT "
        ' The hint text from gParaヒント(6) is placed straight after SELECT, so it must be empty or
        ' text the database accepts in that position.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(6).strHinto

        ''   mstrSQL_Item   集計項目設定　　最初は必ず基本項目
        mstrSQL_Item = ""

        ' mstrSQL_From5 and mstrSQL_Where5 are cleared here and not set again in this method; they
        ' still take their place in the final concatenation.
        mstrSQL_From = " FROM  HACYU A "
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        ' DELDATE = 0 opens the WHERE clause, which every later fragment extends with AND.
        ' gblnKaisya_FT chooses between the single company gintIni会社 and the inclusive range
        ' gintKaisya_S to gintKaisya_E.
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        ''各種除外チェック 
        If gblnSIEndDate = True Then
            ' When gblnSIEndDate is set, only rows whose SIENDDATE is 0 are kept.
            mstrSQL_Where = mstrSQL_Where & "  AND  A.SIENDDATE = 0 "
        End If



        ' Reset before subHACYU_基本, which opens GROUP BY only while this is still "".
        mstrSQL_Group = ""

        ''店、部門などのテーブル追加があった場合 
        Call subTable_Chk_Clear()

        ' The sub-builders run after all fragments are reset and seeded, and after
        ' subTable_Chk_Clear, since the blnTable flags read later decide whether an add routine is
        ' called.
        Call subHACYU_基本()

        ' int取得 is passed on to choose the column-alias prefix from mstr取得.
        Call subHACYU_S_Item(int取得)

        ' The conditions are built last, and the fragments are then joined in the order Head,
        ' Item, From, From5, Where, Where5, Group.
        Call subHACYU_Where()


        ''   mstrSQL_Head + mstrSQL_Item + mstrSQL_From + mstrSQL_From5 + mstrSQL_Where + mstrSQL_Where5 + mstrSQL_Group
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub
    ''移動集計 サブ集計表形式での集計項目
    Private Sub subHACYU_S_Item(ByVal int取得 As Integer)

        Dim j As Integer '' 集計項目の先頭単語にインクリメント
        Dim str取得 As String
        Dim str取得明細 As String
        ' str取得 is the alias prefix for this build, taken from mstr取得 by the int取得 index the
        ' caller passes.
        str取得 = mstr取得(int取得)
        j = 1
        ' The loop runs j from 1 to C_明細, so gPara明細 and mstr明細 need index C_明細. Only items 1 to 3
        ' produce a column, and others that are flagged add nothing.
        Do
            ''２文字目以降を設定
            ''取得する項目のみ
            If gPara明細(j).blnGetFlag = True Then
                ' Each column alias is the prefix followed by mstr明細(j); prefix "P" and item name
                ' "Q" give "AS PQ".
                str取得明細 = str取得 & mstr明細(j)

                ' Each fragment starts with a comma, so it must follow select-list text already in
                ' mstrSQL_Item.
                Select Case j
                    ''2006/06/05
                    ''  ,SUM(NVL(A.KOSU   ,0 ) - NVL(A.SIKOSU   ,0 )) AS KOSU       --数量
                Case 1      ''数量
                    ' Net quantity is ordered minus SIKOSU, with NULLs counted as 0 and summed per
                    ' group. Example: KOSU 10 and SIKOSU 3 on one row give 7.
                    mstrSQL_Item &= " ,SUM(NVL(A.KOSU   ,0 ) -  NVL(A.SIKOSU   ,0 )) AS " & str取得明細

                Case 2      ''売上金額
                    ' The amount is price times quantity, minus price times SIKOSU, each summed
                    ' separately. Example: DKIN 100, KOSU 10, SIKOSU 3 gives 1000 − 300 = 700. The
                    ' leading "+" is a unary plus.
                    mstrSQL_Item &= " ,+ SUM(NVL(A.DKIN   ,0 ) * NVL(A.KOSU   ,0 ))" & _
                                    "  - SUM(NVL(A.DKIN   ,0 ) * NVL(A.SIKOSU   ,0 )) AS " & str取得明細
                Case 3      ''仕入金額
                    ' Same calculation as item 2 but with the UKIN price. Example: UKIN 60, KOSU
                    ' 10, SIKOSU 3 gives 600 − 180 = 420.
                    mstrSQL_Item &= " ,+ SUM(NVL(A.UKIN   ,0 ) * NVL(A.KOSU   ,0 ))" & _
                                    "  - SUM(NVL(A.UKIN   ,0 ) * NVL(A.SIKOSU   ,0 )) AS " & str取得明細

                End Select

            End If

            j = j + 1

        Loop Until j > C_明細

    End Sub

End Class
