' Builds Oracle SELECT statements as text, one for each requested aggregate kind, and loads their
' results into one shared detail table. subMain_Syori walks the kind numbers, skipping 41 to 49.
' For each kind flagged in gPara取得 it calls a builder that fills the form-level fragments
' (mstrSQL_Head, _Item, _From, _From5, _Where, _Where5, _Group) and joins them into mstrSQL, and
' then fncDATA_Get runs that text on the shared connection and merges the rows into mdtb明細. The
' *_Add helpers append outer-joined lookup tables to the fragments and mark blnTable slots, which
' subTable_Chk_Clear resets at the start of each query. Because the fragments are shared fields,
' every builder resets them before it appends to them.
Option Strict Off
Option Explicit On

Imports clsCommDB
Imports clsZAIDY
Imports clsKMF
Imports clsSNAME
Imports Oracle.DataAccess.Client

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form
    '***************************************
    '*【集計ロジック】
    '＊
    '*第31.00版　標準化資産一式　共通
    '***************************************

    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－
    '   変数宣言（フォーム上部）
    '－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－－

    Private Sub subMake_SQL_KYAKU(ByVal int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subMake_SQL_KYAKU
        'Description    ：
        '
        '
        '-----------------------------------------------------------------------------------------

        mstrSQL = ""
        ' Every fragment is reset here because the same fields still hold the previous kind's
        ' query, and the text from gParaヒント(4) is placed directly after SELECT.
        mstrSQL_Head = " SELECT "
        mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZM A "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        '----　 修正　2015/11/10　-----
        If Not gblnKaisya_FT Then
            ' gblnKaisya_FT chooses between one company and the inclusive range gintKaisya_S to
            ' gintKaisya_E, and the numbers are concatenated straight into the SQL text.
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E    'add 2010/03/15
        End If
        '----　 修正　2015/11/10　-----

        mstrSQL_Group = ""
        ' The blnTable slots are cleared before any join helper can run, so flags left by an
        ' earlier kind do not carry over into this query.
        Call subTable_Chk_Clear()
        ' Customer counts use MKUBN 0 and 1 whatever gintBaraType is, unlike the SIDO and SIIRE
        ' builders, which switch on it.
        mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "

        ' From5 and Where5 are cleared here because the condition helpers below may fill them, and
        ' they are concatenated directly after From and Where.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        ' The department condition takes precedence: when both flags are set, only Sub部門条件追加 runs.
        If gblnTanaFlag Then
            Call Sub部門条件追加()
        ElseIf gblnTanaJanFlag Then
            Call Sub商品条件追加()
        End If

        If gblnKIKAKU_KMF Then
            Call Sub企画顧客条件追加()
        End If

        Call subURIAGE_基本()

        ' Each column that subKYAKU_Item appends starts with a comma, so the select list must
        ' already hold a column before them when the fragments are joined.
        Call subKYAKU_Item(int取得)
        Call subURIAGE_Where()
        ' The assembly order is Head, Item, From, From5, Where, Where5, Group, so every piece must
        ' fit textually after the one before it.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Appends the customer-count column for kind int取得. Only detail item 6 produces SQL. Items 1
    ''' to 5 and 7 to 10 match a Case with an empty body, and VB Select Case does not fall through,
    ''' so they add nothing.
    ''' </summary>
    Private Sub subKYAKU_Item(ByVal int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subKYAKU_Item
        'Description    ：
        '
        '-----------------------------------------------------------------------------------------
        Dim i As Integer
        Dim w_str取得 As String
        Dim w_str As String

        ' The column alias is mstr取得(kind) followed by mstr明細(item), so each kind and item pair
        ' gets its own column name in mdtb明細.
        w_str取得 = mstr取得(int取得)

        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag Then
                w_str = w_str取得 & mstr明細(i)                     'add 2011/02/18

                Select Case i
                    Case 9      '----------客数-------------------------
                    Case 10     '----------客数GP-------------------------
                    '----------追加 2012/09/13 客数（売部門または商品を条件とした合計人数）----------
                    Case 1
                    Case 2
                    Case 3
                    Case 4
                    Case 5
                    Case 6     '----------客数（売部門または商品を条件とした合計人数）----------
                        ' Each receipt is packed into one number: DENP fills the lowest 8 digits,
                        ' REGNO the next 4, DDATE the next 8 and TENPO the rest. For example,
                        ' TENPO 2, DDATE 5, REGNO 3, DENP 9 gives 2×10^20 + 5×10^12 + 3×10^8 + 9,
                        ' which stays distinct while each part fits its width. DECODE yields NULL
                        ' for rows of any other KUBN, and COUNT DISTINCT skips NULLs.
                        mstrSQL_Item = mstrSQL_Item & " , + NVL(COUNT(DISTINCT (DECODE(A.KUBN,1, (A.TENPO * 100000000000000000000 +  "
                        mstrSQL_Item = mstrSQL_Item & " A.DDATE * 1000000000000 +   "
                        mstrSQL_Item = mstrSQL_Item & " A.REGNO * 100000000 + A.DENP)))),0)  "
                        'for 12 add ｽｸﾗﾝﾌﾞﾙ    '2015/11/04
                        mstrSQL_Item = mstrSQL_Item & "   + NVL(COUNT(DISTINCT (DECODE(A.KUBN,12, (A.TENPO * 100000000000000000000 +  "
                        mstrSQL_Item = mstrSQL_Item & " A.DDATE * 1000000000000 +   "
                        mstrSQL_Item = mstrSQL_Item & " A.REGNO * 100000000 + A.DENP)))),0)  "
                        'for 12  End '2015/11/04

                        mstrSQL_Item = mstrSQL_Item & "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,11, (A.TENPO * 100000000000000000000 +  "  '2014/06/16 修正
                        ' KUBN 11 and KUBN 2 receipts are subtracted, so the column is distinct(1)
                        ' + distinct(12) − distinct(11) − distinct(2). For example, 40 + 2 − 1 − 3
                        ' gives 38.
                        mstrSQL_Item = mstrSQL_Item & " A.DDATE * 1000000000000 +   "
                        mstrSQL_Item = mstrSQL_Item & " A.REGNO * 100000000 + A.DENP)))),0)  "

                        mstrSQL_Item = mstrSQL_Item & "   - NVL(COUNT(DISTINCT (DECODE(A.KUBN,2, (A.TENPO * 100000000000000000000 +  "    '2014/06/16 修正
                        mstrSQL_Item = mstrSQL_Item & " A.DDATE * 1000000000000 +   "
                        ' The alias comes only after the last term, so the four counts form a
                        ' single column.
                        mstrSQL_Item = mstrSQL_Item & " A.REGNO * 100000000 + A.DENP)))),0)   AS " & w_str    '2014/06/16 修正
                    Case 7
                    Case 8
                End Select
            End If
        Next
    End Sub

#Region "          main"

    ''' <summary>
    ''' Drives the whole run. It resolves grouping, calls subDataTable_Name and fills blank
    ''' product-number bounds, and then it builds and executes one query per flagged kind, in
    ''' ascending kind order.
    ''' </summary>
    Private Sub subMain_Syori()
        '-----------------------------------------------------------------------------------------
        'Name           ：submain_Syori
        'Description    ：main処理
        '
        '-----------------------------------------------------------------------------------------
        Dim intLoop As Integer          'p-----上部ForｺﾝﾄﾛｰﾙA

        Call subGROUP_Get()

        Call subDataTable_Name()

        ' When the product-number condition is active, an empty From becomes one space and an
        ' empty To becomes a run of "z", so a comparison against them has a non-empty low end and
        ' high end.
        If gPara基本(C_HINBAN).blnWhereFlag Then
            If gstrHINBANFrom.Trim = "" Then
                gstrHINBANFrom = " "
            End If
            If gstrHINBANTo.Trim = "" Then
                gstrHINBANTo = "zzzzzzzzzzzzzzz"
            End If
        End If

        ' The maximum equals the number of kinds, so Value = intLoop reaches Maximum at the last
        ' kind.
        pbrsyori.Maximum = C_取得
        For intLoop = 1 To C_取得

            ' Kinds 41 to 49 are skipped entirely, with no progress update or cancel check. Kind
            ' 50 is not skipped, although its Case has no builder.
            If (intLoop > 40 And intLoop < 50) Then    '2014/01/add
                '----- 処理なし！
            Else
                pbrsyori.Value = intLoop
                ' DoEvents lets a Cancel click be handled between kinds, and gblnCancel is checked
                ' next. A cancel therefore stops the loop before the next kind starts, never
                ' during a query.
                System.Windows.Forms.Application.DoEvents()
                If gblnCancel Then Exit For

                If gPara取得(intLoop).blnGetFlag Then

                    ' Format "(#0)" shows the kind number in brackets, so kind 7 gives "(7)" and
                    ' kind 39 gives "(39)".
                    btnCancel.Text = "中　止 " & Format(intLoop, "(#0)")
                    btnCancel.Refresh()

                    Select Case intLoop
                        '----------在庫----------
                        Case 1
                            ' Kinds 1 and 7 to 12 call subZAIDY_Set_Syori before their builder, so
                            ' mobjZAIDY gets the current company, store, terminal and date range
                            ' first.
                            Call subZAIDY_Set_Syori()
                            Call subMake_SQL_SZAIKO(intLoop)
                        Case 2

                        Case 3
                            Call subMake_SQL_ZAIKO(intLoop)
                        Case 4, 5
                            Call subMake_SQL_EZAIKO(intLoop)
                        Case 6

                            '----------仕入関連----------
                        Case 7, 8, 9
                            Call subZAIDY_Set_Syori()                   'add 2014/01/17
                            Call subMake_SQL_SSIIRE(intLoop)            '2010/1/17 追加
                            '----------移動関連----------
                        Case 10, 59, 60
                            Call subZAIDY_Set_Syori()                   'add 2012/04/14
                            ' Kinds 10, 59 and 60 share one builder, which narrows KUBN only for
                            ' 59 and 60.
                            Call subMake_SQL_SIDO(intLoop)
                            '売上内訳
                        Case 11, 12
                            Call subZAIDY_Set_Syori()                   'add 2012/04/14
                            Call subMake_SQL_SURIAGE(intLoop)

                        Case 13, 14, 15, 16
                            Call subMake_SQL_SIIRE(intLoop)             'change 2014/01/17

                        Case 17, 18, 19, 20, 21, 22
                            Call subMake_SQL_IDO(intLoop)

                        Case 23, 24, 25
                            Call subMake_SQL_URIAGE(intLoop)

                        Case 26
                            Call subMake_SQL_TimeZone(intLoop)
                            '売上予算
                        Case 27, 28, 29, 30, 38
                            Call subMake_SQL_YOSAN(intLoop)
                            '棚卸
                        Case 31, 63
                            Call subMake_SQL_TANAAll(intLoop)
                        Case 32
                            Call subMake_SQL_TANALast(intLoop)
                            '発注集計
                            '2010.07.12 Change
                        Case 33, 34
                            Call subMake_SQL_HSIIRE(intLoop)
                        Case 35, 61, 62
                            Call subMake_SQL_HIDO(intLoop)
                        Case 36, 37
                            Call subMake_SQL_HURIAGE(intLoop)

                        Case 39
                            Call subMake_SQL_KYAKU(intLoop)
                            '----------在庫累計----------
                        Case 40
                            '----------売上累計----------
                        Case 41, 42, 43, 44, 45, 46, 47, 48, 49, 50


                            '----------全社----------
                        Case 51
                            Call subMake_SQL_AllURIAGE(intLoop)
                        Case 52
                            Call subMake_SQL_AllURIAGE_Spr(intLoop)
                        Case 53
                            Call subMake_SQL_AllSIIRE(intLoop)
                        Case 54
                            Call subMake_SQL_ALLIDO(intLoop)
                            '-----全社　帳入・帳出　add 2010/01/26-----
                        Case 55
                            Call SubMake_SQL_TORIOKI(intLoop)
                            '----------全社　営業利益 add 2011/02/24
                        Case 56
                            Call subMake_SQL_EIGYO(intLoop)
                            '----------全社　営業場外販管費 add 2011/02/24
                        Case 57
                            Call subMake_SQL_KEIHI(intLoop)

                        Case 58
                            '----------数量シェア add 2010/04/12

                        Case 64
                            '----- 処理なし2019/02/19
                        Case 65
                            Call subMake_SQL_HACYU_S(intLoop)
                        Case 66
                            Call subMake_SQL_HACYU(intLoop)

                        Case 67
                            Call subMake_SQL_TENPO_SYOHN_MAIN(intLoop)

                        Case 68
                            Call subMake_SQL_Tenpo_SYOHN(intLoop)

                        Case 69
                            Call subMake_SQL_HINBAN(intLoop)

                        Case 70
                            Call subMake_SQL_SYOHN(intLoop)

                    End Select

                    ' The result is discarded here. A failure inside sets gblnCancel, which ends
                    ' the loop at the next cancel check.
                    Call fncDATA_Get(intLoop)

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds mintGroup as a map from group number to the index of the gPara基本 item in that group,
    ''' where 99 marks an item with no group. mintGROUP_Max ends as the highest group seen, or -1
    ''' when every item has 99. If two items share a group, the later index wins. For example, items
    ''' 3 and 5 with groups 0 and 1 give mintGroup(0)=3, mintGroup(1)=5 and a maximum of 1.
    ''' </summary>
    Private Sub subGROUP_Get()
        '-----------------------------------------------------------------------------------------
        'Name           ：subGroup_Get
        'Description    ：ヘッダ部　グループを取得する
        '-----------------------------------------------------------------------------------------
        Dim intLoop As Integer          'p-----上部ForｺﾝﾄﾛｰﾙA

        mintGROUP_Max = -1
        For intLoop = 1 To C_基本
            With gPara基本(intLoop)
                If Not .intGroup = 99 Then
                    ' mintGroup must be large enough for the highest group number in use, because
                    ' an index past its bounds throws.
                    mintGroup(.intGroup) = intLoop
                    If .intGroup > mintGROUP_Max Then
                        mintGROUP_Max = .intGroup
                    End If
                End If
            End With
        Next
    End Sub

    ''' <summary>
    ''' Joins BUMON as alias B with Oracle (+) outer joins, so rows of A without a matching
    ''' department are kept with nulls in B's columns.
    ''' </summary>
    Private Sub subBUMON_Add()
        '-----------------------------------------------------------------------------------------
        'Name           ：subBUMON_Add
        'Description    ：
        '-----------------------------------------------------------------------------------------

        mstrSQL_From = mstrSQL_From & " , BUMON B "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.KAISYA = B.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = B.CD(+) "
        blnTable(1) = True
    End Sub

    ''' <summary>
    ''' Joins C on B.GRUP, so subBUMON_Add must already have added alias B, or the SQL refers to an
    ''' alias that is not in the FROM list.
    ''' </summary>
    Private Sub subBUNRI_Add()
        '-----------------------------------------------------------------------------------------
        'Name           ：subBUNRI_Add
        'Description    ：
        '-----------------------------------------------------------------------------------------
        mstrSQL_From = mstrSQL_From & " , BUNRI C "
        mstrSQL_Where = mstrSQL_Where & "  AND  B.KAISYA = C.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  B.GRUP  = C.CD(+) "
        blnTable(2) = True
    End Sub

    ''' <summary>
    ''' Joins SYOHN as alias D on company and JAN, and on store as chosen below.
    ''' </summary>
    Private Sub subSYOHN_Add()
        '-----------------------------------------------------------------------------------------
        'Name           ：subSYOHN_Add
        'Description    ：add 2010/04/12
        '-----------------------------------------------------------------------------------------
        mstrSQL_From = mstrSQL_From & " , SYOHN D "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.KAISYA = D.KAISYA(+) "
        ' With gintSyohnTenpoLock at 0, products are matched per store. Otherwise every row of A
        ' matches the SYOHN rows stored under store 0.
        If gintSyohnTenpoLock = 0 Then
            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = D.TENPO(+) "
        Else
            mstrSQL_Where = mstrSQL_Where & "  AND  0 = D.TENPO(+) "
        End If
        mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN = D.CD(+) "
        blnTable(3) = True
    End Sub

    ''' <summary>
    ''' Adds derived table F holding the SNAME entries with MAIN 5, with null SUB, VALUE1 and VALUE2
    ''' turned into 0. No join condition is added here, so F pairs with every row of A unless a
    ''' condition elsewhere links them. The company is always gintIni会社, even when a company range
    ''' is in use.
    ''' </summary>
    Private Sub subTimeZone_Add()
        '-----------------------------------------------------------------------------------------
        'Name           ：subTimeZone_Add
        'Description    ：add 2010/06/16
        '-----------------------------------------------------------------------------------------
        mstrSQL_From = mstrSQL_From & " ,( SELECT  NVL(E.SUB   ,0)   AS ESUB , NVL(E.VALUE1  ,0 ) AS EVALUE1 "
        mstrSQL_From = mstrSQL_From & "           ,NVL(E.VALUE2  ,0) AS EVALUE2 "
        mstrSQL_From = mstrSQL_From & "  FROM SNAME E "
        mstrSQL_From = mstrSQL_From & " WHERE E.KAISYA = " & gintIni会社 & " AND E.MAIN = 5 ) F "
        blnTable(4) = True
    End Sub

    ''' <summary>
    ''' Joins KMF as alias G on company and CCD, keeping unmatched rows of A.
    ''' </summary>
    Private Sub subKMF_Add()
        '-----------------------------------------------------------------------------------------
        'Name           ：subKMF_Add
        'Description    ：add 2010/07/01
        '-----------------------------------------------------------------------------------------
        mstrSQL_From = mstrSQL_From & " , KMF G "
        mstrSQL_Where = mstrSQL_Where & "  AND A.KAISYA = G.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND A.CCD = G.CCD(+) "
        blnTable(5) = True
    End Sub


    ''' <summary>
    ''' Joins SIIRE as alias H on company and A.CD, keeping unmatched rows of A.
    ''' </summary>
    Private Sub subSIIRE_ADD_YOSAN()
        '-----------------------------------------------------------------------------------------
        'Name           ：subSIIRE_ADD_YOSAN
        'Description    ：仕入追加  add 2010/08/02

        '-----------------------------------------------------------------------------------------
        mstrSQL_From = mstrSQL_From & " , SIIRE H "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.KAISYA = H.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.CD     = H.CD(+) "
        blnTable(6) = True
    End Sub

    Private Sub subTENPO_ADD()
        '-----------------------------------------------------------------------------------------
        'Name           ：subTENPO_ADD
        'Description    ：店舗追加  add 2011/04/23

        '-----------------------------------------------------------------------------------------
        mstrSQL_From = mstrSQL_From & " , TENPO I "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.KAISYA = I.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  = I.CD(+) "
        blnTable(7) = True
    End Sub

    Private Sub subATEN_ADD()
        '-----------------------------------------------------------------------------------------
        'Name           ：subATEN_ADD
        'Description    ：店舗追加  add 2011/10/06

        '-----------------------------------------------------------------------------------------
        mstrSQL_From = mstrSQL_From & " , TENPO J "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.KAISYA = J.KAISYA(+) "
        mstrSQL_Where = mstrSQL_Where & "  AND  A.ATEN   = J.CD(+) "
        blnTable(8) = True
    End Sub

    ''' <summary>
    ''' Clears slots 1 to 10, and the Add helpers here use slots 1 to 8.
    ''' </summary>
    Private Sub subTable_Chk_Clear()
        '-----------------------------------------------------------------------------------------
        'Name           ：subTable_Chk_Clear
        'Description    ：
        '-----------------------------------------------------------------------------------------
        Dim intLoop As Integer          'p-----上部ForｺﾝﾄﾛｰﾙA
        For intLoop = 1 To 10
            blnTable(intLoop) = False
        Next
    End Sub

    ''' <summary>
    ''' Copies company, store, terminal and the date range from the globals into mobjZAIDY, then
    ''' calls FncZAIDY_SET_Main. The fields are assigned before the call, so they must stay in this
    ''' order. subMake_SQL_SIDO reads ZAIDY rows filtered by these same company, store and terminal
    ''' values.
    ''' </summary>
    Private Sub subZAIDY_Set_Syori()
        'ZAIDYに値をセットする
        With mobjZAIDY
            .mintKAISYA = gintIni会社
            .mintTENPO = gintIni店舗
            .mintTNMTNO = gintIni端末
            .mintSDate = gPara基本(C_日付).lngFrom
            .mintEDate = gPara基本(C_日付).lngTo
            Call .FncZAIDY_SET_Main()    'add 2012/04/14
        End With
    End Sub

#End Region 'main

    ''' <summary>
    ''' Runs mstrSQL through the shared gcmdMate on gcnnMate and merges the result into mdtb明細. It
    ''' returns the table's row count, or -1 on error.
    ''' </summary>
    Private Function fncDATA_Get(ByVal int取得 As Integer) As Integer
        '-----------------------------------------------------------------------------------------
        'Name           ：fncDATA_Get
        'Description    ：
        '
        'ReturnCode     ：取得件数（-1=異常）
        '-----------------------------------------------------------------------------------------
        Dim rdr As OracleDataReader
        Dim intRec As Integer

        rdr = Nothing

        Try

            With gcmdMate
                .CommandText = mstrSQL
                .Connection = gcnnMate
            End With

            rdr = gcmdMate.ExecuteReader

            ' With PreserveChanges, incoming rows whose primary key already exists update the
            ' original values and keep pending edits, and the other rows are added. mdtb明細
            ' therefore accumulates the results of all kinds.
            mdtb明細.Load(rdr, LoadOption.PreserveChanges)

            ' The count is every row now in mdtb明細, not only this query's rows. For example, 120
            ' existing rows plus 30 new rows gives 150.
            intRec = mdtb明細.Rows.Count

        Catch ex As Exception
            ' On any failure the SQL text is logged and gintRowCo is reset to 0. gblnCancel is
            ' set, which stops the loop in subMain_Syori after this kind, and -1 is returned.
            ' A reader that was opened is closed, so it does not hold the shared connection.
            Call gobjCommDB.psbログ出力ERR("," & gstrPGMID, mstrSQL, Nothing)
            If rdr IsNot Nothing Then rdr.Close()
            gblnCancel = True
            gintRowCo = 0
            Return -1
        End Try

        '戻り値を返す
        rdr.Close()

        ' The reader is closed before returning, so the next kind can reuse the shared connection.
        Return intRec

    End Function


    ''' <summary>
    ''' Builds the movement query for kinds 10, 59 and 60 from IDOTZ. When gblnTanaJanFlag is set,
    ''' the whole build goes to subMake_SQL_SIDO_TJ instead.
    ''' </summary>
    Private Sub subMake_SQL_SIDO(int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subMake_SQL_SIDO
        'Description    ：
        '
        '-----------------------------------------------------------------------------------------

        If gblnTanaJanFlag Then
            Call subMake_SQL_SIDO_TJ(int取得)
        Else


            mstrSQL = ""
            mstrSQL_Head = " SELECT "
            mstrSQL_Head = mstrSQL_Head & gParaヒント(8).strHinto
            mstrSQL_Item = ""
            mstrSQL_From = " FROM  IDOTZ A "

            ' Z is a derived table of ZAIDY rows for this company, store and terminal. Joining on
            ' A.TENPO = Z.TTENPO with DDATE > STDATE keeps only movements after each store's start
            ' date, and the query returns no rows when ZAIDY has no match.
            mstrSQL_From = mstrSQL_From & "  ,( SELECT NVL(X.TTENPO,0) AS TTENPO , NVL(X.STDATE,0) AS STDATE "
            mstrSQL_From = mstrSQL_From & "    FROM ZAIDY X "
            mstrSQL_From = mstrSQL_From & "   WHERE X.KAISYA = " & gintIni会社
            mstrSQL_From = mstrSQL_From & "     AND X.TENPO  = " & gintIni店舗
            mstrSQL_From = mstrSQL_From & "     AND X.TNMTNO = " & gintIni端末
            mstrSQL_From = mstrSQL_From & " ) Z "

            mstrSQL_Where = " WHERE A.DELDATE = 0 "

            '----　 修正　2015/11/10　-----
            If Not gblnKaisya_FT Then
                mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
            Else
                mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E    'add 2010/03/15
            End If
            '----　 修正　2015/11/10　-----

            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  =  Z.TTENPO "
            mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE >  Z.STDATE "

            mstrSQL_Group = ""
            Call subTable_Chk_Clear()
            ' gintBaraType 0 selects MKUBN 0 and 1, and any other value selects 0 and 2.
            If gintBaraType = 0 Then
                mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
            Else                    'add 2010/04/12
                mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
            End If

            ' Kind 10 gets no KUBN filter, kind 59 keeps KUBN 1 to 4, and kind 60 keeps KUBN 11,
            ' 12 and 51.
            Select Case int取得
                Case 59
                    mstrSQL_Where = mstrSQL_Where & " AND A.KUBN IN ( 1, 2, 3, 4 ) "
                Case 60
                    mstrSQL_Where = mstrSQL_Where & " AND A.KUBN IN ( 11, 12, 51 ) "
            End Select


            mstrSQL_From5 = ""
            mstrSQL_Where5 = ""

            If gblnTanaFlag Then
                Call Sub部門条件追加()
            ElseIf gblnTanaJanFlag Then
                Call Sub商品条件追加()
            End If

            ' This builder uses the SIIRE base helper and subSSIIRE_Where, not the URIAGE helpers.
            Call subSIIRE_基本()

            Call subSIDO_Item(int取得)
            Call subSSIIRE_Where()
            mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group
        End If
    End Sub

    ''' <summary>
    ''' For each flagged detail item, adds one SUM column: item 1 sums KOSU, 2 DKEI, 3 UKEI, 14
    ''' DKEIS and 15 UKEIS. Items 4 to 10 add nothing, and other numbers match no Case. For example,
    ''' flags on items 1 and 3 append " ,SUM(NVL(A.KOSU,0)) AS …" and then " ,SUM(NVL(A.UKEI,0)) AS
    ''' …". NVL inside SUM counts null values as 0.
    ''' </summary>
    Private Sub subSIDO_Item(ByVal int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subSIDO_Item
        'Description    ：
        '-----------------------------------------------------------------------------------------
        Dim i As Integer
        Dim w_str取得 As String
        Dim w_str As String

        w_str取得 = mstr取得(int取得)

        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag Then
                w_str = w_str取得 & mstr明細(i)    'add 2011/02/18
                Select Case i

                    '───────────────
                    '2011/04/09 add start
                    '───────────────
                    Case 1       '-----個数------------------------
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.KOSU   ,0 )) AS " & w_str
                    Case 2      '-----金額------------------------
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKEI   ,0 )) AS " & w_str
                    Case 3      '-----売価------------------------
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEI   ,0 )) AS " & w_str
                    '───────────────
                    '2011/04/09 add end
                    '───────────────
                    Case 4      '-----定価------------------------
                    Case 5      '-----消費税額------------------------
                    Case 6      '-----値引き額------------------------
                    Case 7      '-----定価GP------------------------
                    Case 8      '-----消費税額GP------------------------
                    Case 9      '-----値引き額GP------------------------
                    Case 10      '-----GP金額------------------------
                    Case 14      '-----予_金額----------------------
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKEIS  ,0 )) AS " & w_str
                    Case 15      '-----予_売価----------------------
                        '2014/05/26 Start-----
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEIS  ,0 )) AS " & w_str
                        '2014/05/26 End-----
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a two-level query. Inner query T lists per-row movement values with store and JAN,
    ''' and the outer query sums them over the T rows whose store and JAN appear in TANAKAN rows
    ''' with TYOU = 1 for this company, store and terminal.
    ''' </summary>
    Private Sub subMake_SQL_SIDO_TJ(int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subMake_sido_TJ
        'Description    ：移動商品集計  add 2012/05/02
        '
        '-----------------------------------------------------------------------------------------
        call subTable_Chk_Clear()
        mstrSQL=""
        mstrSQL_Head=""
        mstrSQL_Group=""
        mstrSQL_Head=" SELECT "
        mstrSQL_Head=mstrSQL_Head & gParaヒント(8).strHinto & VBCRLF

        ' The head helpers must run before " FROM" is appended, because the outer select list
        ' lives entirely in mstrSQL_Head.
        Call subSSIIRE_HEAD_TJ()

        Call subSIDO_HEAD_TJ1(int取得)
        mstrSQL_Head = mstrSQL_Head & " FROM " & VBCRLF

        ' From and Where are cleared here because the helpers may add to them, and both are
        ' spliced into the inner query, not the outer one.
        mstrSQL_Item=""
        mstrSQL_From = ""
        mstrSQL_Where = ""

        mstrSQL_Item = " ( SELECT " & gParaヒント(8).strHinto & VBCRLF
        mstrSQL_Item = mstrSQL_Item & "  NVL(A.TENPO ,0 ) AS TTTENPO " & VBCRLF
        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.JAN   ,0 ) AS TTJAN " & VBCRLF
        Call subSSIIRE_ITEM_TJ()

        ' This must use the same flags as subSIDO_HEAD_TJ1, so every T column summed in the outer
        ' query exists in T.
        Call subSIDO_ITEM_TJ1(int取得)
        ' mstrSQL_From is placed right after IDOTZ A and before Z, so any text a helper put there
        ' must begin with a comma.
        mstrSQL_Item = mstrSQL_Item & " FROM IDOTZ A " & mstrSQL_From & VBCRLF

        mstrSQL_Item = mstrSQL_Item & "  ,( SELECT NVL(X.TTENPO,0) AS TTENPO , NVL(X.STDATE,0) AS STDATE " & VBCRLF
        mstrSQL_Item = mstrSQL_Item & "    FROM ZAIDY X " & VBCRLF
        mstrSQL_Item = mstrSQL_Item & "   WHERE X.KAISYA = " & gintIni会社 & VBCRLF
        mstrSQL_Item = mstrSQL_Item & "     AND X.TENPO  = " & gintIni店舗 & VBCRLF
        mstrSQL_Item = mstrSQL_Item & "     AND X.TNMTNO = " & gintIni端末 & VBCRLF
        mstrSQL_Item = mstrSQL_Item & " ) Z " & VBCRLF

        ' The inner query filters on the single gintIni会社 only, with no gblnKaisya_FT range
        ' branch.
        mstrSQL_Item = mstrSQL_Item & " WHERE A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 " & VBCRLF

        mstrSQL_Item = mstrSQL_Item & "   AND A.TENPO  =  Z.TTENPO " & VBCRLF
        mstrSQL_Item = mstrSQL_Item & "   AND A.DDATE >  Z.STDATE " & VBCRLF

        If gintBaraType = 0 Then
            mstrSQL_Item = mstrSQL_Item & " AND A.MKUBN IN ( 0 , 1 ) " & VBCRLF
        Else                    'add 2010/04/12
            mstrSQL_Item = mstrSQL_Item & " AND A.MKUBN IN ( 0 , 2 ) " & VBCRLF
        End If

        ' When the date condition is active the bound is DDATE < lngFrom, and otherwise it is <=
        ' lngFrom. Together with DDATE > STDATE, STDATE 100 and From 130 give 101 to 129 when the
        ' condition is active and 101 to 130 when it is not.
        With gPara基本(C_日付)
            If .blnWhereFlag = True Then
                mstrSQL_Item = mstrSQL_Item & " AND A.DDATE < " & .lngFrom & VBCRLF
            Else
                mstrSQL_Item = mstrSQL_Item & " AND A.DDATE <= " & .lngFrom & VBCRLF
            End If
        End With

        Call subSIDO_ITEM_TJ2(int取得)
        ' mstrSQL_Where was cleared above, so subSSIIRE_Where's conditions land in the inner WHERE
        ' and must each begin with AND.
        Call subSSIIRE_Where()

        mstrSQL_Item = mstrSQL_Item & mstrSQL_Where & VBCRLF
        mstrSQL_Item = mstrSQL_Item & " ) T " & VBCRLF

        mstrSQL_From1 = ""

        ' R lists TANAKAN store and JAN pairs with TYOU = 1. The outer WHERE is an inner join, so
        ' T rows without a TANAKAN entry are dropped.
        mstrSQL_From1 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TJAN,0) AS TKJAN " & VBCRLF
        mstrSQL_From1 = mstrSQL_From1 & "    FROM TANAKAN S " & VBCRLF
        mstrSQL_From1 = mstrSQL_From1 & "   WHERE S.KAISYA = " & gintIni会社 & VBCRLF
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TENPO  = " & gintIni店舗 & VBCRLF
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TNMTNO = " & gintIni端末 & VBCRLF
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TYOU   = 1 " & VBCRLF
        mstrSQL_From1 = mstrSQL_From1 & " ) R " & VBCRLF

        mstrSQL_From1 = mstrSQL_From1 & " WHERE T.TTTENPO = R.TKTENPO AND T.TTJAN = R.TKJAN " & VBCRLF

        ' mstrSQL_Group was set to empty at the start, so it holds text only if a helper assigned
        ' it in between.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From1 & mstrSQL_Group
    End Sub

    ''' <summary>
    ''' Adds the outer SUM columns over T with the alias mstr取得 plus mstr明細, using the same item
    ''' mapping as subSIDO_Item: 1, 2, 3, 14 and 15.
    ''' </summary>
    Private Sub subSIDO_HEAD_TJ1(ByVal int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subSIDO_HEAD_TJ1
        'Description    ：
        '-----------------------------------------------------------------------------------------
        Dim i As Integer
        Dim w_str取得 As String
        Dim w_str As String

        w_str取得 = mstr取得(int取得)

        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag Then
                w_str = w_str取得 & mstr明細(i)    'add 2011/02/18
                Select Case i

                    '2011/04/09 add start
                    Case 1       '-----個数------------------------
                        mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TKOSU   ,0 )) AS " & w_str
                    Case 2      '-----金額------------------------
                        mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TDKEI   ,0 )) AS " & w_str
                    Case 3      '-----売価------------------------
                        mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TUKEI   ,0 )) AS " & w_str
                        '2011/04/09 add end

                    Case 4      '-----定価------------------------
                    Case 5      '-----消費税額------------------------
                    Case 6      '-----値引き額------------------------
                    Case 7      '-----定価GP------------------------
                    Case 8      '-----消費税額GP------------------------
                    Case 9      '-----値引き額GP------------------------
                    Case 10      '-----GP金額------------------------
                    Case 14      '-----予_金額----------------------
                        mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TDKEIS  ,0 )) AS " & w_str
                    Case 15      '-----予_売価----------------------
                        '2014/05/26 Start-----
                        mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TUKEIS  ,0 )) AS " & w_str
                        '2014/05/26 End-----

                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Adds the inner, unsummed columns under fixed names (TKOSU, TDKEI, TUKEI, TDKEIS, TUKEIS),
    ''' which subSIDO_HEAD_TJ1 refers to through T.
    ''' </summary>
    Private Sub subSIDO_ITEM_TJ1(ByVal int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subSIDO_ITEM_TJ1
        'Description    ：
        '-----------------------------------------------------------------------------------------
        Dim i As Integer


        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag Then
                Select Case i

                    '2011/04/09 add start
                    Case 1       '-----個数------------------------
                        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.KOSU   ,0 ) AS TKOSU "
                    Case 2      '-----金額------------------------
                        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DKEI   ,0 ) AS TDKEI "
                    Case 3      '-----売価------------------------
                        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UKEI   ,0 ) AS TUKEI "
                        '2011/04/09 add end

                    Case 4      '-----定価------------------------
                    Case 5      '-----消費税額------------------------
                    Case 6      '-----値引き額------------------------
                    Case 7      '-----定価GP------------------------
                    Case 8      '-----消費税額GP------------------------
                    Case 9      '-----値引き額GP------------------------
                    Case 10      '-----GP金額------------------------
                    Case 14      '-----予_金額----------------------
                        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DKEIS  ,0 ) AS TDKEIS "
                    Case 15      '-----予_売価----------------------
                        '2014/05/26 Start-----
                        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UKEIS  ,0 ) AS TUKEIS "
                        '2014/05/26 End -----

                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Applies the same KUBN filter as the non-TJ branch for kinds 59 and 60, appended to the inner
    ''' WHERE after the date bound.
    ''' </summary>
    Private Sub subSIDO_ITEM_TJ2(ByVal int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subSIDO_ITEM_TJ2
        'Description    ：
        '-----------------------------------------------------------------------------------------

        Select Case int取得
            Case 59
                mstrSQL_Item = mstrSQL_Item & " AND A.KUBN IN ( 1, 2, 3, 4 ) "
            Case 60
                mstrSQL_Item = mstrSQL_Item & " AND A.KUBN IN ( 11, 12, 51 ) "
        End Select

    End Sub

    ''' <summary>
    ''' Builds the purchase query for kinds 13 to 16 from SITZM. It has no ZAIDY join and no KUBN
    ''' filter, and it finishes with subSIIRE_Where instead of subSSIIRE_Where.
    ''' </summary>
    Private Sub subMake_SQL_SIIRE(int取得 As Integer)
        '-----------------------------------------------------------------------------------------
        'Name           ：subMake_SQL_SIIRE
        'Description    ：
        '
        '-----------------------------------------------------------------------------------------
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Head = mstrSQL_Head & gParaヒント(6).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  SITZM A "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        '----　 修正　2015/11/10　-----
        If Not gblnKaisya_FT Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E    'add 2010/03/15
        End If
        '----　 修正　2015/11/10　-----

        mstrSQL_Group = ""
        Call subTable_Chk_Clear()
        ' As in the movement builder, gintBaraType 0 keeps MKUBN 0 and 1, and any other value
        ' keeps 0 and 2.
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else                    'add 2010/04/12
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If



        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        If gblnTanaFlag Then
            Call Sub部門条件追加()
        ElseIf gblnTanaJanFlag Then
            Call Sub商品条件追加()
        End If

        Call subSIIRE_基本()

        Call subSIIRE_Item(int取得)
        Call subSIIRE_Where()
        ' The fragments are joined in the same order as in the other flat builders, so
        ' subSIIRE_Item's leading commas and subSIIRE_Where's conditions must fit that order.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

End Class
