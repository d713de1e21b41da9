' Builds, in form-level string pieces, the Oracle SELECT for the supplier, department and property
' stock totals, unless gblnTanaJanFlag sends the work to subMake_SQL_SSIIRE_TJ. subMake_SQL_SSIIRE
' sets the head, the FROM clause and the base WHERE clause. It then calls subSIIRE_基本,
' subSSIIRE_Item and subSSIIRE_Where, which append to the same mstrSQL_* fields, and joins the
' pieces into mstrSQL. subSSIIRE_Where turns each enabled gPara基本 row into an equality or BETWEEN
' filter. It calls the join helpers only while their blnTable flags are False, so the pieces are
' reset at the start of every build before these calls run.
Option Strict Off
Option Explicit On

Partial Public Class mFrm集計明細会社DD
	Inherits System.Windows.Forms.Form

	' *********************************************
	'     仕入先・部門・プロパティ
	' *********************************************
	
	Private Sub subMake_SQL_SSIIRE(ByVal int取得 As Integer)
		
		' When gblnTanaJanFlag is set, the whole build goes to subMake_SQL_SSIIRE_TJ and none of
		' the pieces below are touched here.
		If gblnTanaJanFlag = True Then
			
			subMake_SQL_SSIIRE_TJ(int取得)
		Else
			
			' The pieces are form fields shared with the helper subs, which only append to them,
			' so each one is reset or rebuilt before the helpers run.
			mstrSQL = ""
			mstrSQL_Head = " SELECT "
			' The optimizer hint text from gParaヒント(6) sits right after SELECT, and mstrSQL_Item
			' starts empty for the Item step to fill.
			mstrSQL_Head = mstrSQL_Head & gParaヒント(6).strHinto
			mstrSQL_Item = ""
			
			' *********************************************
			'     SQL From
			' *********************************************
			mstrSQL_From = " FROM  SITZM A "
			
			' Z comes from the ZAIDY rows for the configured company, store and terminal and is
			' cross joined with A. NVL turns null columns into 0, but if no ZAIDY row matches, Z
			' is empty and the query returns no rows. If several rows match, each contributes its
			' own store and start date.
			mstrSQL_From = mstrSQL_From & "  ,( SELECT NVL(X.TTENPO,0) AS TTENPO , NVL(X.STDATE,0) AS STDATE "
			mstrSQL_From = mstrSQL_From & "    FROM ZAIDY X "
			mstrSQL_From = mstrSQL_From & "   WHERE X.KAISYA = " & gintIni会社
			mstrSQL_From = mstrSQL_From & "     AND X.TENPO  = " & gintIni店舗
			mstrSQL_From = mstrSQL_From & "     AND X.TNMTNO = " & gintIni端末
			mstrSQL_From = mstrSQL_From & " ) Z "
			
			' *********************************************
			'     SQL Where
			' *********************************************
			mstrSQL_Where = " WHERE  A.DELDATE = 0 "
			' When gblnKaisya_FT is False, only the configured company is read. Otherwise the
			' range gintKaisya_S to gintKaisya_E is read inclusively, so 1 and 3 give companies 1,
			' 2 and 3.
			If gblnKaisya_FT = False Then
				mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
			Else
				mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
			End If
			
			' Each stock row is tied to the store in Z and counts only after Z.STDATE. Together
			' with the i = C_日付 bound in subSSIIRE_Where, this gives the date window (STDATE,
			' lngFrom], or (STDATE, lngFrom) when gPara基本(C_日付).blnWhereFlag is True.
			mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  =  Z.TTENPO "
			mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE >  Z.STDATE "
			
			mstrSQL_Group = ""
			
			' Runs before the Item and Where steps, which consult the blnTable flags before adding
			' joins.
			Call subTable_Chk_Clear()
			
			' A gintBaraType of 0 keeps MKUBN 0 and 1; any other value, such as 1 or 5, keeps
			' MKUBN 0 and 2.
			If gintBaraType = 0 Then
				mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
			Else
				mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
			End If
			
			' Cleared on each build so text left from an earlier call is not reused. In the final
			' text mstrSQL_From5 follows mstrSQL_From, and mstrSQL_Where5 follows mstrSQL_Where.
			mstrSQL_From5 = ""
			mstrSQL_Where5 = ""
			
			' gblnTanaFlag adds the department conditions through Sub部門条件追加 before the Item and
			' Where steps run.
			If gblnTanaFlag = True Then
				
				Call Sub部門条件追加()
				
			ElseIf gblnTanaJanFlag = True Then 
				
				Call Sub商品条件追加()
				
			End If
			
			' The order matters: these three steps append in turn, and every clause they add
			' begins with AND, so the base WHERE built above must already be in place.
			Call subSIIRE_基本()
			Call subSSIIRE_Item(int取得)
			Call subSSIIRE_Where()
			
			' The pieces are concatenated with nothing between them, so each one carries its own
			' leading space. mstrSQL_Group is empty on this path, so no GROUP BY is added.
			mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group
			
		End If
	End Sub
	
	' *********************************************
	'     仕入先・部門・プロパティ（Item編集）
	'**********************************************
	Private Sub subSSIIRE_Item(ByVal int取得 As Integer)
		' Each case adds a KUBN filter and then calls subItemS_通常 with the same code. Any value
		' other than 7, 8 or 9 adds neither a filter nor items.
		Select Case int取得
			Case 7 'Ｓ＿仕入先
				
				mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 4 "
				
				Call subItemS_通常(int取得)
				
			Case 8 'Ｓ＿部門
				
				' Department mode accepts four KUBN values (1, 2, 11 and 12), while supplier mode
				' takes 4 and property mode takes 3.
				mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 ,2, 11,12 ) "
				
				Call subItemS_通常(int取得)
				
			Case 9 'Ｓ＿プロ先
				
				mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 3 "
				
				Call subItemS_通常(int取得)
				
		End Select
	End Sub
	
	' *********************************************
	'     仕入先・部門・プロパティ（Where編集）
	' *********************************************
	Private Sub subSSIIRE_Where()
		' Walks every gPara基本 row from 1 to C_基本. A row adds a filter only when its blnWhereFlag
		' is True, apart from the date bound handled first.
		For i = 1 To C_基本 ' 110078
			With gPara基本(i)
				' The date bound is appended whenever i reaches C_日付, whatever the flag says; the
				' flag only chooses between < and <=.
				If i = C_日付 Then
					If .blnWhereFlag = True Then mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE  < " & .lngFrom
					If .blnWhereFlag = False Then mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE  <= " & .lngFrom
				End If
				
				' The common pattern below works like this: equal From and To give "= value".
				' Otherwise a BETWEEN is added, unless the pair covers the whole range (From 0 and
				' To at or above the field's maximum), in which case nothing is added. For
				' example, store 5 to 5 gives A.TENPO = 5, and 0 to 99999 gives no filter.
				If .blnWhereFlag = True Then
					Select Case i
						Case 2
							
						Case 3 'Ｗ＿店舗CD
							' With the free-input flag set, the prebuilt mstrWhereInTenpo text
							' goes straight after the column name, so it must carry its own
							' operator, and From and To are ignored. The department, supplier,
							' maker and season cases work the same way.
							If mblnTenpoFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
								Else
									If Not (.lngFrom = 0 And .lngTo >= 99999) Then
										mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
							
						Case 4 'Ｗ＿分類
							' For columns on joined tables the full-range check comes first, so
							' the joins are added only when a filter is really applied. NVL maps
							' rows with no match to 0, so a range starting at 0 keeps those rows.
							If .lngFrom = 0 And .lngTo >= 9999 Then
							Else
								' Calls subBUMON_Add and subBUNRI_Add, each only while its
								' blnTable flag is False.
								If blnTable(1) = False Then Call subBUMON_Add()
								If blnTable(2) = False Then Call subBUNRI_Add()
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 5 'Ｗ＿ライン
							If .lngFrom = 0 And .lngTo >= 9999 Then
							Else
								If blnTable(1) = False Then Call subBUMON_Add()
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
							
						Case 6 'Ｗ＿部門CD
							If mblnBumonFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & .lngFrom
								Else
									If Not (.lngFrom = 0 And .lngTo >= 9999) Then
										mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
							
						Case 7 'Ｗ＿仕入先ＣＤ
							If mblnSiireFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & .lngFrom
								Else
									If Not (.lngFrom = 0 And .lngTo >= 999999) Then
										mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
							
						Case 8 'Ｗ＿メーカーCD
							If mblnMakerFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & .lngFrom
								Else
									If Not (.lngFrom = 0 And .lngTo >= 999999999) Then
										mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
							
						Case 9 'Ｗ＿商品区分
							If .lngFrom = 0 And .lngTo >= 9999 Then
							Else
								If blnTable(3) = False Then Call subSYOHN_Add()
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 10 'Ｗ＿JANCD
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 11 'Ｗ＿商品発注担当者
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 12 '予備1
						Case 13 '予備2
						Case 14 'Ｗ＿種別コード
							
							' Unlike the other D columns, this case and cases 34 and 35 call
							' subSYOHN_Add without a full-range test first. The join is therefore
							' added even when the whole range is chosen.
							If blnTable(3) = False Then Call subSYOHN_Add()
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0) = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 99) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 15 'Ｗ＿都道府県コード
							If .lngFrom = 0 And .lngTo >= 9999 Then
							Else
								If blnTable(3) = False Then Call subSYOHN_Add()
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 16 'Ｗ＿棚番
							If .lngFrom = 0 And .lngTo >= 99999999 Then
							Else
								If blnTable(3) = False Then Call subSYOHN_Add()
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
							
						Case 17 'Ｗ＿価格・列幅
						Case 18 'Ｗ＿価格・行高さ
						Case 19
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 9) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
							
						Case 20 'Ｗ＿検索ID(4)
						Case 21
						Case 22
						Case 23
						Case 24
						Case 25 'Ｗ＿品番先頭
						Case 26 'Ｗ＿品番
							' The product number uses the string pair gstrHINBANFrom and
							' gstrHINBANTo rather than lngFrom and lngTo. Both ends are trimmed,
							' and single quotes are doubled inside the literal. A blank From with
							' fifteen z's as To counts as the whole range and adds nothing.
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
						Case 27
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 9999) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 28
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 9999) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 29 'Ｗ＿季節
							If mblnKisetuFree = True Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
								Else
									If Not (.lngFrom = 0 And .lngTo >= 9999) Then
										mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
							
						Case 30 'Ｗ＿品区分2
							If .lngFrom = 0 And .lngTo >= 99 Then
							Else
								If blnTable(3) = False Then Call subSYOHN_Add()
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
							
						Case 31 'Ｗ＿調整取引先
							' The adjustment partner reuses the supplier free-input flag and list,
							' so a supplier free list also filters CYOUAI when this row is
							' enabled.
							If mblnSiireFree Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI " & mstrWhereInSiire
							Else
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI = " & .lngFrom
								Else
									If Not (.lngFrom = 0 And .lngTo >= 999999) Then
										mstrSQL_Where = mstrSQL_Where & "  AND  A.CYOUAI BETWEEN " & .lngFrom & " AND " & .lngTo
									End If
								End If
							End If
							
						Case 32 'ｗ＿色名称
							
							' Color name follows the product-number rules, with ten z's as the
							' upper sentinel; size name below works the same way.
							If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
							Else
								If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
								Else
									mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
								End If
							End If
							
						Case 33 'ｗ＿サイズ名称
							
							If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
							Else
								If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
								Else
									mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrSIZENMTo.Trim.Replace("'", "''") & "'"
								End If
							End If
							
						Case 34 'Ｗ＿商品発注担当者②
							If blnTable(3) = False Then Call subSYOHN_Add()
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 9999999999999) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 35 'Ｗ＿班ＣＤ
							If blnTable(3) = False Then Call subSYOHN_Add()
							If .lngFrom = .lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & .lngFrom
							Else
								If Not (.lngFrom = 0 And .lngTo >= 99999999) Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
						Case 36 'Ｗ＿エリア
							' Area and business type filter on I, which is joined through
							' subTENPO_ADD while blnTable(7) is False. The full-range test comes
							' first, so 0 to 999 adds no join.
							If .lngFrom = 0 And .lngTo >= 999 Then
							Else
								If blnTable(7) = False Then Call subTENPO_ADD()
								If .lngFrom = .lngTo Then
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
								Else
									mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
								End If
							End If
							
						Case 37 'Ｗ＿業態
							If .lngFrom = 0 And .lngTo >= 999 Then
							Else
								If blnTable(7) = False Then Call subTENPO_ADD()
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
		
		'110078
		If gblnBumonZkubnNot2 = True Then
			
			' Runs after the loop, whatever the rows said. When gblnBumonZkubnNot2 is set, rows
			' whose B.ZKUBN is 2 are dropped, while NVL keeps rows with no match because they
			' count as 0.
			If blnTable(1) = False Then Call subBUMON_Add()
			mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
			
		End If
		
	End Sub
	
End Class
