Option Strict Off
Option Explicit On

Partial Public Class mFrm集計明細会社DD
	Inherits System.Windows.Forms.Form
	'=========================================================================================
	'　処理概要：集計項目（売上データ）の種別書きを行う
	'=========================================================================================
	Private Sub subURIAGE_Where()
		Dim i As Integer
		' Hold the packed date-and-time bounds that only the C_時間帯 case builds.
		Dim lng開始, lng終了 As Long
		
		' Entries are visited in index order, so fragments appear in that order. Every fragment
		' starts with AND, so mstrSQL_Where must already hold a leading condition before this
		' runs. The time-band entry can add two conditions; every other entry adds at most one.
		For i = 1 To C_基本
			' Runs whenever the time-band entry is grouped (intGroup other than 99), even if it is
			' not filtered. It ties each sale's UTIME to a band row from alias F.
			If gPara基本(i).intGroup <> 99 And i = C_時間帯 Then    'UPD 09/19
				mstrSQL_Where = mstrSQL_Where & "  AND  A.UTIME  BETWEEN F.EVALUE1 AND F.EVALUE2 "
				' The time-band helper is called only while slot 4 is False.
				If blnTable(4) = False Then
					subTimeZone_Add()
				End If
			End If
			If gPara基本(i).blnWhereFlag = True Then
				Select Case i
					Case C_日付
						' While entry 2 (C_時間) is filtered, no plain date condition is added;
						' entry 2 itself adds nothing here (only C_時間帯 builds a combined
						' date and time range).
						If gPara基本(C_時間).blnWhereFlag = False Then
							' Equal bounds give an exact match; for example, lngFrom = lngTo = 5
							' writes "AND A.DDATE = 5".
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE = " & CStr(gPara基本(i).lngFrom)
							Else
								' A pair from 0 up to 99999999 or more is treated as the whole
								' range and writes nothing. Any other pair becomes BETWEEN; for
								' example, 3 and 7 give "A.DDATE BETWEEN 3 AND 7". Most later
								' cases follow this pattern with their own upper sentinel.
								If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999999) = False Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
								End If
							End If
						End If
					Case C_時間帯
						' Without a date filter, the time band adds no range here, only the band
						' join.
						If gPara基本(C_日付).blnWhereFlag = True Then
							' Date and time are packed into one number, so the BETWEEN spans days
							' as a single range. For example, date value 5 with time 123000 gives
							' 5123000. lng開始 and lng終了 are Long, so an 8-digit date times 1000000
							' stays within range.
							lng開始 = gPara基本(C_日付).lngFrom * 1000000 + gPara基本(i).lngFrom
							lng終了 = gPara基本(C_日付).lngTo * 1000000 + gPara基本(i).lngTo
							mstrSQL_Where = mstrSQL_Where & "  AND  (A.DDATE * 1000000) + A.UTIME  BETWEEN " & CStr(lng開始) & " AND " & CStr(lng終了)
						End If
					Case C_TENPO
						' With the free flag on, mstrWhereInTenpo is appended right after the
						' column name, so it must be a complete comparison fragment. lngFrom and
						' lngTo are then ignored.
						If mblnTenpoFree = True Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  " & mstrWhereInTenpo
						Else
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & CStr(gPara基本(i).lngFrom)
							Else
								' Because the test is >=, both 0 to 99999 and 0 to 100000 count as
								' the full range.
								If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999) = False Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
								End If
							End If
						End If
					Case C_CLASS
						' For joined columns, the full-range test comes first and the empty Then
						' branch is the skip, so a full range requests no join and adds no
						' condition.
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999 Then    '99999 ADD 2004/10/19
						Else
							' C.GRUP needs both helpers. Each is called only while its blnTable
							' slot is False, so a slot already set by an earlier entry skips the
							' call.
							If blnTable(1) = False Then subBUMON_Add()
							If blnTable(2) = False Then subBUNRI_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								' NVL turns a NULL group into 0, so a single value of 0 also
								' matches rows that have no group.
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_BUMON
						' Same shape as C_CLASS but on alias B, with 9999 as the full-range
						' sentinel and only the BUMON helper needed.
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999 Then
						Else
							If blnTable(1) = False Then subBUMON_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_SIKIRI1
						' This entry filters the sales row's own A.BUMON. C_BUMON, by contrast,
						' filters the joined B.GRUP.
						If mblnBumonFree = True Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON  " & mstrWhereInBumon
						Else
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & CStr(gPara基本(i).lngFrom)
							Else
								If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999) = False Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
								End If
							End If
						End If
					Case C_SIIRE
						If mblnSiireFree = True Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE " & mstrWhereInSiire
						Else
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE = " & CStr(gPara基本(i).lngFrom)
							Else
								' Full range for suppliers is 0 to 999999.
								If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 999999) = False Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.SIIRE BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
								End If
							End If
						End If
					Case C_MAKER
						If mblnMakerFree = True Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
						Else
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & CStr(gPara基本(i).lngFrom)
							Else
								' Full range for makers is 0 to 999999999.
								If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 999999999) = False Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
								End If
							End If
						End If
					Case C_SKBN
						' Columns on alias D require subSYOHN_Add, called only while slot 3 is
						' False and only when the range is not full.
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999 Then
						Else
							If blnTable(3) = False Then subSYOHN_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_川商コード
						' This entry filters A.JAN. The 13-digit sentinel still fits in Long, so
						' the comparison does not overflow.
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999999999999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_TANCD
						' Filters the sales row's A.TANTO. C_TANNM further down filters the joined
						' D.TANTO instead.
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999999999999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.TANTO BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_KYAKU
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999999999999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KYAKU BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_KYKSO
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO = " & CStr(gPara基本(i).lngFrom)
						Else
							' Full range for KYKSO is 0 to 999.
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KYKSO BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_SYUKYUUBUNN
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99 Then
						Else
							If blnTable(3) = False Then subSYOHN_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SYUKYU , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_報奨区分
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999 Then
						Else
							If blnTable(3) = False Then subSYOHN_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_TANABAN
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999999 Then
						Else
							If blnTable(3) = False Then subSYOHN_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					' C_NEBIKI and C_NYUURYOKU have empty branches, so a set filter flag on them
					' adds nothing here.
					Case C_NEBIKI
					Case C_NYUURYOKU
					Case C_ITAKU
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK = " & CStr(gPara基本(i).lngFrom)
						Else
							' ITAK uses a single-digit range, so 0 to 9 or more means all values.
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.ITAK BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_REGNO
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.REGNO BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					' C_KIGYOU has an empty branch and writes no condition.
					Case C_KIGYOU
					Case C_CHIKU
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999 Then
						Else
							' Columns on alias G require subKMF_Add, called only while slot 5 is
							' False.
							If blnTable(5) = False Then subKMF_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.CHIKU , 0) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.CHIKU , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_TYMD
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999999 Then
						Else
							If blnTable(5) = False Then subKMF_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.TYMD , 0) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.TYMD , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_RANK
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99 Then
						Else
							If blnTable(5) = False Then subKMF_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.RANK , 0) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(G.RANK , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_ZIP
						' Full range for postal codes is 0 to 9999999.
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999999 Then
						Else
							If blnTable(5) = False Then subKMF_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								' Hyphens are stripped and the text is turned into a number before
								' comparing; for example, '123-4567' compares as 1234567. A NULL
								' code becomes 0.
								mstrSQL_Where = mstrSQL_Where & "  AND NVL(TO_NUMBER(REPLACE(G.ZIPCD,'-','')),0) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND NVL(TO_NUMBER(REPLACE(G.ZIPCD,'-','')),0) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_HINBAN
						' Codes are compared exactly as held, without trimming. Each single quote
						' is doubled so it stays inside the SQL literal; for example, O'B is
						' written as O''B.
						If gstrHINBANFrom = gstrHINBANTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & Replace(gstrHINBANFrom, "'", "''") & "'"
						Else
							' Only a From of a single space together with a To of fifteen z's
							' counts as the full range and writes nothing.
							If gstrHINBANFrom = " " And gstrHINBANTo = "zzzzzzzzzzzzzzz" Then
							Else
								mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  BETWEEN '" & Replace(gstrHINBANFrom, "'", "''") & "' AND '" & Replace(gstrHINBANTo, "'", "''") & "'"
							End If
						End If
					Case C_COLOR
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_SSIZE
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_KISETU
						If mblnKisetuFree = True Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
						Else
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & CStr(gPara基本(i).lngFrom)
							Else
								If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999) = False Then
									mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
								End If
							End If
						End If
					Case C_HINKUBN2
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99 Then
						Else
							If blnTable(3) = False Then subSYOHN_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					' C_ONE_OAI_DATA has an empty branch and writes no condition.
					Case C_ONE_OAI_DATA
					Case C_COLORNM
						' Both bounds are trimmed before comparing, so "RED " and "RED" select the
						' exact-match form.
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
					Case C_SSIZENM
						If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
							mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & Replace(gstrSIZENMFrom.Trim, "'", "''") & "'"
						Else
							' Handled like the color name above, with its own sentinel pair and
							' the same one-space lower bound.
							If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
							Else
								mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & Replace(gstrSIZENMFrom.Trim.PadRight(1), "'", "''") & "' AND '" & Replace(gstrSIZENMTo.Trim, "'", "''") & "'"
							End If
						End If
					Case C_TANNM
						' The full-range check uses the 13-digit sentinel, as the sales-row code
						' columns do.
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 9999999999999 Then
						Else
							If blnTable(3) = False Then subSYOHN_Add()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_SSDATE
						' Unlike most D columns, this case requests the product join before the
						' full-range test. The join is therefore added even when no condition
						' follows; the same holds for C_出荷日 and C_入り数.
						If blnTable(3) = False Then subSYOHN_Add()
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_TENGRUP
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 999 Then
						Else
							If blnTable(7) = False Then Call subTENPO_ADD()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_GYOUSYU
						' Full range for business type is 0 to 999, as for store group.
						If gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 999 Then
						Else
							If blnTable(7) = False Then Call subTENPO_ADD()
							If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & CStr(gPara基本(i).lngFrom)
							Else
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_出荷日     '2007/01/31    Accessデータと同じに
						If blnTable(3) = False Then subSYOHN_Add()
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							' Uses the same product-join-first order as C_SSDATE, filtering
							' D.KDATE with an 8-digit sentinel.
							mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.KDATE , 0 ) = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.KDATE , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					Case C_入り数
						If blnTable(3) = False Then subSYOHN_Add()
						If gPara基本(i).lngFrom = gPara基本(i).lngTo Then
							' Filters D.IRISUU; full range is 0 to 99999999.
							mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.IRISUU , 0 ) = " & CStr(gPara基本(i).lngFrom)
						Else
							If (gPara基本(i).lngFrom = 0 And gPara基本(i).lngTo >= 99999999) = False Then
								mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.IRISUU , 0 ) BETWEEN " & CStr(gPara基本(i).lngFrom) & " AND " & CStr(gPara基本(i).lngTo)
							End If
						End If
					' Indexes without a case of their own add nothing.
					Case Else
				End Select
			End If
		Next 
		'↑UPD 06/01/25 すべてのデータ取得（年月集計で指定がない場合も処理する）

		'****ＪＭ特売用****
		If gblnBumonZkubnNot2 = True Then
			' Excludes rows whose B.ZKUBN is 2. Through NVL, a NULL ZKUBN becomes 0, so those rows
			' are kept.
			If blnTable(1) = False Then subBUMON_Add()
			mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
		End If
		If gblnNEBIKI_Only = True Then
			' Keeps only rows with a nonzero A.NEBK. A NULL value becomes 0 and is therefore
			' excluded.
			mstrSQL_Where = mstrSQL_Where & "  AND NVL(A.NEBK , 0 ) != 0 "
		End If
	End Sub
End Class
