' Builds the key and figure parts of a grouped SQL query as text in string fields shared across
' the form. subHACYU_基本 walks the group codes in mintGroup from index 0 to mintGROUP_Max. For each
' code it appends a column expression, aliased by mstr基本, to mstrSQL_Head, and for codes not on
' the constant list it appends a grouping expression to mstrSQL_Group. Codes that read joined
' columns also call a helper, guarded by a blnTable flag. subHACYU_Item appends SUM columns for
' flagged figures to mstrSQL_Item, and each one begins with a comma so it follows the key columns.
' Both methods only append, and GROUP BY opens only when mstrSQL_Group is empty, so the fields
' must be cleared before a new query is built.
Partial Public Class mFrm集計明細会社DD
    Inherits Form



    ''' <summary>
    ''' Key order in the select list and in GROUP BY follows mintGroup order. For example, with
    ''' mintGroup = {3, 2, 7}, mintGROUP_Max = 2 and empty fields, mstrSQL_Head gets the TENPO
    ''' expression, then " , 0 AS" for code 2, then " , " and the SIIRE expression. mstrSQL_Group
    ''' ends as " GROUP BY   A.TENPO  ,  A.SIIRE ", and code 2 adds nothing to it.
    ''' </summary>
    Private Sub subHACYU_基本()

        Dim intcnt As Integer
        Dim intCode As Integer

        ' mintGroup must hold at least mintGROUP_Max + 1 entries, because index 0 is read too.
        For intcnt = 0 To mintGROUP_Max
            ' The same code is used twice below: once to decide the GROUP BY separator and once to
            ' append the expression. Both Select blocks must agree on which codes are constant.
            intCode = mintGroup(intcnt)
            ' The first key gets no leading comma in the select list. Every later key adds one.
            If intcnt > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            Select Case intCode
                ' These codes put only a constant or nothing in the select list, so nothing
                ' goes into GROUP BY for them. A new code that adds a GROUP BY expression must
                ' stay out of this list, and a new constant code must be added to it.
                Case 2, 12, 13, 17, 18, 20, 21, 22, 23, 24, 25, 31, 38, 39, 40, 41, 42, 43, 44, 45, _
                     47, 48, 49, 50

                Case Else
                    ' The first key with an expression opens GROUP BY; each later one adds a comma.
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
            End Select
            ' Each non-constant case appends exactly one grouping expression right after the
            ' separator added above. A case that appended none would leave a dangling comma or an
            ' empty GROUP BY.
            Select Case intCode
                Case 1
                    ' gintH_Type picks the date column: 0 uses NDATE, and any other value uses
                    ' NDATE1. The select and GROUP BY lines switch together, so the grouped column
                    ' always matches the selected one.
                    If gintH_Type = 0 Then
                        mstrSQL_Head = mstrSQL_Head & " NVL(A.NDATE,  0 ) AS  " & mstr基本(intCode)
                        mstrSQL_Group = mstrSQL_Group & " A.NDATE "
                    Else
                        mstrSQL_Head = mstrSQL_Head & " NVL(A.NDATE1,  0 ) AS  " & mstr基本(intCode)
                        mstrSQL_Group = mstrSQL_Group & " A.NDATE1 "
                    End If
                Case 2      '担当者
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 3      '支店
                    ' For columns on alias A, GROUP BY uses the bare column while the select wraps
                    ' it in NVL. This is still valid grouping, since NVL of a grouped column is a
                    ' function of that column.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "
                Case 4      '部門
                    ' Alias C columns need both helpers. subBUMON_Add runs only while blnTable(1)
                    ' is False, and subBUNRI_Add only while blnTable(2) is False, so a helper is
                    ' not called again once its flag is True.
                    mstrSQL_Head = mstrSQL_Head & " NVL(C.GRUP,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(C.GRUP,  0 ) "
                    If blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If
                    If blnTable(2) = True Then
                    Else
                        Call subBUNRI_Add()
                    End If
                Case 5      '分類
                    ' Alias B here calls only subBUMON_Add, unlike code 4, which also calls
                    ' subBUNRI_Add.
                    mstrSQL_Head = mstrSQL_Head & " NVL(B.GRUP,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(B.GRUP , 0) "
                    If blnTable(1) = True Then
                    Else
                        Call subBUMON_Add()
                    End If
                Case 6      '売上基準部門
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.BUMON,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.BUMON "
                Case 7      '仕入先CD
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SIIRE,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.SIIRE "

                Case 8      'メーカーＣＤ
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.MAKER,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.MAKER "

                Case 9      '商品分類
                    ' For the joined alias D columns, GROUP BY repeats the whole NVL expression
                    ' from the select list rather than the bare column. Every D case calls
                    ' subSYOHN_Add unless blnTable(3) is already True.
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.CLASS,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.CLASS ,0) "
                    If blnTable(3) = True Then Else Call subSYOHN_Add()

                Case 10     'ＪＡＮコード
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.JAN,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.JAN "

                Case 11     'アイテムコード
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TANTO,  0 )  " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.TANTO "
                Case 12     '処理区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 13     '伝票計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 14     '集区分
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SYUKYU,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SYUKYU , 0) "
                    If blnTable(3) = True Then Else Call subSYOHN_Add()
                Case 15     '返品区分
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.REPOT,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.REPOT ,0) "
                    If blnTable(3) = True Then Else Call subSYOHN_Add()
                Case 16     '定番区分
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.TANABAN,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.TANABAN ,0)"
                    If blnTable(3) = True Then Else Call subSYOHN_Add()
                Case 17     '異動コード
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 18     '業態計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 19     '品名取込コード
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.ITAK,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.ITAK , 0) "
                    If blnTable(3) = True Then Else Call subSYOHN_Add()
                Case 20     '商品計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 21     '小計3
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 22     '小計4
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 23     '小計5
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 24     '仕入先計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 25     '総合計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 26     '品番
                    ' Text keys such as HINBAN, COLOR and SSIZE default to a single space, not 0,
                    ' so the null replacement keeps the column's type.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.HINBAN,' ' ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.HINBAN "
                Case 27     'カラーNO
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLONO, 0 )  AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.COLONO "
                Case 28     'サイズNO

                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SIZENO, 0 )  AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.SIZENO "
                Case 29     '季節
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 )  AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "
                Case 30     '品区
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.HINKUBN2, 0 )  AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.HINKUBN2 "
                Case 31     '処理計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 32     'カラーNM
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLOR,' ' ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.COLOR "
                Case 33     'サイズNM
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SSIZE,' ' ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.SSIZE "
                Case 34     'アイテムマスタ備考
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.TANTO,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.TANTO , 0) "
                    If blnTable(3) = True Then Else Call subSYOHN_Add()

                Case 35     '定番開始日
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SSDATE,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SSDATE,0) "
                    If blnTable(3) = True Then Else Call subSYOHN_Add()
                Case 36
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "
                    If blnTable(7) = True Then Else Call subTENPO_ADD()
                Case 37
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = True Then Else Call subTENPO_ADD()
                Case 38
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 39
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 40
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 41
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 42
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 43
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 44
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 45
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(intCode)
                Case 46
                    ' KAISYA is a grouped key, so code 46 falls in the first Select's Case Else
                    ' and opens or extends GROUP BY.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(intCode)
                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "
                Case 47
                Case 48
                Case 49
                Case 50
                Case Else
            End Select
        Next
    End Sub

    '*****************************************************************************************************************
    '
    ' 機能説明  : SQL取得データに書加　明細
    '
    '*****************************************************************************************************************
    Private Sub subHACYU_Item(ByVal int取得 As Integer)

        Dim int明細 As Integer
        Dim str取得明細 As String
        Dim str取得 As String

        '   SQL登録
        str取得 = mstr取得(int取得)

        ' Only figures 1 to 3 produce SQL. A flagged figure from 4 to C_明細 adds nothing.
        For int明細 = 1 To C_明細
            ' Figures are checked in index order from 1 to C_明細, so the SUM columns come out in
            ' that order, whatever order the flags were set in.
            If gPara明細(int明細).blnGetFlag Then
                ' The alias joins the prefix from mstr取得(int取得) with the figure's own name. When
                ' the mstr取得 entries differ, one figure fetched under several int取得 values gets a
                ' distinct column for each.
                str取得明細 = str取得 & mstr明細(int明細)
                Select Case int明細
                    Case 1
                        ' The leading comma assumes a key column already precedes it in the select
                        ' list. Placing mstrSQL_Item first would leave a stray comma.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.KOSU   ,0 )) AS " & str取得明細
                    Case 2      'DKIN
                        ' The amount is price times quantity for each row before summing. For rows
                        ' with DKIN 100, KOSU 3 and DKIN 50, KOSU 2, the column is 300 + 100 =
                        ' 400. NVL makes a row with either value null add 0, and a group with only
                        ' nulls gives 0 instead of NULL.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKIN   ,0 ) * NVL(A.KOSU   ,0 )) AS " & str取得明細
                    Case 3      'UKIN
                        ' UKIN follows the same pattern as DKIN, so the two totals stay comparable
                        ' row for row.
                        mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKIN   ,0 ) * NVL(A.KOSU   ,0 )) AS " & str取得明細

                End Select
            End If
        Next

    End Sub

End Class
