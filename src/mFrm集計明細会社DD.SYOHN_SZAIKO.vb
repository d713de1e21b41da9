' Builds Oracle SELECT text for two data sources of the form: the product table SYOHN grouped by
' product code, and the inventory table ZAITZ joined to a single row of ZAIDY chosen by the
' current company, store and terminal. Both builders work through shared form-level fragments
' (head, item list, FROM, extra FROM, WHERE, extra WHERE, GROUP BY). They reset those fragments,
' call subTable_Chk_Clear, let helper routines append columns and conditions, and only then join
' the fragments into mstrSQL in a fixed order. The WHERE builder reads the user's range settings
' in gPara基本 and the blnTable flags to decide which predicates and joined aliases the query needs.
Option Strict Off
Option Explicit On

Imports clsKMF
Imports clsSNAME
Imports clsZAIDY
Imports Oracle.DataAccess.Client

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form
'========================================================================================
'   PROGRAM    : 集計明細
'   MODULE     : mFrm集計明細会社DD.Frm
'   CREATE     : 2001.00.00  Ver.00.00
'                2001.12.14  Ver.01.00
'                2004.12.01  Ver.07.00
'                2011.04.01  VER.09.70
'
'========================================================================================

    '10.00 ADD -----------------------------------------------------------------------------------
    Private Sub subMake_SQL_SYOHN(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' Optimizer hint slot 0 is used for the product query, while the inventory query below
        ' uses slot 10.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(0).strHinto                   'VER6.00
        ' The product code is the only unaggregated column, which matches the GROUP BY on A.CD,
        ' and NVL turns a missing code into 0.
        mstrSQL_Head = mstrSQL_Head & " NVL(A.CD,  0 ) AS  " & mstr基本(C_商品)     'VER6.00

        ' Item starts as a single space because every column that subSYOHN_Item appends begins
        ' with a comma, placed after the head column.
        mstrSQL_Item = " "

        mstrSQL_From = " FROM  SYOHN A "
        mstrSQL_From5 = ""
        ' Only rows whose DELDATE is 0 are read, and every later condition is appended with AND
        ' after this one.
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        ' When gblnKaisya_FT is False the query is limited to the one company gintIni会社; otherwise
        ' it covers the inclusive range, e.g. gintKaisya_S 1 and gintKaisya_E 3 give "AND A.KAISYA
        ' BETWEEN 1 AND 3".
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & CStr(gintIni会社)
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & CStr(gintKaisya_S) & " AND " & CStr(gintKaisya_E)
        End If
        ' Where5 is cleared here, and From5 just above, so that nothing from an earlier query is
        ' carried over before the optional product-condition call can append to them.
        mstrSQL_Where5 = ""

        If gblnTanaJanFlag = True Then
            Call Sub商品条件追加_SYOHN()
        End If

        mstrSQL_Group = " GROUP BY A.CD "

        ' Runs before subSYOHN_Item and subSYOHN_Where, the builders that test blnTable to decide
        ' whether a join helper still has to be called.
        Call subTable_Chk_Clear()

        Call subSYOHN_Item(int取得)
        Call subSYOHN_Where()

        ' The order of the fragments is fixed: the head column, then the items, the base table
        ' with any extra FROM text, the base WHERE with any extra WHERE text, and finally GROUP BY
        ' A.CD.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

    '10.00　ADD  商品情報　Item作成
    '----------------------------------------------------------------------
    '機能：Item作成（SELECT文）
    '引数：ARG1 - 取得種類 (gPara取得/mstr取得 の番号)
    '----------------------------------------------------------------------
    Private Sub subSYOHN_Item(ByVal int取得 As Integer)

        Dim i As Integer                    'FOR Ｎｏｗ
        Dim strWKmei As String              'ｾﾚｸﾄ項目別名ワーク
        Dim strWK取得 As String             '取得種類の別名接頭辞


        strWK取得 = mstr取得(int取得)       '取得種類の別名接頭辞

        ' gPara明細 and mstr明細 must hold entries 1 to C_明細. Indexes 10 to 13 and 17 add no column. The
        ' product code is already selected in the head as the grouping key.
        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag = True Then
                ' The alias is the kind prefix mstr取得(int取得) plus the item name. Here int取得 is 70,
                ' so the prefix is "SYOHN".
                strWKmei = strWK取得 & mstr明細(i)

                Select Case i

                    ' Each case appends a fragment that starts with a comma, so the columns come
                    ' out in index order no matter which flags are set.
                    Case 1          '部門
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.BUMON  ,0 )) AS " & strWKmei

                    Case 2          '売上額
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.UKIN   ,0 )) AS " & strWKmei

                    Case 3          '売上額削除
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.UKINS  ,0 )) AS " & strWKmei

                    Case 4          '値引額
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.DKIN   ,0 )) AS " & strWKmei

                    Case 5          '値引額削除
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.DKINS  ,0 )) AS " & strWKmei

                    Case 6          '棚番
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.TANABAN  ,0 )) AS " & strWKmei

                    Case 7          '扱い区分
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.ITAK     ,0 )) AS " & strWKmei

                    Case 8          '主仕入先
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.SIIRE     ,0 )) AS " & strWKmei

                    Case 9          '定価変更
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.TEIKA     ,0 )) AS " & strWKmei

                    Case 10         '商品CD

                    ' Cases 11 to 13 fall through to nothing, because in VB a Case with no
                    ' statements ends at the next Case and does not run the code of case 14.
                    Case 11
                    Case 12
                    Case 13
                    Case 14         '最終入出庫日
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.UDATE   ,0 )) AS " & strWKmei

                    Case 15         '社内開始
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.SSDATE  ,0 )) AS " & strWKmei

                    Case 16         '社内終了
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.ESDATE  ,0 )) AS " & strWKmei
                    Case 17
                    Case 18         'メーカー
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.MAKER   ,0 )) AS " & strWKmei

                    Case 19         '品番
                        ' The text columns HINBAN and NM default to a single space instead of 0
                        ' before MAX is taken.
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.HINBAN ,' ' )) AS " & strWKmei
                    Case 20         '商品名
                        mstrSQL_Item = mstrSQL_Item & " ,MAX(NVL(A.NM     ,' ' )) AS " & strWKmei

                End Select
            End If

        Next

    End Sub

    '10.00 商品情報　Where作成
    '----------------------------------------------------------------------
    '機能：Itemにより作成（SELECT文）
    '----------------------------------------------------------------------
    Private Sub subSYOHN_Where()
        Dim i As Integer

        '基本情報
        For i = 1 To C_基本
            ' For most numeric keys the rule is as follows: equal bounds give "=", a range from 0
            ' up to the key's maximum gives no predicate, and any other pair gives BETWEEN. For
            ' example, 5..5 gives "= 5", 3..7 gives "BETWEEN 3 AND 7", and 0..99999 for the store
            ' is skipped.
            With gPara基本(i)
                If .blnWhereFlag = True Then
                    Select Case i

                        Case 1
                        Case 2

                        Case 3  '店舗
                            ' A nonzero gintSyohnTenpoLock ignores the user's range and forces
                            ' A.TENPO = 0.
                            If gintSyohnTenpoLock = 0 Then
                                If mblnTenpoFree = True Then
                                    ' The free-selection text is appended straight after the
                                    ' column name, so mstrWhereInTenpo must begin with its own
                                    ' operator.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
                                Else
                                    If .lngFrom = .lngTo Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & CStr(.lngFrom)
                                    Else
                                        If .lngFrom = 0 And .lngTo >= 99999 Then
                                        Else
                                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                        End If
                                    End If
                                End If
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = 0 "
                            End If
                        Case 4  '集計区分
                            ' The full-range check comes before the equality test here, and both
                            ' joined tables are added before C.GRUP is referenced. The blnTable
                            ' flags keep each helper from being called twice when several keys
                            ' need the same join.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If blnTable(1) = False Then
                                    Call subBUMON_Add()
                                End If
                                If blnTable(2) = False Then
                                    Call subBUNRI_Add()
                                End If

                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 5  'グループ区分
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                ' Only the table tested by blnTable(1) is needed here, since the
                                ' predicate reads B.GRUP.
                                If blnTable(1) = False Then
                                    Call subBUMON_Add()
                                End If

                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 6  '部門       '10.00

                            ' Like the store key, the department, supplier, maker and season keys
                            ' take a prebuilt IN-style fragment when their Free flag is set, and
                            ' otherwise use the numeric range rule.
                            If mblnBumonFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & CStr(.lngFrom)
                                Else
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If

                        Case 7  '仕入先
                            If mblnSiireFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & CStr(.lngFrom)
                                Else
                                    If .lngFrom = 0 And .lngTo >= 999999999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        Case 8  'メーカー
                            If mblnMakerFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & CStr(.lngFrom)
                                Else
                                    If .lngFrom = 0 And .lngTo >= 999999999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If
                        Case 9  'クラス
                            ' The equality test comes first, so 0..0 still adds "NVL(A.CLASS , 0 )
                            ' = 0", which also matches NULL classes because of NVL.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.CLASS , 0 ) = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.CLASS , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 10  '商品コード
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.CD    = " & CStr(.lngFrom)
                            Else
                                ' The product-code ceiling has 13 digits, so the comparison relies
                                ' on lngFrom and lngTo holding values wider than 32 bits.
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.CD    BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 11
                        Case 12
                        Case 13
                        Case 14  ' 集客区分
                            ' NVL maps a NULL SYUKYU to 0, so a range that starts at 0 keeps those
                            ' rows.
                            If .lngFrom = 0 And .lngTo >= 99 Then
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.SYUKYU , 0) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.SYUKYU , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 15  'レポート区分
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.REPOT , 0) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.REPOT , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 16  '棚番       '10.00
                            If .lngFrom = 0 And .lngTo >= 99999999 Then
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.TANABAN , 0) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.TANABAN , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If


                        Case 18  'A品
                        Case 19 '扱区分
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 9 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                        Case 26
                            ' The part-number key ignores .lngFrom and .lngTo and uses the global
                            ' string bounds. Single quotes are doubled before the values are
                            ' quoted, so O'B becomes 'O''B'.
                            If mblnHINBANFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN  " & mstrWhereInHINBAN
                            Else
                                If gstrHINBANFrom = gstrHINBANTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & Replace(gstrHINBANFrom, "'", "''") & "'"
                                Else
                                    ' The range from a single space to fifteen "z" characters
                                    ' counts as no filter and adds no predicate.
                                    If gstrHINBANFrom = " " And gstrHINBANTo = "zzzzzzzzzzzzzzz" Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  BETWEEN '" & Replace(gstrHINBANFrom, "'", "''") & "' AND '" & Replace(gstrHINBANTo, "'", "''") & "'"
                                    End If
                                End If
                            End If

                        Case 27  '色番
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 28  'サイズ№
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 29  '季節       '10.00
                            If mblnKisetuFree = True Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                            Else
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & CStr(.lngFrom)
                                Else
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                    End If
                                End If
                            End If

                        Case 35  '締め日
                            If .lngFrom = .lngTo Then
                                ' Key 35 filters on the same SSDATE column that subSYOHN_Item
                                ' selects for index 15.
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.SSDATE, 0 ) = " & CStr(.lngFrom)
                            Else
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(A.SSDATE , 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 36
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                ' Keys 36 and 37 both read alias I, and blnTable(7) makes sure
                                ' subTENPO_ADD runs at most once even when both keys are set.
                                If blnTable(7) = False Then
                                    Call subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If
                        Case 37  '業態
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If blnTable(7) = False Then
                                    Call subTENPO_ADD()
                                End If
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & CStr(.lngFrom)
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & CStr(.lngFrom) & " AND " & CStr(.lngTo)
                                End If
                            End If

                    End Select
                End If
            End With
        Next
        ' This check runs after the loop and no matter which keys were flagged. It adds the table
        ' tested by blnTable(1) if needed and excludes rows whose B.ZKUBN is 2; a NULL counts as
        ' 0, so those rows are kept.
        If gblnBumonZkubnNot2 = True Then                   'ADD '10/08/22 V1.14
            If blnTable(1) = False Then
                Call subBUMON_Add()
            End If
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If
    End Sub

    '----------------------------------------------------------------------
    '機能：サブルーチンSQL作成（SELECT文）
    '引数：ARG1 - 取得種類 (1)
    '戻値：mstrSQL  作成SELECT文
    '備考： 在庫テープ情報から在庫金額・数量の集計(在庫情報種類 ZD8に対する設定 その2)
    '       棚卸マスターから、棚卸金額・数量の集計(棚卸  KM8棚卸（ＭＮＴ_TZ）) 10.00 ！！！
    '----------------------------------------------------------------------

    Private Sub subMake_SQL_SZAIKO(ByVal int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Head = mstrSQL_Head & gParaヒント(10).strHinto                      'VER6.00
        ' Item starts empty here and the head holds no column, unlike the product query.
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  ZAITZ A "
        ' The inline view Z picks the store and date of the current company, store and terminal.
        ' It always uses gintIni会社, even when the outer filter covers a company range.
        mstrSQL_From = mstrSQL_From & "  ,( SELECT NVL(X.TTENPO,0) AS TTENPO , NVL(X.STDATE,0) AS STDATE "
        mstrSQL_From = mstrSQL_From & "    FROM ZAIDY X "
        mstrSQL_From = mstrSQL_From & "   WHERE X.KAISYA = " & CStr(gintIni会社)
        mstrSQL_From = mstrSQL_From & "     AND X.TENPO  = " & CStr(gintIni店舗)
        mstrSQL_From = mstrSQL_From & "     AND X.TNMTNO = " & CStr(gintIni端末)
        mstrSQL_From = mstrSQL_From & " ) Z "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & CStr(gintIni会社)
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & CStr(gintKaisya_S) & " AND " & CStr(gintKaisya_E)
        End If

        ' These two join conditions tie each ZAITZ row to Z. If ZAIDY has no matching row the
        ' query returns nothing, and if it has several the inventory rows repeat once per match.
        mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  =  Z.TTENPO "         '5070
        mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE =  Z.STDATE "         '5070

        mstrSQL_Group = ""

        Call subTable_Chk_Clear()

        ' gintBaraType 0 keeps MKUBN 0 and 1, and any other value keeps 0 and 2; this condition is
        ' always present.
        If gintBaraType = 0 Then                                                'ADD START '09/02/18 V1.11
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If                                                                  'ADD END   '09/02/18 V1.11
        ' Both extra fragments are cleared before the optional condition builders, just as in the
        ' product query.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        ' Only one of the two optional conditions runs: gblnTanaFlag wins when both flags are set.
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加()
        End If
        Call subZAIKO_基本()

        ' int取得 is passed only to subItem_04, after subZAIKO_基本 and before subSZAIKO_Where.
        Call subItem_04(int取得)

        Call subSZAIKO_Where()

        ' Same fragment order as the product query. mstrSQL_Group is empty, so the statement ends
        ' after the WHERE text.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

End Class
