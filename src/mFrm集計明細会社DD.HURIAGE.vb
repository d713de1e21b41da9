' Builds one Oracle SELECT over URTZM that nets sales movements against each store and JAN's
' latest TNATZ record, and leaves the text in mstrSQL. It is a UNION ALL of two branches that
' share the header, FROM, WHERE and GROUP parts held in module fields. Each branch joins its own
' TNATZ subquery Z and uses its own time filter and item list. subMake_SQL_HURIAGE fills the
' fields in order, then subHURIAGE_Item adds columns by int取得.
Option Strict Off
Option Explicit On

Imports clsCommDB
Imports clsZAIDY
Imports clsKMF
Imports clsSNAME
Imports Oracle.DataAccess.Client
Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

	
	Private Sub subMake_SQL_HURIAGE(ByVal int取得 As Integer)
		
		mstrSQL = ""
		' Z yields one row per TENPO and JAN, whose ZSDATETIME puts SDATE ahead of six time digits
		' so one number orders by date then time, e.g. SDATE 1 and STIME 235959 give 1235959,
		' below SDATE 2 and STIME 0 at 2000000.
		mstrSQL_From0 = " , ( SELECT NVL(Y.TENPO ,0) AS ZTENPO ,NVL(Y.JAN   ,0) AS ZJAN   ,MAX(NVL(Y.SDATE,0) * 1000000 + NVL(Y.STIME ,0)) AS ZSDATETIME " & " FROM TNATZ Y "
		mstrSQL_From0_A = ""
		' With either flag set the filter starts with AND, so it goes on from the mstrSQL_Where5
		' text placed before it in the final string; otherwise it opens its own WHERE.
		If gblnTanaJanFlag Or gblnTanaFlag Then 
			mstrSQL_From0_A = mstrSQL_From0_A & "   AND  Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
		Else
			mstrSQL_From0_A = mstrSQL_From0_A & " Where  Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND Y.TNAERR = 0"
		End If
		mstrSQL_From0_A = mstrSQL_From0_A & " AND Y.KUBN = 1 "
		mstrSQL_From0_A = mstrSQL_From0_A & " GROUP BY Y.TENPO , Y.JAN  "
		' Branch 0 keeps only pairs whose latest date is after gintTanaDate; branch 1 below keeps
		' the rest, so each pair falls in just one branch.
		mstrSQL_From0_A = mstrSQL_From0_A & " HAVING MAX(NVL(Y.SDATE ,0)) > " & gintTanaDate & " ) Z "
		
		mstrSQL_From1 = " , ( SELECT NVL(Y.TENPO ,0) AS ZTENPO ,NVL(Y.JAN   ,0) AS ZJAN   ,MAX(NVL(Y.SDATE,0) * 1000000 + NVL(Y.STIME ,0)) AS ZSDATETIME " & " FROM TNATZ Y "
		mstrSQL_From1_A = ""
		If gblnTanaJanFlag Or gblnTanaFlag Then 
			mstrSQL_From1_A = mstrSQL_From1_A & "   AND  Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
		Else
			mstrSQL_From1_A = mstrSQL_From1_A & " where  Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
		End If
		mstrSQL_From1_A = mstrSQL_From1_A & " AND Y.KUBN = 1 "
		mstrSQL_From1_A = mstrSQL_From1_A & " GROUP BY Y.TENPO , Y.JAN  "
		mstrSQL_From1_A = mstrSQL_From1_A & " HAVING MAX(NVL(Y.SDATE ,0)) <= " & gintTanaDate & " ) Z "
		
		' Branch 0 takes rows dated after gintTanaDate up to Z's time, and branch 1 takes rows
		' after Z's time up to gintTanaDate.
		mstrSQL_Where0 = "  AND A.DDATE > " & gintTanaDate
		mstrSQL_Where0 = mstrSQL_Where0 & " AND NVL(A.DDATE,0) * 1000000 + NVL(A.UTIME ,0) <= Z.ZSDATETIME"
		mstrSQL_Where1 = "  AND NVL(A.DDATE,0) * 1000000 + NVL(A.UTIME ,0) > Z.ZSDATETIME "
		mstrSQL_Where1 = mstrSQL_Where1 & " AND A.DDATE <= " & gintTanaDate
		
		mstrSQL = ""
		'ヘッダー設定
		mstrSQL_Head = " SELECT "
		' The optimizer hint text from gParaヒント(4) sits right after SELECT, in both branches.
		mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto
		'項目設定
		mstrSQL_Item0 = ""
		mstrSQL_Item1 = ""
		'Ｆｒｏｍ設定
		mstrSQL_From = " FROM URTZM A "
		'Ｗｈｅｒｅ設定
		mstrSQL_Where = " WHERE A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 " & "   AND A.TENPO  = Z.ZTENPO " & " AND  A.JAN = Z.ZJAN "
		'Ｇｒｏｕｐ設定
		mstrSQL_Group = ""
		
		' Clear the join flags before any sub below can add a table.
		Call subTable_Chk_Clear()
		
		mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
		' gintBaraType 0 admits MKUBN 0 and 1, and any other value admits 0 and 2.
		If gintBaraType = 0 Then
			mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
		Else
			mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
		End If
		mstrSQL_From5 = ""
		mstrSQL_Where5 = ""
		
		If gblnTanaFlag = True Then
			Call Sub部門条件追加_A()
		ElseIf gblnTanaJanFlag = True Then 
			Call Sub商品条件追加_A()
		End If
		
		' These calls add to the shared parts, so they must run before the concatenation below.
		Call subURIAGE_基本()
		Call subHURIAGE_Item(int取得)
		Call subHURIAGE_Where()
		
		' Both branches reuse the same head, FROM, WHERE and GROUP text; only Z, the time filter
		' and the item lists differ.
		mstrSQL = mstrSQL_Head & mstrSQL_Item0 & mstrSQL_From & mstrSQL_From0 & mstrSQL_From5 & mstrSQL_Where5 & mstrSQL_From0_A & mstrSQL_Where & mstrSQL_Where0 & mstrSQL_Group & " UNION ALL " & mstrSQL_Head & mstrSQL_Item1 & mstrSQL_From & mstrSQL_From1 & mstrSQL_From5 & mstrSQL_Where5 & mstrSQL_From1_A & mstrSQL_Where & mstrSQL_Where1 & mstrSQL_Group
		
	End Sub
	
	Private Sub subHURIAGE_Item(ByVal int取得 As Integer)
		
		Select Case int取得
			Case 36
				Call subItemHU_通常(int取得)
			Case 37
				Call subItemHU_値引(int取得)
		End Select
		
	End Sub
	
	''' <summary>
	''' Each flagged detail index adds the same alias to both lists, negated in branch 0 and
	''' positive in branch 1. Both lists thus stay column-aligned for UNION ALL.
	''' </summary>
	Private Sub subItemHU_通常(ByVal int取得 As Integer)
		
		Dim strAs As String
		Dim i As Integer
		Dim strItem As String
		
		
		' An alias is this prefix plus the name of the detail index.
		strAs = mstr取得(int取得)
		
		For i = 1 To C_明細
			
			If gPara明細(i).blnGetFlag = True Then
				
				strItem = strAs & mstr明細(i)
				
				Select Case i
					Case 1
						mstrSQL_Item0 = mstrSQL_Item0 & " ,-SUM(NVL(A.KOSU   ,0 )) AS " & strItem
						mstrSQL_Item1 = mstrSQL_Item1 & " , SUM(NVL(A.KOSU   ,0 )) AS " & strItem
					Case 2
						mstrSQL_Item0 = mstrSQL_Item0 & " ,-SUM(NVL(A.DKEI   ,0 )) AS " & strItem
						mstrSQL_Item1 = mstrSQL_Item1 & " , SUM(NVL(A.DKEI   ,0 )) AS " & strItem
					Case 3
						mstrSQL_Item0 = mstrSQL_Item0 & " ,-SUM(NVL(A.UKEI   ,0 )) AS " & strItem
						mstrSQL_Item1 = mstrSQL_Item1 & " , SUM(NVL(A.UKEI   ,0 )) AS " & strItem
					Case 4
						mstrSQL_Item0 = mstrSQL_Item0 & " ,-SUM(NVL(A.URKEI  ,0 )) AS " & strItem
						mstrSQL_Item1 = mstrSQL_Item1 & " , SUM(NVL(A.URKEI  ,0 )) AS " & strItem
					' Indexes 5 to 13 add no column here.
					Case 5
					Case 6
					Case 7
					Case 8
					Case 9
					Case 10
					Case 14
						mstrSQL_Item0 = mstrSQL_Item0 & " ,-SUM(NVL(A.DKEIS   ,0 )) AS " & strItem
						mstrSQL_Item1 = mstrSQL_Item1 & " , SUM(NVL(A.DKEIS   ,0 )) AS " & strItem
					Case 15
						mstrSQL_Item0 = mstrSQL_Item0 & " ,-SUM(NVL(A.UKEIS   ,0 )) AS " & strItem
						mstrSQL_Item1 = mstrSQL_Item1 & " , SUM(NVL(A.UKEIS   ,0 )) AS " & strItem
				End Select
			End If
			
		Next 

	End Sub
	
	Private Sub subItemHU_値引(ByVal int取得 As Integer)
		
		Dim strAs As String
		Dim strItem As String
		
		strAs = mstr取得(int取得)
		
		' Only detail 4 is used, and its alias is filled from NEBK.
		If gPara明細(4).blnGetFlag = True Then
			strItem = strAs & mstr明細(4)
			mstrSQL_Item0 = mstrSQL_Item0 & " ,-SUM(NVL(A.NEBK ,0 )) AS " & strItem
			mstrSQL_Item1 = mstrSQL_Item1 & " ,SUM(NVL(A.NEBK ,0 )) AS " & strItem
		End If
		
	End Sub
	

End Class
