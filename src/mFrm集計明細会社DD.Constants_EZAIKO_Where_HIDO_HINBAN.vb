' Builds Oracle SQL text in the form's shared string fields for two queries: a stock-movement
' query over IDOTZ and a product-number listing over HINBAN. It also holds a WHERE-condition
' builder driven by the gPara基本 selection items. subMake_SQL_HIDO and subMake_SQL_HINBAN each
' reset mstrSQL and its fragments (head, item list, FROM, WHERE, GROUP). They call a column
' builder (subHIDO_Item or subHINBAN_Item) and a condition builder, then concatenate the fragments
' into mstrSQL. subEZAIKO_Where only appends ' AND …' terms, so mstrSQL_Where must already hold a
' WHERE head before it runs. Joined aliases B, C and D are requested through the sub…_Add calls,
' each guarded by its blnTable flag.
Imports clsZAIDY
Imports clsKMF
Imports clsSNAME
Imports clsCommDB

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Named gPara基本 slots. C_顧客 and C_KYAKU below both name index 12, and C_客層 and C_KYKSO both
    ''' name 13, so either name reaches the same slot.
    ''' </summary>
    Private Const C_顧客 As Integer = 12                '
    Private Const C_客層 As Integer = 13                '
    Private Const C_酒級 As Integer = 14                '
    Private Const C_予１ As Integer = 15                '
    ''' <summary>
    ''' C_端末番号 shares index 17 with C_NEBIKI, and C_時間帯 shares 18 with C_NYUURYOKU.
    ''' </summary>
    Private Const C_端末番号 As Integer = 17            '
    Private Const C_時間帯 As Integer = 18              '
    ''' <summary>
    ''' Upper bound of the subEZAIKO_Where loop: every gPara基本 index from 1 to 50 is visited, so the
    ''' array must reach index 50.
    ''' </summary>
    Private Const C_基本 As Integer = 50          'ALL↑

    ' gPara基本 indexes of the basic items that subURIAGE_Where selects on.
    Private Const C_TENPO As Integer = 3            '店舗
    Private Const C_CLASS As Integer = 4            '分類
    Private Const C_BUMON As Integer = 5            'ライン
    Private Const C_SIKIRI1 As Integer = 6          '部門
    Private Const C_SIIRE As Integer = 7            '仕入先
    Private Const C_MAKER As Integer = 8            'メーカー
    Private Const C_SKBN As Integer = 9             '品種
    Private Const C_川商コード As Integer = 10      '商品
    Private Const C_TANCD As Integer = 11           '担当
    Private Const C_KYAKU As Integer = 12           '顧客
    Private Const C_KYKSO As Integer = 13           '客層
    Private Const C_SYUKYUUBUNN As Integer = 14     '酒級
    Private Const C_報奨区分 As Integer = 15        '報奨区分
    Private Const C_TANABAN As Integer = 16         '棚番
    Private Const C_NEBIKI As Integer = 17          '値引
    Private Const C_NYUURYOKU As Integer = 18       '入力
    Private Const C_ITAKU As Integer = 19           '委託区分
    Private Const C_REGNO As Integer = 20           'レジ番号
    Private Const C_KIGYOU As Integer = 21          '企業
    Private Const C_CHIKU As Integer = 22           '地区
    Private Const C_TYMD As Integer = 23            '取引日
    Private Const C_RANK As Integer = 24            'ランク
    Private Const C_ZIP As Integer = 25             '郵便番号
    ''' <summary>
    ''' subEZAIKO_Where tests the literal Case 26 for this item, and subMake_SQL_HINBAN uses this
    ''' constant to pick the HINBAN column alias from mstr基本, so the two need the same value.
    ''' </summary>
    Private Const C_HINBAN As Integer = 26          '品番
    Private Const C_COLOR As Integer = 27           'カラーNO
    Private Const C_SSIZE As Integer = 28           'サイズNO
    Private Const C_KISETU As Integer = 29          '季節
    Private Const C_HINKUBN2 As Integer = 30        '品番区分
    Private Const C_ONE_OAI_DATA As Integer = 31    '業態
    ''' <summary>
    ''' Matches Case 32 and Case 33 in subEZAIKO_Where, which filter A.COLOR and A.SSIZE from the
    ''' gstrCOLORNM and gstrSIZENM strings rather than from lngFrom/lngTo.
    ''' </summary>
    Private Const C_COLORNM As Integer = 32         'カラー名
    Private Const C_SSIZENM As Integer = 33         'サイズ名
    Private Const C_TANNM As Integer = 34           '商品担当者
    Private Const C_SSDATE As Integer = 35          '販売日付
    Private Const C_TENGRUP As Integer = 36         '店舗グループ
    Private Const C_GYOUSYU As Integer = 37         '業態コード
    Private Const C_出荷日 As Integer = 44          '出荷日
    Private Const C_入り数 As Integer = 45          '入数

    '-----------抽出条件作成---2008.4..09-----------
    '機能：売上抽出条件（項目名は先頭に表を表す英字を課す）を元にＳＱＬＷｈｅｒｅを完成させる.
    '詳細：セットされた　抽出条件を元にＳＱＬ文中 Ｗｈｅｒｅに続く条件文を作成.
    '   キーはクラス基本項目の blnＷｈｅｒｅフラグ.  抽出がないならフラグもない.
    '   抽出条件が意味を持つ為には[from から to ］がセットされていることが必要.
    '　　※品番等はキー（lngFrom ）が空白文字（クラス箱のIntFromを転用）.
    Private Sub subEZAIKO_Where()
        ' Each flagged item adds at most one condition. The usual rule: a FreeWhere flag appends
        ' the column plus the prepared IN text; lngFrom = lngTo gives equality; lngFrom 0 with
        ' lngTo at or above the item's top value gives no condition; anything else gives BETWEEN.
        ' Example: TENPO 100 and 200 appends '  AND  A.TENPO  BETWEEN 100 AND 200', while 0 and
        ' 99999 appends nothing.
        Dim intIndex As Integer
        For intIndex = 1 To C_基本                    '抽出条件数.
            With gPara基本(intIndex)
                ' Items without blnWhereFlag add nothing, whatever their From/To values hold.
                If .blnWhereFlag = True Then            '抽出項目（フラグあり） の時 
                    ' VB Select Case does not fall through. A Case line with no body, such as 2,
                    ' 11 to 14 or 17 to 25, adds no condition, and only index 15 emits the REPOT
                    ' test.
                    Select Case intIndex

                        Case 1                          '-- 日付 ---------------------------------
                            ' A single date is used only when item 2 (the period) is not flagged,
                            ' and that day is taken from lngTo, not lngFrom.
                            If gPara基本(2).blnWhereFlag = True Then GoTo EXIT_001    '期間指定がある場合
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE = " & .lngTo
EXIT_001:
                            '--end--

                        Case 2
                            '--日付で期間指定がある場合はIntKubnに  1（バラ）or 2（バラ展開外）or 3（棚卸在庫）がセットされている ---------
                            '   同じ条件の入力行の抽出条件は fromをセットし 各項目毎に１回の処理とする
                            '   (期間指定がある場合例（バラ）0～10： '-10'をセット   (期間指定がない場合  '1'をセット)

                        Case 3                          '-- 店 ----------------------------------- 
                            If mblnTenpoFree = True Then     'FreeWhereで入力があった場合
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
                            ' Equality is checked before the full-range test, so 0 to 0 gives
                            ' 'A.TENPO = 0' rather than being dropped.
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                            ElseIf .lngFrom = 0 And .lngTo >= 99999 Then
                                '範囲指定
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                '--end--
                            End If
                        Case 4                          '-- 部門（グループ）--------------------
                            ' A full range exits before any join is requested, so no table is
                            ' added for an unused filter. Alias C needs both subBUMON_Add and
                            ' subBUNRI_Add, each called only while its blnTable flag is False.
                            If .lngFrom = 0 And .lngTo >= 9999 Then Exit Select
                            If blnTable(1) = False Then Call subBUMON_Add()
                            If blnTable(2) = False Then Call subBUNRI_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                            End If

                        Case 5                          '-- ブランド --------------------------
                            ' Same pattern on alias B, which needs only the subBUMON_Add call.
                            If .lngFrom = 0 And .lngTo >= 9999 Then Exit Select
                            If blnTable(1) = False Then Call subBUMON_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                '--end--
                            End If

                        Case 6                          '-- 部門コード --------------------------
                            ' Text from FreeWhere takes precedence over From/To. mstrWhereInBumon
                            ' is appended unchanged after the column name.
                            If mblnBumonFree = True Then 'FreeWhereで入力があった場合
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & .lngFrom
                            ElseIf .lngFrom = 0 And .lngTo >= 9999 Then
                                '範囲指定
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & .lngFrom & " AND " & .lngTo
                                '--end--
                            End If
                        Case 7                          '-- 仕入先コード ------------------------
                            If mblnSiireFree = True Then 'FreeWhereで入力があった場合
                                ' The FreeWhere and range branches both request alias D through
                                ' subSYOHN_Add. The full-range branch (0 to 999999 or more) adds
                                ' neither the table nor a condition.
                                If blnTable(3) = False Then Call subSYOHN_Add()
                                mstrSQL_Where = mstrSQL_Where & "  AND  D.SIIRE " & mstrWhereInSiire
                            ElseIf .lngFrom = 0 And .lngTo >= 999999 Then
                            Else
                                If blnTable(3) = False Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SIIRE, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SIIRE, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                    '--end--
                                End If
                            End If

                        Case 8                          '-- メーカー ------------------------
                            'ISMAKER.MAKERSはvarchar型なのでFreeWhere+IN方式となる
                            If mblnMakerFree = True Then 'FreeWhereで入力があった場合
                                If blnTable(3) = False Then Call subSYOHN_Add()
                                mstrSQL_Where = mstrSQL_Where & "  AND  D.MAKER " & mstrWhereInMaker
                            ' Full range for the maker is 0 to 999999999 or more. In that case no
                            ' table and no condition are added.
                            ElseIf .lngFrom = 0 And .lngTo >= 999999999 Then
                            Else
                                If blnTable(3) = False Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.MAKER, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.MAKER, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                    '--end--
                                End If
                            End If

                        Case 9                          '-- 商品課コード -------------------
                            ' Filters D.CLASS, with NVL counting a missing class as 0. A range
                            ' that includes 0 therefore also matches such rows.
                            If .lngFrom = 0 And .lngTo >= 9999 Then Exit Select
                            If blnTable(3) = False Then Call subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                '--end--
                            End If

                        Case 10                         '-- ＪＡＮ ------------------------------
                            ' Equality is tested first, so 0 to 0 filters A.JAN = 0. The range is
                            ' skipped only when lngTo reaches the long literal in the inner test.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                    '範囲指定
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & .lngFrom & " AND " & .lngTo
                                    '--end--
                                End If
                            End If
                        Case 11                         '-- 担当 --------------------
                        Case 12                         '-- 顧客 --------------------
                        Case 13                         '-- 客層 --------------------
                        Case 14                         '-- 酒級 --------------------
                        Case 15                         '-- 予１ --------------------
                            ' Reached only for index 15, because cases 11 to 14 above end at their
                            ' own Case line.
                            If .lngFrom = 0 And .lngTo >= 9999 Then Exit Select
                            If blnTable(3) = False Then Call subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0) = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                '--end--
                            End If
                        Case 16                         '-- 棚番号 ------------------------
                            ' Filters D.TANABAN. The top value for skipping is 99999999, and alias
                            ' D is requested only when a condition will be written.
                            If .lngFrom = 0 And .lngTo >= 99999999 Then Exit Select
                            If blnTable(3) = False Then Call subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & .lngFrom
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                '--end--
                            End If
                        Case 17                         '-- 端末番号 ------------------------
                        Case 18                         '-- 時間帯 --------------------
                        Case 19                         '-- 予５ --------------------
                        Case 20                         '-- 品種　-------------------------------
                        Case 21                         '-- 色顔 2--------------------------
                        Case 22                         '-- サイズ --------------------------
                        Case 23                         '-- チェーン店コード
                        Case 24

                        Case 25                         '-- チェーン店コード ---------------------------------
                        Case 26                         '-- 品番   -------------------------------
                            ' The product number uses the global strings gstrHINBANFrom and
                            ' gstrHINBANTo, not lngFrom/lngTo. Both are trimmed and single quotes
                            ' are doubled, so O'X is embedded as 'O''X'. A blank lower bound with
                            ' fifteen 'z' characters as the upper bound counts as the full range
                            ' and adds nothing.
                            If gstrHINBANFrom.Trim = gstrHINBANTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & gstrHINBANFrom.Trim.Replace("'", "''") & "'"
                            ElseIf gstrHINBANFrom.Trim = "" And gstrHINBANTo.Trim = "zzzzzzzzzzzzzzz" Then
                                '範囲指定
                            Else
                                ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                mstrSQL_Where = mstrSQL_Where & " AND " & _
                                            " A.HINBAN " & _
                                                " BETWEEN '" & gstrHINBANFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & _
                                                        gstrHINBANTo.Trim.Replace("'", "''") & "'"
                                '--end--
                            End If
                        Case 27                         '-- 色コード -------------------------
                            ' Same equality-first order as JAN, so 0 to 0 becomes 'A.COLONO = 0'.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                    '範囲指定

                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & .lngFrom & " AND " & .lngTo
                                    '--end--
                                End If
                            End If
                        Case 28                         '-- サイズ -------------------------
                            If .lngFrom = .lngTo Then
                                ' Size number follows the colour-number rule: equality first, then
                                ' full range 0 to 9999 or more skipped, otherwise BETWEEN.
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                    '範囲指定

                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & .lngFrom & " AND " & .lngTo
                                    '--end--
                                End If
                            End If
                        Case 29                         '-- 季節コード -----------------------
                            ' Season follows the TENPO order: FreeWhere text, then equality, then
                            ' the full-range skip, then BETWEEN.
                            If mblnKisetuFree = True Then   'FreeWhereで入力があった場合
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                            ElseIf .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
                            ElseIf .lngFrom = 0 And .lngTo >= 9999 Then
                                '範囲指定
                            Else
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
                                '--end--
                            End If
                        Case 30 '-- 品種　-------------------------------
                        Case 31 '-- 品種　-------------------------------
                        Case 32                         '-- 色顔 ---------------------------
                            ' Colour-name filter. Here the full range is blank to ten 'z'
                            ' characters, and a blank lower bound is padded to one space as in
                            ' Case 26.
                            If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
                            ElseIf gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                                '範囲指定
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND " & _
                                            " A.COLOR " & _
                                                " BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & _
                                                        gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
                                '--end--
                            End If
                        Case 33                         '-- サイズ --------------------------
                            ' Size-name filter with the same quoting, padding and ten-'z'
                            ' full-range rule as the colour name.
                            If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
                            ElseIf gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                                '範囲指定
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND " & _
                                            " A.SSIZE " & _
                                                " BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & _
                                                        gstrSIZENMTo.Trim.Replace("'", "''") & "'"
                                '--end--
                            End If
                    End Select
                End If
            End With
        Next intIndex

        '2009/10/22 mstrSQL_Where に下記を追加.語句 'を A. に変更して展開
        If gblnBumonZkubnNot2 = True Then '部門Ｍ.雑区分<>2 であることが指定された場合.
            ' Runs after the item loop, independent of any blnWhereFlag. NVL maps a missing
            ' B.ZKUBN to 0, so such rows pass the != 2 test.
            If blnTable(1) = False Then Call subBUMON_Add() 'From 句に M_BUMON を追加.
            mstrSQL_Where = mstrSQL_Where & "  AND  " & _
                                            "NVL(B.ZKUBN , 0 ) !=  2 "
        End If

    End Sub

    '売上集計用出力項目作成日変更処理関数.
    Private Sub subMake_SQL_HIDO(ByVal int取得 As Integer)

        ' Produces a UNION ALL of two movement queries that split IDOTZ rows per shop and JAN
        ' around gintTanaDate, using the latest TNATZ count date Z.ZSDATE. Half 0 covers pairs
        ' counted after gintTanaDate, and half 1 covers pairs last counted on or before it. The
        ' columns from subHIDO_Item carry a minus in half 0 and none in half 1.
        mstrSQL = ""                                   'ＳＱＬ文 取得条件毎.

        '---------------------------------------------------------------------
        '**************************************************
        'From 句毎履歴状態第１ﾙｰﾌﾟ
        '***************************************************

        '--add 09/02/18---------------------------start---

        mstrSQL_From0 = " , ( SELECT " & _
                    "NVL(Y.TENPO ,0) AS ZTENPO ," & _
                    "NVL(Y.JAN   ,0) AS ZJAN   ," & _
                    "MAX(NVL(Y.SDATE ,0)) AS ZSDATE " & _
                    " FROM TNATZ Y "
        mstrSQL_From0_A = ""

        '2010/03/04 条件にKUBN追加 ==================
        If gblnTanaJanFlag = True Or gblnTanaFlag = True Then
            ' With either tana flag set, Sub部門条件追加_A or Sub商品条件追加_A runs, and
            ' mstrSQL_From5/mstrSQL_Where5 sit between 'FROM TNATZ Y' and this text, so it
            ' continues with AND. Otherwise this text opens the WHERE itself.
            mstrSQL_From0_A = mstrSQL_From0_A & "   AND " & _
                "Y.KAISYA = " & gintIni会社 & _
                " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
        Else
            mstrSQL_From0_A = mstrSQL_From0_A & " Where " & _
                "Y.KAISYA = " & gintIni会社 & _
                " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
        End If

        '2010/03/04 条件にKUBN追加 ==================
        '09/06/29 END---------------------------end---

        mstrSQL_From0_A = mstrSQL_From0_A & " AND Y.KUBN = 1 "

        ' Grouping by shop and JAN gives one Z row per pair. This HAVING (> gintTanaDate) is the
        ' complement of the one in mstrSQL_From1_A (<=), and NVL removes NULLs, so each pair falls
        ' into one half only.
        mstrSQL_From0_A = mstrSQL_From0_A & " GROUP BY " & _
                "Y.TENPO , " & _
                "Y.JAN  "

        mstrSQL_From0_A = mstrSQL_From0_A & " HAVING " & _
                "MAX(NVL(Y.SDATE ,0)) > " & gintTanaDate & " ) Z "

        ' Same subquery for half 1. Only the HAVING comparison differs from mstrSQL_From0_A.
        mstrSQL_From1 = " , ( SELECT " & _
                    "NVL(Y.TENPO ,0) AS ZTENPO ," & _
                    "NVL(Y.JAN   ,0) AS ZJAN   ," & _
                    "MAX(NVL(Y.SDATE ,0)) AS ZSDATE " & _
                    " FROM TNATZ Y "
        mstrSQL_From1_A = ""

        '2010/03/04 条件にKUBN追加 ==================
        If gblnTanaJanFlag = True Or gblnTanaFlag = True Then
            mstrSQL_From1_A = mstrSQL_From1_A & "   AND " & _
                " Y.KAISYA = " & gintIni会社 & _
                " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
        Else
            mstrSQL_From1_A = mstrSQL_From1_A & " Where " & _
                " Y.KAISYA = " & gintIni会社 & _
                " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
        End If
        '2010/03/04 条件にKUBN追加 ==================

        mstrSQL_From1_A = mstrSQL_From1_A & " AND Y.KUBN = 1 "

        mstrSQL_From1_A = mstrSQL_From1_A & " GROUP BY " & _
                "Y.TENPO , " & _
                "Y.JAN  "

        mstrSQL_From1_A = mstrSQL_From1_A & " HAVING " & _
                "MAX(NVL(Y.SDATE ,0)) <= " & gintTanaDate & " ) Z "

        ' Date windows per half: half 0 keeps DDATE after gintTanaDate up to and including
        ' Z.ZSDATE, and half 1 keeps DDATE after Z.ZSDATE up to and including gintTanaDate.
        ' Example: with gintTanaDate 500 and ZSDATE 520, half 0 takes 501 to 520 and negates them.
        ' With ZSDATE 480, half 1 takes 481 to 500 and adds them.
        mstrSQL_Where0 = " AND " & " A.DDATE > " & gintTanaDate & " AND A.DDATE <= Z.ZSDATE "
        mstrSQL_Where1 = " AND A.DDATE > Z.ZSDATE" & " AND " & " A.DDATE <= " & gintTanaDate

        '先頭共通.
        mstrSQL_Head = " SELECT "
        '項目のフィールド区間指定（最終切り文字を含まない）
        mstrSQL_Head = mstrSQL_Head + gParaヒント(8).strHinto

        mstrSQL_Item0 = ""
        mstrSQL_Item1 = ""

        '移動
        mstrSQL_From = " FROM  IDOTZ A "
        ' Shared by both halves, together with the join to Z on shop and JAN. Any condition later
        ' appended to mstrSQL_Where therefore applies to both SELECTs.
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0" & _
                    "    AND  A.TENPO  = Z.ZTENPO " & _
                    " AND  A.JAN = Z.ZJAN "


        mstrSQL_Group = ""

        '売上表、取得用基本Ｔｂｌ
        Call subTable_Chk_Clear()

        'バラ/ケース区分
        If gintBaraType = 0 Then
            ' gintBaraType 0 keeps MKUBN 0 and 1, and any other value keeps 0 and 2.
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        '在庫
        Select Case int取得
            ' Only 61 and 62 add a KUBN filter. Any other int取得 leaves KUBN unrestricted.
            Case 61
                mstrSQL_Where = mstrSQL_Where & " AND A.KUBN IN ( 1, 2, 3, 4 ) "
            Case 62
                mstrSQL_Where = mstrSQL_Where & " AND A.KUBN IN ( 11, 12, 51 ) "
        End Select

        ' Cleared here so text from an earlier run is not concatenated again. When neither tana
        ' flag is set, both stay empty.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        '条件：棚卸分は印字対象外（指定あればＳＱＬ文投入）
        If gblnTanaFlag = True Then
            Call Sub部門条件追加_A()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加_A()
        End If

        ' Runs before subHIDO_Item appends the per-item columns, and subHSIIRE_Where runs after
        ' it, before the fragments are joined.
        Call subSIIRE_基本()        '仕入先単価出力の為の合計項目の挿入

        '第二ステップ(指定項目作成(ヒント無)).
        Call subHIDO_Item(int取得)       '指定項目作成（ヒント無し）

        '第三ステップ(指定条件作成).
        Call subHSIIRE_Where()           '仕入先が指定されている場合の処理.

        ' Both halves share the head, mstrSQL_From, mstrSQL_From5/mstrSQL_Where5 and
        ' mstrSQL_Where. They differ only in item list, Z subquery and date window. UNION ALL
        ' keeps identical rows from the two halves. The two item lists must have the same column
        ' count, which subHIDO_Item keeps by appending to both together.
        mstrSQL = mstrSQL_Head & _
                  mstrSQL_Item0 & _
                  mstrSQL_From & _
                  mstrSQL_From0 & _
                  mstrSQL_From5 & _
                  mstrSQL_Where5 & _
                  mstrSQL_From0_A & _
                  mstrSQL_Where & _
                  mstrSQL_Where0 & _
                  mstrSQL_Group & _
                  " UNION ALL " & _
                  mstrSQL_Head & _
                  mstrSQL_Item1 & _
                  mstrSQL_From & _
                  mstrSQL_From1 & _
                  mstrSQL_From5 & _
                  mstrSQL_Where5 & _
                  mstrSQL_From1_A & _
                  mstrSQL_Where & _
                  mstrSQL_Where1 & _
                  mstrSQL_Group

        '---------------------------------------------------------------------

    End Sub

    '売上スタンダード用出力項目作成処理関数.
    Private Sub subHIDO_Item(ByVal int取得 As Integer)
        Dim intIndex As Integer                         '項目配列参照に使用.
        ' mstr取得 supplies the period-name prefix. For example, with '当日分' and a detail name of
        ' '個数', the alias becomes 当日分個数.
        Dim str取得 As String = mstr取得(int取得)       '取得期間名（"当日分"等）の設定.
        Dim strItem As String                           '項目名　登録用変数.

        ' Each flagged detail index adds one column to both half lists. Every column text starts
        ' with a comma, so it relies on the select list already holding a column before it.
        For intIndex = 1 To C_明細                        '１項目最大１列.
            '取得するか <= フラグチェック
            If gPara明細(intIndex).blnGetFlag = True Then
                '頭に期間名をセットする.
                strItem = str取得 + mstr明細(intIndex)
                ' Only indexes 1, 2, 3, 14 and 15 produce columns. The other Case lines have no
                ' body, so a flagged item there adds nothing.
                Select Case intIndex
                    Case 1                              '-- 個数 ------------------------
                        ' Example: flagged item 1 adds ' ,- SUM(NVL(A.KOSU ,0 )) AS <alias>' to
                        ' half 0 and the same sum without the minus to half 1. NVL counts a
                        ' missing KOSU as 0.
                        mstrSQL_Item0 = mstrSQL_Item0 + " ,- SUM(NVL(A.KOSU   ,0 )) AS " & strItem
                        mstrSQL_Item1 = mstrSQL_Item1 + " ,  SUM(NVL(A.KOSU   ,0 )) AS " & strItem
                    Case 2                              '-- 入庫個数 ------------------------
                        mstrSQL_Item0 = mstrSQL_Item0 + " ,- SUM(NVL(A.DKEI   ,0 )) AS " & strItem
                        mstrSQL_Item1 = mstrSQL_Item1 + " ,  SUM(NVL(A.DKEI   ,0 )) AS " & strItem
                    Case 3                              '-- 移動入庫 ------------------------
                        mstrSQL_Item0 = mstrSQL_Item0 + " ,- SUM(NVL(A.UKEI   ,0 )) AS " & strItem
                        mstrSQL_Item1 = mstrSQL_Item1 + " ,  SUM(NVL(A.UKEI   ,0 )) AS " & strItem

                    Case 4
                    Case 5
                    Case 6
                    Case 7                              '-- 原単価 --------------------------
                    Case 8
                    Case 9
                    Case 10
                    Case 11
                    Case 12
                    Case 13
                    Case 14                             '-- 粗売上 --------------------------
                        mstrSQL_Item0 = mstrSQL_Item0 + " ,- SUM(NVL(A.DKEIS   ,0 )) AS " & strItem
                        mstrSQL_Item1 = mstrSQL_Item1 + " ,  SUM(NVL(A.DKEIS   ,0 )) AS " & strItem

                    Case 15                              '-- 粗売上 --------------------------
                        mstrSQL_Item0 = mstrSQL_Item0 + " ,- SUM(NVL(A.UKEIS   ,0 )) AS " & strItem
                        mstrSQL_Item1 = mstrSQL_Item1 + " ,  SUM(NVL(A.UKEIS   ,0 )) AS " & strItem

                    Case 16
                    Case 17
                    Case 18
                    Case 19
                    Case 20

                End Select
            End If
        Next intIndex

    End Sub


    '売上集計用出力項目作成処理関数.
    '2006/08/23 品番集計月報への変更機（月間取得5分析と統一化）    
    Private Sub subMake_SQL_HINBAN(ByVal int取得 As Integer)

        ' Builds a single SELECT over HINBAN A for the company. MAKER and HINBAN come first, then
        ' the columns from subHINBAN_Item, then the conditions from subHINBAN_Where.
        mstrSQL = ""                                   'ＳＱＬ文 取得条件毎.

        '---------------------------------------------------------------------
        '先頭 共通 M_MAKER  メーカーＭ
        mstrSQL_Head = " SELECT "
        'メーカー
        mstrSQL_Head = mstrSQL_Head + " " & _
                    " NVL(A.MAKER  ,0 ) AS " & _
                    " " & mstr基本(C_メー)
        ' A missing HINBAN is returned as one space, not NULL. Its alias comes from
        ' mstr基本(C_HINBAN).
        mstrSQL_Head = mstrSQL_Head + " ,NVL(A.HINBAN ,' ' ) AS " & _
                    " " & mstr基本(C_HINBAN)

        'Else想定外の処理の為（念のため）！（分析区分範囲がFromＴｏの場合そんな項目はないのだが）
        mstrSQL_Item = " " 'FROM 画面にて作成.品番Ｍ

        mstrSQL_From = " FROM  HINBAN  A "
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        ' The KAISYA filter opens the WHERE, so later conditions can be appended as AND terms.
        mstrSQL_Where = " WHERE  A.KAISYA = " & gintIni会社

        '---------------------------------------------------------------------

        mstrSQL_Group = " " 'Group By 画面にて作成.
        Call subTable_Chk_Clear()      '売上表、取得用基本Ｔｂｌ

        '第二ステップ(指定項目作成(ヒント無)).
        Call subHINBAN_Item(int取得)       '指定項目作成（ヒント無し）

        '第三ステップ(指定条件作成).
        Call subHINBAN_Where()        '品番の条件あり.

        ' The order differs from subMake_SQL_HIDO: mstrSQL_Where comes before mstrSQL_Where5 here,
        ' and there is no UNION or Z subquery.
        mstrSQL = mstrSQL_Head & _
              mstrSQL_Item & _
              mstrSQL_From & _
              mstrSQL_From5 & _
              mstrSQL_Where & _
              mstrSQL_Where5 & _
              mstrSQL_Group

    End Sub

    '売上スタンダード用出力項目作成処理関数.
    Private Sub subHINBAN_Item(ByVal int取得 As Integer)
        Dim intIndex As Integer                         '項目配列参照に使用.
        Dim str取得 As String = mstr取得(int取得)       '取得期間名（"当日分"等）の設定.
        Dim strItem As String                           '項目名　登録用変数

        ' Adds a column only for flagged indexes 1, 2 and 20. Case 3 through 19 have no body, and
        ' VB does not fall into Case 20 from them. Each column starts with a comma and follows the
        ' two fixed columns in mstrSQL_Head.
        For intIndex = 1 To C_明細                        '１項目最大１列.
            '取得するか <= フラグチェック
            If gPara明細(intIndex).blnGetFlag = True Then
                '頭に期間名をセットする.
                strItem = str取得 + mstr明細(intIndex)
                Select Case intIndex

                    Case 1                              '  日付 品番M  Itemの場合保留（別扱いにて）
                        ' NVL maps a missing ITEM to 0, and MAKER in Case 2 likewise. The NM
                        ' column in Case 20 uses a single space instead.
                        mstrSQL_Item = mstrSQL_Item & _
                                    " ,NVL(A.ITEM  ,0 ) AS " & strItem

                    Case 2                              '-- メーカー ------------------------
                        mstrSQL_Item = mstrSQL_Item & _
                                    " ,NVL(A.MAKER  ,0 ) AS " & strItem

                    Case 3
                    Case 4
                    Case 5
                    Case 6

                    Case 7 '-- 売数 ------------------------
                    Case 8
                    Case 9
                    Case 10
                    Case 11 '-- 予5 ------------------------
                    Case 12 '-- 粗益変更 --
                    Case 13 '-- 値差変更 --
                    Case 14
                    Case 15 '-- 値差変更 --
                    Case 16
                    Case 17
                    Case 18
                    Case 19
                    Case 20
                        mstrSQL_Item = mstrSQL_Item & _
                                    " ,NVL(A.NM     ,' ' ) AS " & strItem

                End Select
            End If
        Next intIndex

    End Sub


End Class
