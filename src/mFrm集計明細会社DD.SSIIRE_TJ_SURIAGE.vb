' Builds the SQL text for two summaries and leaves it in mstrSQL for the caller.
' subMake_SQL_SSIIRE_TJ puts an inner SELECT, aliased T, over SITZM inside an outer SELECT. The
' inner columns come from subSSIIRE_ITEM_TJ and subSSIIRE_ITEM_TJ1, and the outer query groups T
' by the codes in mintGroup and sums the flagged detail items. All pieces are built in shared form
' fields such as mstrSQL_Head, mstrSQL_Item, mstrSQL_From, mstrSQL_Where and mstrSQL_Group, so the
' steps must run in the shown order and each build starts by resetting them. subMake_SQL_SURIAGE
' either hands off to subMake_SQL_SURIAGE_TJ or builds a single-level query over URTZM from the
' same kind of pieces, and both paths keep only rows dated after the ZAIDY STDATE of their store.
Partial Public Class mFrm集計明細会社DD
    Inherits Form

    ''' <summary>
    ''' int取得 chooses both the name prefix of the summed columns and the KUBN filter of the inner
    ''' query. The result has the shape SELECT groups, sums FROM (SELECT ... FROM SITZM A, Z WHERE
    ''' ...) T, R WHERE T matches R GROUP BY groups, so every column the outer list reads must exist
    ''' in T under the same name.
    ''' </summary>
    Private Sub subMake_SQL_SSIIRE_TJ(ByVal int取得 As Integer)
        '********************************************************************
        ' 機能      :仕入集計SQL作成
        '
        ' 返り値    :なし
        '
        ' 機能説明  :なし
        '
        ' 備考      :なし
        '********************************************************************

        'テーブルチェックの初期化
        Call subTable_Chk_Clear()

        '変数の初期化
        mstrSQL = ""
        mstrSQL_Head = ""
        ' This must be emptied here because subSSIIRE_HEAD_TJ writes the GROUP BY keyword only
        ' while mstrSQL_Group is empty; text left from an earlier build would suppress the keyword
        ' and be carried into this query.
        mstrSQL_Group = ""

        '取得項目の作成
        mstrSQL_Head = " SELECT "
        ' The same hint text from gParaヒント(6) is placed after both the outer and the inner SELECT.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(6).strHinto & vbNewLine


        '基本項目の作成
        Call subSSIIRE_HEAD_TJ()

        '明細項目の作成
        Call subSSIIRE_HEAD_TJ1(int取得)


        '基本部分のヘッダー作成
        mstrSQL_Head = mstrSQL_Head & " FROM " & vbNewLine


        '内側 SELECT (T) の作成
        mstrSQL_Item = ""
        ' This is emptied before subSSIIRE_ITEM_TJ runs, so whatever the join helpers append to it
        ' during this build is what lands after FROM SITZM A in the inner query.
        mstrSQL_From = ""
        ' This is emptied here, and its contents are appended to the inner WHERE only after
        ' subSSIIRE_Where has run.
        mstrSQL_Where = ""

        mstrSQL_Item = " ( SELECT " & gParaヒント(6).strHinto & vbNewLine
        ' Store and JAN are always selected into T, whatever the grouping, because the outer WHERE
        ' matches T.TTTENPO and T.TTJAN against R. They also let every later inner column begin
        ' with a comma.
        mstrSQL_Item = mstrSQL_Item & "  NVL(A.TENPO ,0 ) AS TTTENPO " & vbNewLine
        mstrSQL_Item = mstrSQL_Item & " ,NVL(A.JAN   ,0 ) AS TTJAN " & vbNewLine

        Call subSSIIRE_ITEM_TJ()

        '明細項目の作成
        Call subSSIIRE_ITEM_TJ1(int取得)

        '基本部分のヘッダー作成
        mstrSQL_Item = mstrSQL_Item & " FROM SITZM A "
        mstrSQL_Item = mstrSQL_Item & mstrSQL_From & vbNewLine

        ' Z is read from ZAIDY for the configured company, store and terminal, joined by the comma
        ' and linked in the WHERE below, so each SITZM row is kept only if its store appears as
        ' Z.TTENPO and its date lies after that row's STDATE.
        mstrSQL_Item = mstrSQL_Item & "  ,( SELECT NVL(X.TTENPO,0) AS TTENPO , NVL(X.STDATE,0) AS STDATE " & vbNewLine
        mstrSQL_Item = mstrSQL_Item & "    FROM ZAIDY X " & vbNewLine
        mstrSQL_Item = mstrSQL_Item & "   WHERE X.KAISYA = " & gintIni会社 & vbNewLine
        mstrSQL_Item = mstrSQL_Item & "     AND X.TENPO  = " & gintIni店舗 & vbNewLine
        mstrSQL_Item = mstrSQL_Item & "     AND X.TNMTNO = " & gintIni端末 & vbNewLine
        mstrSQL_Item = mstrSQL_Item & " ) Z " & vbNewLine

        mstrSQL_Item = mstrSQL_Item & " WHERE A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 " & vbNewLine
        mstrSQL_Item = mstrSQL_Item & "   AND A.TENPO  =  Z.TTENPO " & vbNewLine
        ' The bound is strict: with STDATE 100, a row dated 100 is dropped and one dated 101 is
        ' kept.
        mstrSQL_Item = mstrSQL_Item & "   AND A.DDATE >  Z.STDATE " & vbNewLine

        ' gintBaraType 0 keeps MKUBN 0 and 1, and any other value keeps 0 and 2, so MKUBN 0 is
        ' kept either way.
        If gintBaraType = 0 Then
            mstrSQL_Item = mstrSQL_Item & " AND A.MKUBN IN ( 0 , 1 ) " & vbNewLine
        Else
            mstrSQL_Item = mstrSQL_Item & " AND A.MKUBN IN ( 0 , 2 ) " & vbNewLine
        End If

        ' Only lngFrom is used, as the upper date bound. With blnWhereFlag True it is excluded,
        ' otherwise included: for lngFrom 200, a row dated 200 is summed only when the flag is
        ' False.
        With gPara基本(C_日付)
            If .blnWhereFlag = True Then
                mstrSQL_Item = mstrSQL_Item & " AND A.DDATE < " & .lngFrom & vbNewLine
            Else
                mstrSQL_Item = mstrSQL_Item & " AND A.DDATE <= " & .lngFrom & vbNewLine
            End If
        End With

        ' subSSIIRE_ITEM_TJ2 writes straight into mstrSQL_Item, so its KUBN condition sits before
        ' the mstrSQL_Where conditions. Both stay inside the inner WHERE because ") T" is appended
        ' after them.
        Call subSSIIRE_ITEM_TJ2(int取得)
        Call subSSIIRE_Where()

        mstrSQL_Item = mstrSQL_Item & mstrSQL_Where & vbNewLine

        mstrSQL_Item = mstrSQL_Item & " ) T " & vbNewLine

        ' mstrSQL_From1 continues the outer FROM after T with a comma join to R, followed by the
        ' outer WHERE.
        mstrSQL_From1 = ""
        ' R holds TANAKAN store and JAN pairs for the configured company, store and terminal with
        ' TYOU = 1. Joining on both keys keeps only T rows whose pair is in R, and a pair listed
        ' twice in R joins its T rows twice, doubling them in the sums.
        mstrSQL_From1 = "  ,( SELECT NVL(S.TTENPO,0) AS TKTENPO , NVL(S.TJAN,0) AS TKJAN " & vbNewLine
        mstrSQL_From1 = mstrSQL_From1 & "    FROM TANAKAN S " & vbNewLine
        mstrSQL_From1 = mstrSQL_From1 & "   WHERE S.KAISYA = " & gintIni会社 & vbNewLine
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TENPO  = " & gintIni店舗 & vbNewLine
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TNMTNO = " & gintIni端末 & vbNewLine
        mstrSQL_From1 = mstrSQL_From1 & "     AND S.TYOU   = 1 " & vbNewLine
        mstrSQL_From1 = mstrSQL_From1 & " ) R " & vbNewLine
        mstrSQL_From1 = mstrSQL_From1 & " WHERE T.TTTENPO = R.TKTENPO AND T.TTJAN = R.TKJAN " & vbNewLine

        ' The order is head (outer select list and FROM), inner T, R with the outer WHERE, then
        ' GROUP BY. If no code in mintGroup is a grouped one, mstrSQL_Group stays empty and the
        ' sums run over all joined rows.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From1 & mstrSQL_Group

    End Sub
    ''' <summary>
    ''' Writes the outer grouping columns and the GROUP BY list. Each code in mintGroup(0 To
    ''' mintGROUP_Max) adds one head column aliased mstr基本(code) and read from T. Example: mintGroup
    ''' {3, 2, 10} gives the TTENPO column, a 0 column and the TSYOHN column, and GROUP BY T.TTENPO
    ''' , T.TSYOHN, because code 2 adds no group entry.
    ''' </summary>
    Private Sub subSSIIRE_HEAD_TJ()
        Dim i, intGROUP As Integer

        For i = 0 To mintGROUP_Max

            intGROUP = mintGroup(i)

            ' The first head column needs no comma because it follows SELECT and the hint
            ' directly.
            If i > 0 Then
                mstrSQL_Head = mstrSQL_Head & " ,"
            End If
            Select Case intGROUP
                ' These are the codes whose Case below adds only a constant column and no GROUP
                ' BY column. Skipping the comma for them keeps one comma per column, and the
                ' first grouped code opens GROUP BY. This list and the constant Cases must
                ' change together.
                Case 2, C_顧客, C_客層, C_端末番号, C_時間帯, 20, 21, 22, 23, 24, 25, Is > 37
                Case Else
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " ,"
            End Select

            ' Each head Case reads a fixed T column that subSSIIRE_ITEM_TJ must produce under the
            ' alias Replace(mstr基本(code), "G", "T"), so the two Cases for a code must change
            ' together.
            Select Case intGROUP
                Case 1
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TDATE,  0 ) AS  " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TDATE "

                Case 2
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 3
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTENPO,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TTENPO "

                Case 4
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TDBNRI,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TDBNRI , 0) "

                Case 5
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TBUNRI,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TBUNRI, 0) "

                Case 6
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TBUMON,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TBUMON "

                Case 7
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSIIRE,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TSIIRE "

                Case 8
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TMAKER,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TMAKER "

                Case 9
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCLASS,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TCLASS,0) "

                Case 10
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSYOHN,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TSYOHN "

                Case 11
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTANTO,  0 )  " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TTANTO "

                Case 12
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 13
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 14
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSYUKYU,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TSYUKYU,0) "

                Case 15
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TREPORT,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TREPORT,0) "

                Case 16
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTANA,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTANA,0) "

                Case 17
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 18
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 19
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TITAKU,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TITAKU,0) "

                Case 20
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 21
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 22
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 23
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 24
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)
                Case 25
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)

                Case 26
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.THINBAN,' ' ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.THINBAN "

                Case 27
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCOLOR, 0 )  AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TCOLOR "

                Case 28
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSIZE, 0 )  AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TSIZE "

                Case 29
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TKISETU, 0 )  AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TKISETU "

                Case 30
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.THINKUBN, 0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.THINKUBN,0)"

                Case 31
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCYOUAI, 0 )  AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TCYOUAI "

                Case 32
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TCOLORNM,' ' ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TCOLORNM"

                Case 33
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSIZENM,' ' ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " T.TSIZENM"

                Case 34
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TBUYER,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TBUYER,0) "

                Case 35
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TSSDATE,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TSSDATE,0) "

                Case 36
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTENGRP,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTENGRP,0) "

                Case 37
                    mstrSQL_Head = mstrSQL_Head & " NVL(T.TTENGYO,  0 ) AS " & mstr基本(intGROUP)
                    mstrSQL_Group = mstrSQL_Group & " NVL(T.TTENGYO,0) "
                ' Codes above 37 are selected as the constant 0, and the first Select never groups
                ' them.
                Case Else
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intGROUP)
            End Select

        Next

    End Sub
    ''' <summary>
    ''' Adds one SUM column for each flagged detail item, named mstr取得(int取得) followed by mstr明細(i),
    ''' so the same item gets a different column name for each int取得. Flagged items 4 to 8, and
    ''' indexes with no Case, add nothing. Example: if only item 2 is flagged, this adds
    ''' ",SUM(NVL(T.TDKEI,0)) AS " and that name, with the comma needed because the grouping columns
    ''' come first.
    ''' </summary>
    Private Sub subSSIIRE_HEAD_TJ1(ByVal int取得 As Integer)
        Dim i As Integer
        Dim strTitle As String

        strTitle = mstr取得(int取得)

        ' gPara明細 must hold index C_明細. The inner column for each item comes from subSSIIRE_ITEM_TJ1
        ' under the same flag, and its name must match the T column summed here.
        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag = True Then
                Dim str項目 As String
                str項目 = strTitle & mstr明細(i)
                Select Case i
                    Case 1 : mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TKOSU   ,0 )) AS " & str項目
                    Case 2 : mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TDKEI   ,0 )) AS " & str項目
                    Case 3 : mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TUKEI   ,0 )) AS " & str項目
                    Case 4
                    Case 5
                    Case 6
                    Case 7
                    Case 8
                    Case 9 : mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TDKEIN ,0 )) AS " & str項目
                    Case 10 : mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TUKEIN ,0 )) AS " & str項目
                    Case 14 : mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TDKEIS ,0 )) AS " & str項目
                    Case 15 : mstrSQL_Head = mstrSQL_Head & " ,SUM(NVL(T.TUKEIS ,0 )) AS " & str項目


                End Select

            End If
        Next
    End Sub
    Private Sub subSSIIRE_ITEM_TJ()
        Dim i, intGROUP As Integer

        For i = 0 To mintGROUP_Max

            intGROUP = mintGroup(i)

            Select Case intGROUP

                Case 1
                    ' Replace changes every "G" in the name to "T". Codes 20, 36 and 37 replace
                    ' the longer text "GREG" or "GT" instead, so other G characters in those names
                    ' are left as they are.
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DDATE,  0 ) AS  " & Replace(mstr基本(intGROUP), "G", "T")
                Case 2
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 3
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.TENPO,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 4
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(C.GRUP,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    ' Code 4 reads C.GRUP but calls both subBUMON_Add and subBUNRI_Add, so
                    ' grouping by code 4 alone still runs both helpers.
                    If blnTable(1) = False Then Call subBUMON_Add()
                    If blnTable(2) = False Then Call subBUNRI_Add()
                Case 5
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(B.GRUP,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(1) = False Then Call subBUMON_Add()
                Case 6
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.BUMON,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 7
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.SIIRE,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 8
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.MAKER,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 9
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.CLASS,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 10
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.JAN,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 11
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.TANTO,  0 )  " & Replace(mstr基本(intGROUP), "G", "T")
                Case 12
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 13
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 14
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.SYUKYU,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 15
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.REPOT,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 16
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.TANABAN,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 17
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 18
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 19
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.ITAK,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 20
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "GREG", "TREG")
                Case 21
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 22
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 23
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 24
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 25
                    mstrSQL_Item = mstrSQL_Item & " ,0  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 26
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.HINBAN,' ' ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 27
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.COLONO, 0 )  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 28
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.SIZENO, 0 )  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 29
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.KISETU, 0 )  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 30
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.HINKUBN2, 0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 31
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.CYOUAI, 0 )  AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 32
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.COLOR,' ' ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 33
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(A.SSIZE,' ' ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                Case 34
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.TANTO,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 35
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(D.SSDATE,  0 ) AS " & Replace(mstr基本(intGROUP), "G", "T")
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 36
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(I.GRUP,  0 ) AS " & Replace(mstr基本(intGROUP), "GT", "TT")
                    If blnTable(7) = False Then Call subTENPO_ADD()
                Case 37
                    mstrSQL_Item = mstrSQL_Item & " ,NVL(I.GYOUTAICD,  0 ) AS " & Replace(mstr基本(intGROUP), "GT", "TT")
                    If blnTable(7) = False Then Call subTENPO_ADD()
            End Select

        Next

    End Sub
    ''' <summary>
    ''' Inner counterpart of subSSIIRE_HEAD_TJ1: for each flagged item it selects the raw row value
    ''' under a fixed alias, for example A.KOSU as TKOSU. Unlike the outer names, these aliases do
    ''' not depend on int取得, so the outer SUMs can read them for any summary kind.
    ''' </summary>
    Private Sub subSSIIRE_ITEM_TJ1(ByVal int取得 As Integer)
        Dim i As Integer


        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag = True Then
                Select Case i
                    Case 1 : mstrSQL_Item = mstrSQL_Item & " ,NVL(A.KOSU   ,0 ) AS TKOSU "
                    Case 2 : mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DKEI   ,0 ) AS TDKEI "
                    Case 3 : mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UKEI   ,0 ) AS TUKEI "
                    Case 4
                    Case 5
                    Case 6
                    Case 7
                    Case 8
                    Case 9 : mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DKEIN ,0 ) AS TDKEIN "
                    Case 10 : mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UKEIN ,0 ) AS TUKEIN "
                    Case 14 : mstrSQL_Item = mstrSQL_Item & " ,NVL(A.DKEIS ,0 ) AS TDKEIS "
                    Case 15 : mstrSQL_Item = mstrSQL_Item & " ,NVL(A.UKEIS ,0 ) AS TUKEIS "

                End Select

            End If
        Next
    End Sub
    ''' <summary>
    ''' Maps int取得 to a KUBN filter: 7 keeps KUBN 4, 8 keeps 1, 2, 11 and 12, and 9 keeps 3. Any
    ''' other value adds nothing, so rows of every KUBN are summed. Each condition begins with AND
    ''' because the inner WHERE already holds conditions.
    ''' </summary>
    Private Sub subSSIIRE_ITEM_TJ2(ByVal int取得 As Integer)

        Select Case int取得
            Case 7 : mstrSQL_Item = mstrSQL_Item & "  AND A.KUBN  = 4 "
            Case 8 : mstrSQL_Item = mstrSQL_Item & "  AND A.KUBN  IN ( 1 ,2, 11,12 ) "
            Case 9 : mstrSQL_Item = mstrSQL_Item & "  AND A.KUBN  = 3 "
        End Select
    End Sub

    ''' <summary>
    ''' With gblnTanaJanFlag set, the work goes to subMake_SQL_SURIAGE_TJ. Otherwise a single-level
    ''' query over URTZM is built without vbNewLine breaks, from head, item list, FROM, extra FROM,
    ''' WHERE, extra WHERE and group parts in that order.
    ''' </summary>
    Private Sub subMake_SQL_SURIAGE(ByVal int取得 As Integer)
        If gblnTanaJanFlag = True Then
            Call subMake_SQL_SURIAGE_TJ(int取得)
        Else
            '(1)Selectの基本作成
            mstrSQL = ""
            mstrSQL_Head = " SELECT "


            'ヒント
            mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto

            'そして、抽出処理
            ' 抽出元=>  URTZM
            mstrSQL_Item = ""
            ' mstrSQL_Item starts empty, and the select list after the hint is filled by
            ' subURIAGE_基本 and subSURIAGE_Item, which run only after the FROM and WHERE text below
            ' is set.
            mstrSQL_From = " FROM  URTZM A "

            mstrSQL_From = mstrSQL_From & "  ,( SELECT NVL(X.TTENPO,0) AS TTENPO , NVL(X.STDATE,0) AS STDATE "
            mstrSQL_From = mstrSQL_From & "    FROM ZAIDY X "
            mstrSQL_From = mstrSQL_From & "   WHERE X.KAISYA = " & gintIni会社
            mstrSQL_From = mstrSQL_From & "     AND X.TENPO  = " & gintIni店舗
            mstrSQL_From = mstrSQL_From & "     AND X.TNMTNO = " & gintIni端末
            mstrSQL_From = mstrSQL_From & " ) Z "

            mstrSQL_Where = " WHERE  A.DELDATE = 0 "

            ' With gblnKaisya_FT the company filter is an inclusive range, so 1 to 3 keeps
            ' companies 1, 2 and 3. Z is still read from ZAIDY for the configured company only.
            If gblnKaisya_FT Then
                mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
            Else
                mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
            End If

            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  =  Z.TTENPO "
            mstrSQL_Where = mstrSQL_Where & "  AND  A.DDATE >  Z.STDATE "

            mstrSQL_Group = ""

            Call subTable_Chk_Clear()

            ' Unlike the SITZM path, this KUBN set is fixed and does not depend on int取得.
            mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "

            If gintBaraType = 0 Then
                mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
            Else
                mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
            End If

            ' The extra FROM and WHERE parts are emptied on every build, so only a condition
            ' helper called below can fill them. They go right after mstrSQL_From and
            ' mstrSQL_Where in the final text.
            mstrSQL_From5 = ""
            mstrSQL_Where5 = ""

            If gblnTanaFlag Then
                Call Sub部門条件追加()
            Else
                If gblnTanaJanFlag Then
                    Call Sub商品条件追加()
                End If
            End If
            Call subURIAGE_基本()
            Call subSURIAGE_Item(int取得)
            Call subSURIAGE_Where()
            mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

        End If

    End Sub
    ''' <summary>
    ''' Chooses the item builder by int取得: 11 and 12 call different builders and pass int取得 on. Any
    ''' other value adds no columns here, leaving mstrSQL_Item as it was.
    ''' </summary>
    Private Sub subSURIAGE_Item(ByVal int取得 As Integer)

        Select Case int取得
            Case 11 : Call subItemU_通常(int取得)
            Case 12 : Call subItemU_値引(int取得)
        End Select
    End Sub

End Class
