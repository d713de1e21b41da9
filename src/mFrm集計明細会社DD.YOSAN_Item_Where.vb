Option Strict Off
Option Explicit On

Imports clsCommDB
Imports clsKMF

Partial Public Class mFrm集計明細会社DD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Builds the SELECT column list for budget data. For each detail entry flagged by blnGetFlag,
	''' it appends one summed column to mstrSQL_Item. Every piece starts with a comma, so
	''' mstrSQL_Item must already hold at least one column before this runs.
	''' </summary>
	Private Sub subYOSAN_Item(ByVal int取得 As Integer)
		'予算項目設定取得
		
		Dim int明細 As Integer
		Dim str項目 As String
		Dim str列名 As String
		
		' Each column alias is the prefix chosen by int取得 followed by the detail's own suffix from
		' mstr明細, so the same detail gets a different alias under each int取得.
		str項目 = mstr取得(int取得)
		
		
		For int明細 = 1 To C_明細
			If gPara明細(int明細).blnGetFlag = True Then
				str列名 = str項目 & mstr明細(int明細)
				' Details 1, 3, 6 and 9, and any number above 14, add no column even when flagged.
				Select Case int明細
					Case 1
					Case 2
						' NVL turns each null into 0 before summing. Under Oracle, a group whose
						' values are all null then sums to 0 rather than NULL.
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.SIIRE  ,0 )) AS " & str列名
					Case 3
					Case 4
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.URIAGE ,0 )) AS " & str列名
					Case 5
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.ZAIKO  ,0 )) AS " & str列名
					Case 6
					Case 7
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.ARARI  ,0 )) AS " & str列名
					Case 8
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.ARITU  ,0 )) AS " & str列名
					Case 9
					Case 10
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.URIAGE1 ,0 )) AS " & str列名
					Case 11
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.SIIRE1  ,0 )) AS " & str列名
					Case 12
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.ARARI1  ,0 )) AS " & str列名
					Case 13
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.ZAIKO1  ,0 )) AS " & str列名
					Case 14
						mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.ARITU1  ,0 )) AS " & str列名
					Case Else
				End Select
				
				
			End If
		Next int明細
		
	End Sub
	''' <summary>
	''' Picks the condition builder for int取得. Only 27, 28, 29, 30 and 38 append anything; any other
	''' value leaves mstrSQL_Where unchanged. Each builder writes a different A.KUBN value (1 to 5),
	''' which keeps its rows apart from the others.
	''' </summary>
	Private Sub subYOSAN_Where(ByVal int取得 As Integer)
		'予算項目設定条件
		
		Select Case int取得
			Case 27 '予算(粗利益)[月別対比]
				subYOSAN_Where_27()
			Case 28 '予算(粗利益)[月別対比:月別対比]
				subYOSAN_Where_28()
			Case 29 '予算(粗利益)[部門別対比:部門ｺｰﾄﾞ別]
				subYOSAN_Where_29()
			Case 30 '予算(粗利益)[商品:商品別]
				subYOSAN_Where_30()
			Case 38 '予算(粗利益)[仕入先別]
				subYOSAN_Where_38()
		End Select
	End Sub
	
	''' <summary>
	''' Adds the KUBN 1 conditions. Among the basic entries flagged by blnWhereFlag, only 1 (YMD), 3
	''' (TENPO), 6 (CD) and 29 (KISETU) produce SQL; the other listed cases add nothing.
	''' </summary>
	Private Sub subYOSAN_Where_27()
		
		Dim int基本 As Integer
		
		' The KUBN filter is appended before the loop and without any test, so even with no entry
		' flagged the result is limited to KUBN 1 rows.
		mstrSQL_Where = mstrSQL_Where & " AND  A.KUBN = 1 "
		
		' Entries are visited in index order, so conditions appear in mstrSQL_Where in that order.
		' Each is joined by AND onto text mstrSQL_Where already holds.
		For int基本 = 1 To C_基本
			With gPara基本(int基本)
				If .blnWhereFlag = True Then
					Select Case int基本
						Case 1 '年月日
							' Equal bounds give an equality test; for example From 5, To 5 gives
							' "A.YMD = 5". From 0 with To at or above 99999999 counts as
							' unfiltered and adds nothing; From 0, To 12345 gives "BETWEEN 0 AND
							' 12345".
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.YMD = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 99999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.YMD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 2 '予備２
						Case 3 '店コード
							' In free-selection mode mstrWhereInTenpo supplies all the condition
							' text after the column, and From and To are ignored.
							If mblnTenpoFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 99999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						Case 4 '予備３
						Case 5 '勘定科目
						Case 6 '内訳
							' Here A.CD counts as unfiltered when To reaches 9999. The CD entries
							' in the other builders use larger bounds (999999 or 9999999999999).
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.CD = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 9999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.CD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 7 '部門分類
						Case 8 '仕入先分類
						Case 9 '販売先分類
						Case 10 'グループ分類
						Case 11 '商品分類
						Case 12 '商品
						Case 13 '規格
						Case 14 '予備１１
						Case 15 '予備１２
						Case 16 '品番分類
						Case 17
						Case 18
						Case 19
						Case 20
						Case 21
						Case 22
						Case 23
						Case 24
						Case 25
						Case 26
						Case 27
						Case 28
						Case 29 '季節
							If mblnKisetuFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 9999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
					End Select
				End If
			End With
		Next int基本
		
	End Sub
	
	''' <summary>
	''' Adds the KUBN 2 conditions. Entries 1 (YMD), 3 (TENPO), 7 (CD), 29 (KISETU) and 31
	''' (H.CYOUAI) produce SQL. Entry 31 is the only one in this builder that needs an extra table.
	''' </summary>
	Private Sub subYOSAN_Where_28()
		
		Dim int基本項目 As Integer
		
		mstrSQL_Where = mstrSQL_Where & " AND  A.KUBN = 2 "
		
		For int基本項目 = 1 To C_基本
			With gPara基本(int基本項目)
				If .blnWhereFlag = True Then
					Select Case int基本項目
						Case 1 '年月
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & " AND  A.YMD = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 99999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & " AND  A.YMD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						' Empty cases such as this add no condition, with the same effect as
						' leaving them out of the Select.
						Case 2 '調整月数
						Case 3 '店コード
							If mblnTenpoFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & " AND  A.TENPO = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 99999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & " AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						Case 4
						Case 5
						Case 6
						Case 7 '内訳
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & " AND  A.CD = " & .lngFrom
							Else
								' Unlike builder 27, CD here is unfiltered only when To reaches
								' 999999.
								If .lngFrom = 0 And .lngTo >= 999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & " AND  A.CD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 8
						Case 9
						Case 10
						Case 11
						Case 12
						Case 13
						Case 29 '季節区分
							If mblnKisetuFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 9999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						' H.CYOUAI needs table H, joined through subSIIRE_ADD_YOSAN only while
						' blnTable(6) is False.
						Case 31
							' The join is made before the range is tested, so a full range (From
							' 0, To at or above 999999) still adds the join but no condition.
							If blnTable(6) = False Then
								Call subSIIRE_ADD_YOSAN()
							End If
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & " AND  H.CYOUAI = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & " AND  H.CYOUAI BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
					End Select
				End If
			End With
		Next 
		
	End Sub
	
	''' <summary>
	''' Adds the KUBN 3 conditions. Entries 1 (YMD), 3 (TENPO), 11 (CD) and 29 (KISETU) produce SQL;
	''' all other entries are ignored.
	''' </summary>
	Private Sub subYOSAN_Where_29()
		
		Dim int基本項目 As Integer
		
		mstrSQL_Where = mstrSQL_Where & " AND  A.KUBN = 3 "
		
		For int基本項目 = 1 To C_基本
			With gPara基本(int基本項目)
				If .blnWhereFlag = True Then
					Select Case int基本項目
						Case 1 '年月日
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & " AND  A.YMD = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 99999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & " AND  A.YMD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 2 '予備２
						Case 3 '店コード
							If mblnTenpoFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & " AND  A.TENPO = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 99999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & " AND  A.TENPO BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						Case 4 '予備３
						Case 5 '予備４
						Case 6 '予備５
						Case 7 '予備６
						Case 8 '予備７
						Case 9 '予備８
						Case 10 '予備９
						Case 11 '部門コード
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.CD = " & .lngFrom
							Else
								' The unfiltered bound 9999999999999 is beyond the Integer range,
								' so this relies on lngFrom and lngTo holding Long values.
								If .lngFrom = 0 And .lngTo >= 9999999999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.CD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 12 '予備10
						Case 13 '予備11
						Case 14 '予備12
						Case 15 '予備13
						Case 16 '予備14
						Case 17
						Case 18
						Case 19
						Case 20
						Case 21
						Case 22
						Case 23
						Case 24
						Case 25
						Case 26
						Case 27
						Case 28
						Case 29 '季節区分
							If mblnKisetuFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 9999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
					End Select
				End If
			End With
		Next int基本項目
		
	End Sub
	
	Private Sub subYOSAN_Where_30()
		'予算(粗利益関連)[商品:商品別]
		
		Dim int基本項目 As Integer
		
		mstrSQL_Where = mstrSQL_Where & " AND  A.KUBN = 4 "
		
		For int基本項目 = 1 To C_基本
			With gPara基本(int基本項目)
				If .blnWhereFlag = True Then
					Select Case int基本項目
						Case 1 '年月日
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & " AND  A.YMD = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 99999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & " AND  A.YMD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 2 '予備２
						Case 3 '店コード
							If mblnTenpoFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & " AND  A.TENPO = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 99999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & " AND  A.TENPO BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						Case 4 '予備３
						Case 5 '勘定科目
						Case 6 '予備５
						Case 7 '商品分類
						Case 8 '予備７
						Case 9 '予備８
						Case 10 '予備９
						Case 11 'ｸﾞﾙｰﾌﾟｺｰﾄﾞ
						Case 12 '予備１０
						Case 13 '予備１１
						Case 14 '予備１２
						Case 15 '予備１３
						Case 16 '品番分類
						Case 17 '予備１５
						Case 18 '予備１６
						Case 19 '予備１７
						Case 20 '予備１８
						Case 21 '予備１９
						Case 22 '予備２０
						Case 23 '予備２１
						Case 24 '予備２２
						Case 25 '予備２３
						Case 26 '予備２４
						Case 27 '予備２５
						Case 28 '予備２６
						Case 29 '季節区分
							If mblnKisetuFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 9999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						Case 30
						Case 31
						Case 32
						Case 33
						Case 34
						Case 35
						Case 36 'Ｇ
							' This test is the negation of the full-range test used elsewhere. For
							' example, From 0, To 999 skips both the join and the condition, while
							' From 0, To 50 adds the join and "BETWEEN 0 AND 50".
							If .lngFrom <> 0 Or .lngTo < 999 Then
								If blnTable(7) = False Then
									Call subTENPO_ADD()
								End If
								If .lngFrom = .lngTo Then
									' NVL makes a null I.GRUP compare as 0, so such rows are kept
									' only when the range includes 0.
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 37 '業態コード
							If .lngFrom <> 0 Or .lngTo < 999 Then
								If blnTable(7) = False Then
									Call subTENPO_ADD()
								End If
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
					End Select
				End If
			End With
		Next int基本項目
		
	End Sub
	
	''' <summary>
	''' Adds the KUBN 5 conditions. Entries 1 (YMD), 3 (TENPO), 29 (KISETU) and 34 (CD) produce SQL.
	''' </summary>
	Private Sub subYOSAN_Where_38()
		'予算(粗利益)[棚卸月別:分類別]
		'予算▼(粗利益)[棚卸月別:分類別]
		
		Dim int基本項目 As Integer
		
		mstrSQL_Where = mstrSQL_Where & " AND  A.KUBN = 5 "
		
		For int基本項目 = 1 To C_基本
			With gPara基本(int基本項目)
				If .blnWhereFlag = True Then
					Select Case int基本項目
						Case 1 '年月日
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.YMD = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 99999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.YMD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 2 '予備２
						Case 3 '店コード
							If mblnTenpoFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 99999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						Case 4 '予備３
						Case 5 '予備４
						Case 6 '予備５
						Case 7 '予備６
						Case 8 '予備７
						Case 9 '予備８
						Case 10 '予備９
						Case 11 '予備１０
						Case 12 '予備１１
						Case 13 '予備１２
						Case 14 '予備１３
						Case 15 '予備１４
						Case 16 '予備１５
						Case 17 '予備１６
						Case 18 '予備１７
						Case 19 '予備１８
						Case 20 '予備１９
						Case 21 '予備２０
						Case 22 '予備２１
						Case 23 '予備２２
						Case 24 '予備２３
						Case 25 '予備２４
						Case 26 '予備２５
						Case 27 '予備２６
						Case 28 '予備２７
						Case 29 '季節区分
							If mblnKisetuFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
								Else
									If .lngFrom = 0 And .lngTo >= 9999 Then
									Else
										mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
						' The code range is held on entry 34 here, while the other builders read
						' CD from entries 6, 7 or 11.
						Case 34 '分類コード
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.CD = " & .lngFrom
							Else
								If .lngFrom = 0 And .lngTo >= 9999999999999 Then
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  A.CD BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
					End Select
				End If
			End With
		Next int基本項目
		
	End Sub
	
End Class
