' Builds the text of a sales summary query over table URTZM, using Oracle-style NVL and TO_NUMBER,
' and stores it in form-level string fields that are joined into mstrSQL at the end. The two entry
' builders reset the SELECT, FROM, WHERE and GROUP BY pieces. They add the deletion, company, KUBN
' and MKUBN filters and reset the join-tracking flags. Then they call the optional condition
' helpers, subURIAGE_基本 for grouping columns, an item builder for SUM columns, and
' subURIAGE_Where. The order matters: subTable_Chk_Clear must run before subURIAGE_基本, because the
' blnTable flags it resets decide whether a join is added.
Option Strict Off
Option Explicit On
Partial Public Class mFrm集計明細会社DD
	Inherits System.Windows.Forms.Form

	'-----------------------------------------------------------------------------------------
    '   SQL文の作成(TZ)
    '   引数  ：(I) int取得 : 取得区分（mstr取得の添字） 26
	'-----------------------------------------------------------------------------------------
    Private Sub subMake_SQL_TimeZone(ByVal int取得 As Integer)
		'SQL文を空にします。
		mstrSQL = ""

		'ê SELECT文作成 ====================================================================================================


		'￭ SELECT文を作成します。基本パラメーターを条件文に追加します。
		mstrSQL_Head = " SELECT "
		'￭ SUM関数部分を作成します。(ヒント項目を追加します。)
		mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto

		'ê FROM文作成 ====================================================================================================
        '「URTZM」（タイムゾーン別売上（日計）)をMainとします。基本はMainよりJoinします。
        mstrSQL_From = " FROM  URTZM A "

		'ê WHERE文作成 ===================================================================================================
		'￭ 削除処理 最初の抽出条件（必須）
		mstrSQL_Where = " WHERE  A.DELDATE = 0 "

		'￭ 特定の自社で抽出する時に抽出条件を追加します。
		If gblnKaisya_FT = False Then
			' Company codes are integers turned into text with CStr and spliced straight into the
			' SQL. The range form is an inclusive BETWEEN, so a start code greater than the end
			' code matches no rows.
			mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & CStr(gintIni会社)
		Else
			'複数会社集計
			mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & CStr(gintKaisya_S) & " AND " & CStr(gintKaisya_E)
		End If

		'ê GroupBy作成 ==================================================================================================
		mstrSQL_Group = ""

		'ê 基本項目部分作成 =====================================================================================================
		'￭ 結合済テーブルチェックをリセット
		Call subTable_Chk_Clear()

		'￭ 売上条件を追加します。
		mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "

        'バラ商品区分条件を追加します。 
        If gintBaraType = 0 Then  'バラ以外
            ' MKUBN 0 is kept in both branches. A gintBaraType of 0 adds 1, and any other value
            ' adds 2.
            mstrSQL_Where = mstrSQL_Where + " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where + " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        'ADD 2002/08/01 対象項目棚JANマスタ有りの時、売上データより検索して下記フロムを渡す。
        mstrSQL_From5 = ""
        ' Both pieces are concatenated into mstrSQL at the end, so they are cleared on every
        ' build. Without this, text left by a previous build would carry over when neither flag
        ' below is set.
        mstrSQL_Where5 = ""
        ' gblnTanaFlag takes precedence, so when both flags are true only Sub部門条件追加 runs.
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()    '棚卸有りを考慮(Call&呼ばれる先頭行の"End"の前で値を戻す。)
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加()    '棚卸JANマスターを考慮(Call&呼ばれる先頭行の"End"前で値を戻す。)
        End If
        'ADD END 2002/08/01

		'売上部分のSQL文を取得します。
		Call subURIAGE_基本()

		'項目部分のSQL文を取得します。
        Call subAllURIAGE_Item(int取得)

		'条件文に追加パラーメター条件を追加します。
		Call subURIAGE_Where()       '自社・部門・分類･日付 条件

		' SQL文の作成 ===============================================================================

		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & _
				  mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

	End Sub

	'-----------------------------------------------------------------------------------------
	'   SQL文の作成(URIAGE 売上分析用)
	'   引数  ：(I) int取得 : 取得区分（mstr取得の添字） 23〜25
	'-----------------------------------------------------------------------------------------
	Private Sub subMake_SQL_URIAGE(ByVal int取得 As Integer)
		'SQL文を空にします。
		mstrSQL = ""

		'ê SELECT文作成 ====================================================================================================

		'￭ SELECT文を作成します。基本パラメーターを条件文に追加します。
		mstrSQL_Head = " SELECT "
		'￭ SUM関数部分を作成します。(ヒント項目を追加します。)
		mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto

		'ê SELECT項目作成 ==================================================================================================
		' 条件に対して項目を編集
		mstrSQL_Item = ""

		'êFROM文作成 ====================================================================================================
		'￭「URTZM」（売上データ）をMainとします。通常の場合、Mainから各マスターリンクを引きます。
		mstrSQL_From = " FROM  URTZM A "

		'ê WHERE文作成 ===================================================================================================
		'￭ 削除処理 最初の抽出条件（必須）
		mstrSQL_Where = " WHERE  A.DELDATE = 0 "

		'￭ 特定の自社で抽出する時に抽出条件を追加します。
		If gblnKaisya_FT = False Then
			' Same company filter as the time-zone builder: one company from gintIni会社, or an
			' inclusive range when gblnKaisya_FT is true.
			mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & CStr(gintIni会社)
		Else
			'複数会社集計
			mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & CStr(gintKaisya_S) & " AND " & CStr(gintKaisya_E)
		End If

		'ê GroupBy作成 ==================================================================================================
		mstrSQL_Group = ""

		'ê 基本項目部分作成 =====================================================================================================
		'￭ 結合済テーブルチェックをリセット
		Call subTable_Chk_Clear()

		'￭ 売上条件を追加します。
		mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "

        'バラ商品区分条件を追加します。 
        If gintBaraType = 0 Then  'バラ以外
            ' As in the time-zone builder, MKUBN 0 always passes and the second value depends on
            ' whether gintBaraType is 0.
            mstrSQL_Where = mstrSQL_Where + " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where + " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        'ADD 2002/08/01 売上分析にて対象項目に棚JANマスタがある時、売上データより検索してO.P渡す。
        mstrSQL_From5 = ""
        ' Cleared here because the final concatenation always includes these two pieces, whether
        ' or not a helper below fills them.
        mstrSQL_Where5 = ""
        ' If both flags are set, only the department helper runs; the product helper is skipped.
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()    '棚卸有りを考慮(Call&呼ばれる先頭行の"End"の前で値を戻す。)
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加()    '棚卸JANマスターを考慮(Call&呼ばれる先頭行の"End"前で値を戻す。)
        End If
        'ADD END 2002/08/01

		'売上時点顧マスター存在有の時、売上データより検索して条件文追加。 2002/02/06
		If gblnKIKAKU_KMF = True Then
			' Runs after the shelf helpers and before subURIAGE_基本, and only in this builder; the
			' time-zone builder has no such step.
			Call Sub企画顧客条件追加()
		End If

		'売上部分のSQL文を取得します。
		Call subURIAGE_基本()

		'項目部分のSQL文を取得します。
		Call subURIAGE_Item(int取得)

		'条件文に追加パラーメター条件を追加します。
		Call subURIAGE_Where()

		' SQL文の作成 ===============================================================================
		mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & _
				  mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

	End Sub


	'-----------------------------------------------------------------------------------------
	'   売上文基本項目部分のSQL文作成
	'   引数  ：(I) なし
	'-----------------------------------------------------------------------------------------
	Private Sub subURIAGE_基本()

		Dim int基本カウント As Integer
		Dim int番号 As Integer

		' The loop covers mintGroup indexes 0 to mintGROUP_Max inclusive, so mintGroup needs
		' mintGROUP_Max + 1 elements. Each entry is an item number that picks one output column,
		' and columns appear in mintGroup order.
		For int基本カウント = 0 To mintGROUP_Max

			int番号 = mintGroup(int基本カウント)

			'初回
			' The first item gets no comma in the select list, so its column directly follows
			' the hint text already in the head.
			If int基本カウント > 0 Then    '2回目以降
				mstrSQL_Head = mstrSQL_Head + " , "
			End If

			Select Case int番号
				' These item numbers add no GROUP BY term (17, 31 and 38-45 select a constant 0; 47-50 select nothing), so no
				' separator is written to the GROUP BY list for them. A new item that adds a
				' group term must stay out of this list, and one that adds none must be put in
				' it, or the clause gets a stray or missing comma. The first item with a term
				' writes the GROUP BY keyword instead of a comma.
				Case 17, 31, 38, 39, 40, 41, 42, 43, 44, 45, 47, 48, 49, 50
				Case Else
					' Worked example with mintGroup = {1, 17, 3} and mstrSQL_Group starting empty.
					' Item 1 writes " GROUP BY  " then " A.DDATE ". Item 17 is in the no-term list
					' and writes nothing here. Item 3 writes " , " then " A.TENPO ".
					If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group + " , "
			End Select

			'￭ 項目・マスター結合をチェック
			Select Case int番号
				' Each case appends a select expression aliased by mstr基本(int番号) and, if it
				' groups, the matching GROUP BY term. Columns of alias A are grouped by the bare
				' column, which is enough because NVL of a grouped column is itself grouped.
				' Joined columns repeat the NVL expression in GROUP BY.
				Case 1  '売上日付

					mstrSQL_Head = mstrSQL_Head + " NVL(A.DDATE,  0 ) AS  " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.DDATE "

				Case 2  '売上時間

					mstrSQL_Head = mstrSQL_Head + " NVL(A.UTIME,  0 ) AS  " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.UTIME "

				Case 3  '店舗

					mstrSQL_Head = mstrSQL_Head + " NVL(A.TENPO,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.TENPO "

				Case 4  '部分類・・・GRUPマスター
					mstrSQL_Head = mstrSQL_Head + " NVL(C.GRUP,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(C.GRUP , 0) "
                    ' The blnTable slots record which joins were already added, so several items
                    ' reading the same table add its join only once. Slots used here are 1, 2, 3,
                    ' 4, 5 and 7. This depends on the caller having reset them with
                    ' subTable_Chk_Clear.
                    If blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If
					' Item 4 reads alias C and calls both the slot 1 and slot 2 helpers, slot 1
					' first; item 5 calls only the slot 1 helper.
					If blnTable(2) = False Then
                        Call subBUNRI_Add()
                    End If

				Case 5  '部門項目      
					mstrSQL_Head = mstrSQL_Head + " NVL(B.GRUP,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(B.GRUP , 0) "
                    If blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If

				Case 6  '部門
					mstrSQL_Head = mstrSQL_Head + " NVL(A.BUMON,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.BUMON "

				Case 7  '仕入先項目       
					mstrSQL_Head = mstrSQL_Head + " NVL(A.SIIRE,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.SIIRE "

				Case 8  'メーカー回収項目
					mstrSQL_Head = mstrSQL_Head + " NVL(A.MAKER,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.MAKER "

				Case 9  'クラス項目       
					mstrSQL_Head = mstrSQL_Head + " NVL(D.CLASS,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(D.CLASS ,0) "
                    ' Items 9, 14, 15, 16, 30, 34 and 35 read alias D and share the slot 3 helper,
                    ' so any mix of them adds that join once.
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

				Case 10  'JAN項目
					mstrSQL_Head = mstrSQL_Head + " NVL(A.JAN,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.JAN "

				Case 11  '担当者コード
					' This alias is written without AS, which SQL accepts the same as the other
					' cases.
					mstrSQL_Head = mstrSQL_Head + " NVL(A.TANTO,  0 )  " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.TANTO "

				Case 12  '顧客 
					mstrSQL_Head = mstrSQL_Head + " NVL(A.KYAKU,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.KYAKU "

				Case 13  '客層 
					mstrSQL_Head = mstrSQL_Head + " NVL(A.KYKSO,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.KYKSO "

				Case 14  '指定カテゴリー名
					mstrSQL_Head = mstrSQL_Head + " NVL(D.SYUKYU,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(D.SYUKYU ,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

				Case 15 'レポート分類名 
					mstrSQL_Head = mstrSQL_Head + " NVL(D.REPOT,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(D.REPOT ,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

				Case 16 '棚番コード 
					mstrSQL_Head = mstrSQL_Head + " NVL(D.TANABAN,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(D.TANABAN ,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

				Case 17  '付加売上負担区分
					' Selects a constant 0, which is why item 17 sits in the no-group list above.
					mstrSQL_Head = mstrSQL_Head + " 0 AS  " + mstr基本(int番号)

				Case 18  'タイムゾーン区分
					mstrSQL_Head = mstrSQL_Head + " NVL(F.ESUB,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(F.ESUB ,0) "
                    ' The time-zone item is the only one using slot 4 and alias F.
                    If blnTable(4) = False Then
                        Call subTimeZone_Add()
                    End If

				Case 19  '板区分
					mstrSQL_Head = mstrSQL_Head + " NVL(A.ITAK,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.ITAK "

				Case 20   'レジNo.
					mstrSQL_Head = mstrSQL_Head + " NVL(A.REGNO,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.REGNO "

				Case 21   '売上金額 
					' Grouping by the sale amount itself puts each distinct URKIN value on its own
					' result row.
					mstrSQL_Head = mstrSQL_Head + " NVL(A.URKIN,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.URKIN "

				Case 22   '顧客・地区
                    mstrSQL_Head = mstrSQL_Head + " NVL(G.CHIKU, 0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(G.CHIKU ,0) "
                    ' Items 22 to 25 read alias G and share slot 5, so they add a single join
                    ' between them.
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If

                Case 23    '顧客・誕生月日
                    mstrSQL_Head = mstrSQL_Head + " NVL(G.TYMD, 0 ) AS " + mstr基本(int番号)
                    mstrSQL_Group = mstrSQL_Group + " NVL(G.TYMD ,0) "
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If

				Case 24   '顧客・ランク
                    mstrSQL_Head = mstrSQL_Head + " NVL(G.RANK, 0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(G.RANK , 0) "
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If

				Case 25   '顧客・郵便番号
                    ' Hyphens are removed before TO_NUMBER. For example, '123-4567' becomes
                    ' 1234567, and a null postcode becomes 0. Any other non-digit character makes
                    ' TO_NUMBER fail when the query runs.
                    mstrSQL_Head = mstrSQL_Head + " NVL(TO_NUMBER(REPLACE(G.ZIPCD,'-','')),0) AS " + mstr基本(int番号)
                    mstrSQL_Group = mstrSQL_Group + " NVL(TO_NUMBER(REPLACE(G.ZIPCD,'-','')),0) "
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If

				Case 26    '品番
					' HINBAN is character data, so its null default is a single space rather than
					' 0; COLOR and SSIZE below do the same.
					mstrSQL_Head = mstrSQL_Head + " NVL(A.HINBAN,' ' ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.HINBAN "

				Case 27    'カラー
					mstrSQL_Head = mstrSQL_Head + " NVL(A.COLONO, 0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.COLONO "

				Case 28    'サイズ数字 
					mstrSQL_Head = mstrSQL_Head + " NVL(A.SIZENO, 0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.SIZENO "

				Case 29    '既設単品区分
					mstrSQL_Head = mstrSQL_Head + " NVL(A.KISETU, 0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.KISETU "

				Case 30    '品区分2
					mstrSQL_Head = mstrSQL_Head + " NVL(D.HINKUBN2, 0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(D.HINKUBN2 , 0)"
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

				Case 31    '_順位

					' Constant 0 with no group term, matching item 31's place in the no-group
					' list.
					mstrSQL_Head = mstrSQL_Head + " 0 AS  " + mstr基本(int番号)

				Case 32    'カラー名

					mstrSQL_Head = mstrSQL_Head + " NVL(A.COLOR,' ' ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.COLOR "

				Case 33    'サイズ名
					mstrSQL_Head = mstrSQL_Head + " NVL(A.SSIZE,' ' ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.SSIZE "

                Case 34    '単品項目・品番の担当者コード
                    mstrSQL_Head = mstrSQL_Head + " NVL(D.TANTO, 0 ) AS " + mstr基本(int番号)
                    mstrSQL_Group = mstrSQL_Group + " NVL(D.TANTO , 0)"
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 35    '単品項目・品番の商品集計日付 
                    mstrSQL_Head = mstrSQL_Head + " NVL(D.SSDATE,  0 ) AS " + mstr基本(int番号)
                    mstrSQL_Group = mstrSQL_Group + " NVL(D.SSDATE,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

				Case 36    '店舗・部門

					mstrSQL_Head = mstrSQL_Head + " NVL(I.GRUP,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(I.GRUP,0) "
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If

				Case 37    '店舗・業態

					mstrSQL_Head = mstrSQL_Head + " NVL(I.GYOUTAICD,  0 ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If

				Case 38 To 45

					' Items 38 to 45 all select a constant 0 under their own alias and add no
					' GROUP BY term.
					mstrSQL_Head = mstrSQL_Head + " 0 AS  " + mstr基本(int番号)

				Case 46    '会社CD

					' Company code is grouped, so a multi-company range run gives one row per
					' company for each other grouping.
					mstrSQL_Head = mstrSQL_Head + " NVL(A.KAISYA,0  ) AS " + mstr基本(int番号)
					mstrSQL_Group = mstrSQL_Group + " A.KAISYA "

			End Select
		Next

	End Sub

	'-----------------------------------------------------------------------------------------
	'   売上文固有項目項目部分のSQL文作成
	'   引数  ：(I) int取得 : 取得区分（mstr取得の添字） 23〜25
	'-----------------------------------------------------------------------------------------
	Private Sub subURIAGE_Item(ByVal int取得 As Integer)

		' These KUBN filters are ANDed with the earlier IN (1, 11, 2, 12). So 23 keeps kinds 1 and
		' 11, 24 keeps 2 and 12, and 25 keeps all four and builds discount columns instead. Any
		' other int取得 adds no filter and no columns.
		Select Case int取得

			Case 23  'データ・前年・計画
				' 売上不可扱い区分： '1:通常   11:通常不可扱い 2:返品 12:返品不可扱い
				mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN  IN ( 1 , 11 ) "
				Call subItemU_通常(int取得)

			Case 24  '返品
				mstrSQL_Where = mstrSQL_Where + "  AND A.KUBN  IN ( 2 , 12 ) "
				Call subItemU_通常(int取得)

			Case 25  '値引き
				Call subItemU_値引(int取得)

		End Select

	End Sub

	'-----------------------------------------------------------------------------------------
	'   売上文固有項目項目部分のSQL文作成(通常データ)
	'   引数  ：(I) int取得 : 取得区分（mstr取得の添字） 23/24/55
	'-----------------------------------------------------------------------------------------
	Private Sub subItemU_通常(ByVal int取得 As Integer)

		Dim int明細数 As Integer
		Dim str固有項目 As String

		'取得項目名を編集します。
		str固有項目 = mstr取得(int取得)

		' gPara明細 and mstr明細 are read at indexes 1 to C_明細, so both need at least C_明細 + 1 elements. Only
		' details 1 to 4, 12, 14 and 15 emit a column; other requested details add nothing.
		For int明細数 = 1 To C_明細

			If gPara明細(int明細数).blnGetFlag = True Then  '取得する場合

				'先頭に取得項目名を付加します。
				Dim str取得項目名 As String
				' The alias is the prefix mstr取得(int取得) followed by the detail suffix
				' mstr明細(int明細数). For example, int取得 23 with detail 1 gives mstr取得(23) &
				' mstr明細(1).
				str取得項目名 = str固有項目 & mstr明細(int明細数)

				Select Case int明細数

					Case 1  '_数量
						' Each SUM column begins with a comma because it follows the last grouping
						' column already in mstrSQL_Head.
						mstrSQL_Item = mstrSQL_Item + " ,SUM(NVL(A.KOSU   ,0 )) AS " & str取得項目名
					Case 2  '_伝票枚数
						mstrSQL_Item = mstrSQL_Item + " ,SUM(NVL(A.DKEI   ,0 )) AS " & str取得項目名
					Case 3  '_伝票金額
						mstrSQL_Item = mstrSQL_Item + " ,SUM(NVL(A.UKEI   ,0 )) AS " & str取得項目名
					Case 4  '__売上額
						mstrSQL_Item = mstrSQL_Item + " ,SUM(NVL(A.URKEI  ,0 )) AS " & str取得項目名
					Case 5  '_粗利額
					Case 6  '原単価
					Case 7  '小売金額
					Case 8  '粗利額
					Case 9  '_粗利率
					Case 10  '_客数
					Case 12  '_前年売上額
						' Details 12, 14 and 15 read the prior-year columns URKEIS, DKEIS and
						' UKEIS, so current and prior-year totals come from the same row set and
						' grouping.
						mstrSQL_Item = mstrSQL_Item + " ,SUM(NVL(A.URKEIS ,0 )) AS " & str取得項目名
					Case 14  '_前年伝票枚数
						mstrSQL_Item = mstrSQL_Item + " ,SUM(NVL(A.DKEIS  ,0 )) AS " & str取得項目名
					Case 15  '_前年売上点数
						mstrSQL_Item = mstrSQL_Item + " ,SUM(NVL(A.UKEIS  ,0 )) AS " & str取得項目名
					Case Else

				End Select
			End If
		Next

	End Sub

	'-----------------------------------------------------------------------------------------
	'   売上文固有項目項目部分のSQL文作成(値引きデータ)
	'   引数  ：(I) int取得 : 取得区分（mstr取得の添字） 25
	'-----------------------------------------------------------------------------------------
	Private Sub subItemU_値引(ByVal int取得 As Integer)

		Dim str固有項目 As String       '取得項目名
		Dim str取得項目名 As String      '代入変数

		' Only details 4 and 11 are checked. Any other requested detail adds no column for int取得
		' 25.
		str固有項目 = mstr取得(int取得)
		'￭ 値引き
		If gPara明細(4).blnGetFlag = True Then
			'先頭に取得項目名を付加します。
			str取得項目名 = str固有項目 & mstr明細(4)
			' The discount total NEBK is returned under detail 4's alias, the slot that carries
			' URKEI in subItemU_通常. The "+" before SUM is a unary plus and leaves the value
			' unchanged.
			mstrSQL_Item = mstrSQL_Item + " ,+" + "SUM(NVL(A.NEBK ,0 )) AS " & str取得項目名
		End If
		'￭ 値引
		If gPara明細(11).blnGetFlag = True Then
			'先頭に取得項目名を付加します。
			str取得項目名 = str固有項目 & mstr明細(11)
			' When detail slot 11 is requested, the same discount total is returned again
			' under that slot's alias.
			mstrSQL_Item = mstrSQL_Item + " ,+" + "SUM(NVL(A.NEBK ,0 )) AS " & str取得項目名
		End If

	End Sub

End Class
