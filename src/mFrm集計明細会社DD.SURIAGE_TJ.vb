' Builds one Oracle SELECT in the form's shared string fields that sums amount columns from URTZM
' by the chosen grouping keys, keeping only store and JAN pairs found in TANAKAN.
' subMake_SQL_SURIAGE_TJ drives the build. It fills mstrSQL_Head with the outer select list and
' the GROUP BY terms, mstrSQL_Item with an inner select aliased T, and mstrSQL_From1 with the
' TANAKAN join, then joins them into mstrSQL. The codes in mintGroup decide the grouping columns
' at both levels, while int取得 and the gPara明細 flags decide which amounts are summed. The outer
' query can read only names the inner one exposes, so the head builders and item builders must
' stay matched column for column.
Partial Public Class mFrm集計明細会社DD

    '修正履歴

    '2017.02.20 定数追加
    Inherits System.Windows.Forms.Form

    '２０２２．２．８ ＯＲＡ－０１４０３ ID変更・バーコード・消費税区分対応
    'SQL作成() 売上(棚卸JAN)
    Private Sub subMake_SQL_SURIAGE_TJ(ByVal int取得 As Integer)
        ' Runs before any blnTable check made by subSURIAGE_ITEM_TJ below, so the join guards
        ' start from whatever state this call leaves.
        subTable_Chk_Clear()

        ' All string parts are reset first because each builder only appends, and a second build
        ' would otherwise repeat the previous text.
        mstrSQL = ""
        mstrSQL_Head = ""
        mstrSQL_Group = ""

        ' gParaヒント(4).strHinto goes straight after SELECT, both here and in the inner select, so
        ' it must be text Oracle accepts at that spot.
        mstrSQL_Head = " SELECT "
        mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto & vbCrLf

        ' Order matters: the grouping columns come first, then the summed amounts, then FROM.
        ' subSURIAGE_HEAD_TJ1 starts each of its columns with a comma, so it relies on at least
        ' one grouping column before it.
        Call subSURIAGE_HEAD_TJ()
        Call subSURIAGE_HEAD_TJ1(int取得)
        mstrSQL_Head = mstrSQL_Head & " FROM " & vbCrLf

        ' mstrSQL_From is cleared only after the head is built and before subSURIAGE_ITEM_TJ runs.
        ' Text that the join routines called from there put into it is placed after "FROM URTZM A"
        ' below.
        mstrSQL_Item = ""
        mstrSQL_From = ""
        mstrSQL_Where = ""

        ' The inner select always exposes TTTENPO and TTJAN, whatever the grouping choice, because
        ' the outer WHERE built in mstrSQL_From1 joins on these two names.
        mstrSQL_Item = " ( SELECT " & gParaヒント(4).strHinto & vbCrLf
        mstrSQL_Item = mstrSQL_Item & "  NVL(A.TENPO ,0 ) AS TTTENPO " & vbCrLf
        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.JAN   ,0 ) AS TTJAN " & vbCrLf

        ' subSURIAGE_ITEM_TJ adds the grouping columns and subSURIAGE_ITEM_TJ1 adds the raw amount
        ' columns that the outer SUMs read, each with a leading comma.
        Call subSURIAGE_ITEM_TJ()
        Call subSURIAGE_ITEM_TJ1(int取得)

        ' mstrSQL_From is appended right after the table alias A, so any extra join text in it
        ' must begin with a comma.
        mstrSQL_Item = mstrSQL_Item & " FROM URTZM A "
        mstrSQL_Item = mstrSQL_Item & mstrSQL_From & vbCrLf

        ' Subquery Z reads this terminal's ZAIDY row or rows, keyed by the company, store and
        ' terminal values in gintIni会社, gintIni店舗 and gintIni端末. It supplies the store and the
        ' start date used to limit URTZM.
        mstrSQL_Item = mstrSQL_Item & "  ,( SELECT NVL(X.TTENPO,0) AS TTENPO , NVL(X.STDATE,0) AS STDATE " & vbCrLf
        mstrSQL_Item = mstrSQL_Item & "    FROM ZAIDY X " & vbCrLf
        mstrSQL_Item = mstrSQL_Item & "   WHERE X.KAISYA = " & gintIni会社 & vbCrLf
        mstrSQL_Item = mstrSQL_Item & "     AND X.TENPO  = " & gintIni店舗 & vbCrLf
        mstrSQL_Item = mstrSQL_Item & "     AND X.TNMTNO = " & gintIni端末 & vbCrLf
        mstrSQL_Item = mstrSQL_Item & " ) Z " & vbCrLf
        ' Opens the inner WHERE. Only rows for this company with DELDATE 0 are read, and every
        ' later condition, including those from subSURIAGE_ITEM_TJ2 and mstrSQL_Where, starts with
        ' AND.
        mstrSQL_Item = mstrSQL_Item & " WHERE A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 " & vbCrLf
        mstrSQL_Item = mstrSQL_Item & "   AND A.TENPO  =  Z.TTENPO " & vbCrLf
        ' Rows must fall strictly after STDATE. If Z returns no row, the join yields nothing and
        ' the query returns no rows.
        mstrSQL_Item = mstrSQL_Item & "   AND A.DDATE >  Z.STDATE " & vbCrLf

        ' バラ型
        If gintBaraType = 0 Then
            ' gintBaraType 0 keeps MKUBN values 0 and 1. Any other value keeps 0 and 2.
            mstrSQL_Item = mstrSQL_Item & " AND A.MKUBN IN ( 0 , 1 ) " & vbCrLf
        Else
            mstrSQL_Item = mstrSQL_Item & " AND A.MKUBN IN ( 0 , 2 ) " & vbCrLf
        End If

        ' The upper date bound comes from gPara基本(C_日付).lngFrom. When blnWhereFlag is set the
        ' bound is exclusive. For example, with lngFrom 20220208 the last day read is 20220207;
        ' without the flag, 20220208 is included.
        With gPara基本(C_日付)
            If .blnWhereFlag = True Then
                mstrSQL_Item = mstrSQL_Item & " AND A.DDATE < " & .lngFrom & vbCrLf
            Else
                mstrSQL_Item = mstrSQL_Item & " AND A.DDATE <= " & .lngFrom & vbCrLf
            End If
        End With

        ' Must come after the WHERE is opened, since it appends an AND condition.
        Call subSURIAGE_ITEM_TJ2(int取得)

        ' Whatever subSURIAGE_Where leaves in mstrSQL_Where (reset to empty above) is added to the
        ' inner WHERE unchanged.
        Call subSURIAGE_Where()
        mstrSQL_Item = mstrSQL_Item & mstrSQL_Where & vbCrLf

        ' Closes the inner select. The alias T is what every outer column and the join condition
        ' below refer to.
        mstrSQL_Item = mstrSQL_Item & " ) T " & vbCrLf

        mstrSQL_From1 = ""
        ' mstrSQL_From1 begins with a comma, so R is added to the outer FROM beside T. It holds
        ' the store and JAN pairs from TANAKAN for this company, store and terminal.
        mstrSQL_From1 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TJAN,0) AS TKJAN " & vbCrLf
        mstrSQL_From1 = mstrSQL_From1 & "    FROM TANAKAN S " & vbCrLf
        mstrSQL_From1 = mstrSQL_From1 & "   WHERE S.KAISYA = " & gintIni会社 & vbCrLf
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TENPO  = " & gintIni店舗 & vbCrLf
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TNMTNO = " & gintIni端末 & vbCrLf
        ' Only TANAKAN rows with TYOU = 1 count.
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TYOU   = 1 " & vbCrLf
        mstrSQL_From1 = mstrSQL_From1 & " ) R " & vbCrLf

        ' Joining on both store and JAN drops every T row whose pair is absent from R. If R holds
        ' the same pair more than once, that T row is repeated before the SUMs.
        mstrSQL_From1 = mstrSQL_From1 & " WHERE T.TTTENPO = R.TKTENPO AND T.TTJAN = R.TKJAN " & vbCrLf

        ' The GROUP BY comes last, after the outer WHERE from mstrSQL_From1. If every code is 17
        ' or above 37, mstrSQL_Group stays empty and the sums fold all joined rows into one result
        ' row.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From1 & mstrSQL_Group
    End Sub

    'SQL作成() Head部
    Private Sub subSURIAGE_HEAD_TJ()
        Dim intCell As Integer
        Dim int基本 As Integer
        ' The loop includes mintGROUP_Max, so mintGroup needs mintGROUP_Max + 1 entries. Entry 0
        ' takes no leading comma in the select list.
        For intCell = 0 To mintGROUP_Max
            ' mintGroup holds the code for each position. The same array and order drive
            ' subSURIAGE_ITEM_TJ, so every T column read here has a matching inner column.
            int基本 = mintGroup(intCell)
            If intCell > 0 Then
                mstrSQL_Head = mstrSQL_Head & " ,"
            End If
            ' Codes 17 and above 37 write no GROUP BY term, so they skip the comma there. The
            ' first code with a term opens GROUP BY.
            If int基本 = C_端末番号 Or int基本 > 37 Then
            Else
                If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " ,"
            End If
            ' Each case reads a T column and gives it the name in mstr基本 as it stands. For code 1,
            ' T.TDATE only exists if mstr基本(1) with G changed to T comes out as TDATE in the inner
            ' select.
            Select Case int基本
                Case 1
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TDATE,  0 ) AS  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TDATE "
                Case 2
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTIME,  0 ) AS  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TTIME "
                Case 3
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTENPO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TTENPO "
                Case 4
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TDBNRI,  0 ) AS " & mstr基本(int基本)
                    ' Some codes group on the NVL expression and others on the bare column.
                    ' Changing one side without the other can make Oracle reject the head column
                    ' as not grouped.
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TDBNRI , 0) "
                Case 5
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TBUNRI,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TBUNRI, 0) "
                Case 6
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TBUMON,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TBUMON "
                Case 7
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSIIRE,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TSIIRE "
                Case 8
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TMAKER,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TMAKER "
                Case 9
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCLASS,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TCLASS,0) "
                Case 10
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSYOHN,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TSYOHN "
                Case 11
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTANTO,  0 )  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TTANTO "
                Case 12
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TKAYKU,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TKAYKU "
                Case 13
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TKYKSO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TKYKSO "
                Case 14
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSYUKYU,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TSYUKYU,0) "
                Case 15
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TREPORT,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TREPORT,0) "
                Case 16
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTANA,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTANA,0) "
                ' The terminal code is not grouped; the inner select emits a constant 0 for it.
                Case 17 '端末
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 18
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTZONE,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTZONE,0) "
                Case 19
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TITAKU,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TITAKU,0) "
                Case 20
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TREGNO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TREGNO "
                Case 21
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TURKIN,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TURKIN "
                Case 22
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCHIKU, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TCHIKU ,0) "
                Case 23
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTYMD, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTYMD ,0) "
                Case 24
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TRANK, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TRANK , 0) "
                Case 25
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TZIP  ,0) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TZIP ,0) "
                Case 26
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.THINBAN,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.THINBAN "
                Case 27
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCOLOR, 0 )  AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TCOLOR "
                Case 28
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSIZE, 0 )  AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TSIZE "
                Case 29
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TKISETU, 0 )  AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TKISETU "
                Case 30
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.THINKUBN, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.THINKUBN,0)"
                Case 31
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCYOUAI, 0 )  AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TCYOUAI "
                Case 32
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCOLORNM,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TCOLORNM"
                Case 33
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSIZENM,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " T.TSIZENM"
                Case 34
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TBUYER,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TBUYER,0) "
                Case 35
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSSDATE,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TSSDATE,0) "
                Case 36
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTENGRP,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTENGRP,0) "
                Case 37
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTENGYO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTENGYO,0) "
                Case Else
                    ' Unknown codes still produce a column named from mstr基本, holding 0, so the
                    ' result keeps one column for each position in mintGroup. This needs mstr基本 to
                    ' have an entry for the code.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
            End Select
        Next intCell

    End Sub

    'SQL作成() Head部(2部の拡張部、項目を入力）
    Private Sub subSURIAGE_HEAD_TJ1(ByVal int取得 As Integer)
        ' Adds one SUM column for each detail item that is flagged and supported under the given
        ' int取得. Each SUM reads a T column that subSURIAGE_ITEM_TJ1 must expose under the same
        ' flag and case.
        Dim int明細 As Integer
        Dim str取得項目 As String
        Dim str項目 As String
        ' The alias prefix comes from mstr取得(int取得), so int取得 must be a valid index of that array
        ' even for values that add no columns.
        str取得項目 = mstr取得(int取得)

        ' Items 1 to C_明細 are read, so gPara明細 and mstr明細 need at least C_明細 + 1 entries. Each alias is
        ' mstr取得(int取得) followed by mstr明細(int明細).
        For int明細 = 1 To C_明細
            If gPara明細(int明細).blnGetFlag = True Then
                str項目 = str取得項目 & mstr明細(int明細)
                ' Only int取得 11 and 12 add columns. Any other value leaves the head with grouping
                ' columns alone.
                Select Case int取得
                    Case 11
                        Select Case int明細
                            Case 1
                                ' Under int取得 11, detail items 1 to 4 map to TKOSU, TDKEI, TUKEI
                                ' and TURKEI. Item 12 maps to TURKEIS, 14 to TDKEIS and 15 to
                                ' TUKEIS.
                                mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TKOSU   ,0 )) AS " & str項目
                            Case 2
                                mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TDKEI   ,0 )) AS " & str項目
                            Case 3
                                mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TUKEI   ,0 )) AS " & str項目
                            Case 4
                                mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TURKEI  ,0 )) AS " & str項目
                            Case 5
                            ' In Visual Basic, Select Case does not fall through, so items 5 to 11
                            ' and 13 add nothing here even when flagged. The same items are empty
                            ' in subSURIAGE_ITEM_TJ1.
                            Case 6
                            Case 7
                            Case 8
                            Case 9
                            Case 10
                            Case 11
                            Case 12
                                mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TURKEIS ,0 )) AS " & str項目
                            Case 13
                            Case 14
                                mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TDKEIS  ,0 )) AS " & str項目
                            Case 15
                                mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TUKEIS  ,0 )) AS " & str項目
                            Case Else
                        End Select
                    ' Under int取得 12, only detail item 11 (値引) is summed, from TNEBK.
                    Case 12
                        Select Case int明細
                            Case 11
                                mstrSQL_Head = mstrSQL_Head & " ,+SUM(NVL(T.TNEBK ,0 )) AS " & str項目
                        End Select
                    ' Any int取得 other than 11 or 12 adds no amount columns.
                    Case Else
                End Select
            End If
        Next
    End Sub

    'SQL作成() Item部
    Private Sub subSURIAGE_ITEM_TJ()
        ' Adds one inner column for each grouping code, in the same order as subSURIAGE_HEAD_TJ,
        ' and asks for the extra joins that some codes need.
        Dim intCell As Integer
        Dim int基本 As Integer

        For intCell = 0 To mintGROUP_Max
            int基本 = mintGroup(intCell)
            Select Case int基本
                Case 1
                    ' Replace changes every G in the name to T. For example, a name GDATE becomes
                    ' TDATE, the column that Case 1 of the head reads.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DDATE,  0 ) AS  " & Replace(mstr基本(int基本), "G", "T")
                Case 2
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UTIME,  0 ) AS  " & Replace(mstr基本(int基本), "G", "T")
                Case 3
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.TENPO,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 4
                    ' Code 4 reads C.GRUP and calls both subBUMON_Add and subBUNRI_Add, each only
                    ' while its blnTable flag (1 and 2) is False. Code 5 reads B.GRUP and needs
                    ' only the first.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(C.GRUP,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If
                    If blnTable(2) = False Then
                        Call subBUNRI_Add()
                    End If
                Case 5
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(B.GRUP,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If
                Case 6
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.BUMON,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 7
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.SIIRE,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 8
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.MAKER,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 9
                    ' Columns with alias D come from the join that subSURIAGE_ITEM_TJ calls
                    ' subSYOHN_Add for, guarded by blnTable(3). Codes 9, 14, 15, 16, 19, 30, 34
                    ' and 35 all share that guard.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.CLASS,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 10
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.JAN,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 11
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.TANTO,  0 )  " & Replace(mstr基本(int基本), "G", "T")
                Case 12
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.KYAKU,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 13
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.KYKSO,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 14
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.SYUKYU,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 15
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.REPOT,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 16
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.TANABAN,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 17 '端末
                    ' Code 17 is a constant 0 in the inner select, matching the constant the head
                    ' emits for it.
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(int基本), "G", "T")
                Case 18
                    ' F.ESUB needs subTimeZone_Add, which is called only while blnTable(4) is
                    ' False.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(F.ESUB,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(4) = False Then
                        Call subTimeZone_Add()
                    End If
                Case 19
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.ITAK,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 20
                    ' Only the GREG part is replaced here, so other G letters in this name stay as
                    ' they are.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.REGNO,  0 ) AS " & Replace(mstr基本(int基本), "GREG", "TREG")
                Case 21
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.URKIN,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 22
                    ' Codes 22 to 25 read G columns and share the subKMF_Add call, guarded by
                    ' blnTable(5). The G here is a table alias, separate from the G swapped in the
                    ' column names.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(G.CHIKU, 0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If
                Case 23
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(G.TYMD, 0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If
                Case 24
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(G.RANK, 0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If
                Case 25
                    ' Hyphens are removed before the number conversion. For example, '123-4567'
                    ' becomes 1234567. Any other non-digit character makes TO_NUMBER raise an
                    ' error in Oracle.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(TO_NUMBER(REPLACE(G.ZIPCD,'-','')),0) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(5) = False Then
                        Call subKMF_Add()
                    End If
                Case 26
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.HINBAN,' ' ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 27
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.COLONO, 0 )  AS " & Replace(mstr基本(int基本), "G", "T")
                Case 28
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.SIZENO, 0 )  AS " & Replace(mstr基本(int基本), "G", "T")
                Case 29
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.KISETU, 0 )  AS " & Replace(mstr基本(int基本), "G", "T")
                Case 30
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.HINKUBN2, 0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 31
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.CYOUAI, 0 )  AS " & Replace(mstr基本(int基本), "G", "T")
                Case 32
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.COLOR,' ' ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 33
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.SSIZE,' ' ) AS " & Replace(mstr基本(int基本), "G", "T")
                Case 34
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.TANTO,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 35
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.SSDATE,  0 ) AS " & Replace(mstr基本(int基本), "G", "T")
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 36
                    ' Codes 36 and 37 change only GT to TT in the name and need subTENPO_ADD,
                    ' guarded by blnTable(7).
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(I.GRUP,  0 ) AS " & Replace(mstr基本(int基本), "GT", "TT")
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                Case 37
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(I.GYOUTAICD,  0 ) AS " & Replace(mstr基本(int基本), "GT", "TT")
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                ' Unknown codes add no inner column. The head gives them a constant 0, so nothing
                ' has to match.
                Case Else
            End Select
        Next intCell
    End Sub

    'SQL作成() Item部(２の拡張部：項目値の設定)
    Private Sub subSURIAGE_ITEM_TJ1(ByVal int取得 As Integer)
        Dim int明細 As Integer

        ' The flags and cases match subSURIAGE_HEAD_TJ1 one for one. Each raw column is aliased
        ' with the T name that the outer SUM reads, so adding an item means editing both places.
        For int明細 = 1 To C_明細
            If gPara明細(int明細).blnGetFlag = True Then
                Select Case int取得
                    Case 11
                        Select Case int明細
                            Case 1
                                ' These columns appear without the alias prefix from mstr取得. The
                                ' prefix applies only to the outer SUM columns.
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.KOSU   ,0 ) AS TKOSU "
                            Case 2
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DKEI   ,0 ) AS TDKEI "
                            Case 3
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UKEI   ,0 ) AS TUKEI "
                            Case 4
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.URKEI  ,0 ) AS TURKEI "
                            Case 5
                            Case 6
                            Case 7
                            Case 8
                            Case 9
                            Case 10
                            Case 11
                            Case 12
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.URKEIS ,0 ) AS TURKEIS "
                            Case 13
                            Case 14
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DKEIS  ,0 ) AS TDKEIS "
                            Case 15
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UKEIS  ,0 ) AS TUKEIS "
                            Case Else
                        End Select
                    ' Under int取得 12, only item 11 exposes NEBK, as TNEBK, for the head's SUM.
                    Case 12
                        Select Case int明細
                            Case 11
                                mstrSQL_Item = mstrSQL_Item & " ,NVL(A.NEBK ,0 ) AS TNEBK "
                        End Select
                    Case Else
                End Select
            End If
        Next

    End Sub

    'SQL作成() Where部 抽出条件
    '20220411ID変更・バーコード・消費税区分対応 ORA-01403
    Private Sub subSURIAGE_ITEM_TJ2(ByVal int取得 As Integer)
        ' Keeps only URTZM rows whose KUBN is 1, 11, 2 or 12. The text begins with AND, so it
        ' relies on the WHERE opened in subMake_SQL_SURIAGE_TJ.
        mstrSQL_Item = mstrSQL_Item & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "
    End Sub

End Class
