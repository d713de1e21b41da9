' Builds an aggregate SELECT over the YOSAN table (alias A) as string fragments in the form's
' mstrSQL_* fields, then joins them into mstrSQL. subMake_SQL_YOSAN resets the fragments and sets
' the company filter. subYOSAN_基本 then picks a select-list builder by the kind number int取得 (27,
' 28, 29, 30 or 38) and builds the HAVING clause, after which subYOSAN_Item and subYOSAN_Where are
' called. Each builder walks the item numbers in mintGroup, adding one column per item to
' mstrSQL_Head and, for items read from a real column, that column to mstrSQL_Group. The builders
' only append, and they test mstrSQL_Group for emptiness, so the resets in subMake_SQL_YOSAN must
' run before them.
Option Strict Off
Option Explicit On
Partial Public Class mFrm集計明細会社DD
	Inherits System.Windows.Forms.Form




    ''' <summary>
    ''' Produces the finished statement in mstrSQL for analysis kind int取得. It resets every fragment
    ''' field first, then fills them through the called builders, and finally concatenates them. For
    ''' a kind other than 27, 28, 29, 30 or 38, none of the per-kind builders runs, so the select
    ''' list holds only what subYOSAN_Item appends after " SELECT ".
    ''' </summary>
    Private Sub subMake_SQL_YOSAN(ByVal int取得 As Integer)
        '=========================================================
        '機能：予算項目入力SQL文の設定


        mstrSQL = ""

        ' Builders append columns after this keyword and put a comma only before the second and
        ' later items, so the list starts with no leading comma.
        mstrSQL_Head = " SELECT "
        ' Left empty here; it is filled only by subYOSAN_Item and goes straight after the column
        ' list built into mstrSQL_Head.
        mstrSQL_Item = ""

        mstrSQL_From = " FROM  YOSAN A "
        ' Starts as a single space, so the WHERE text below is appended to a clause that is
        ' otherwise empty.
        mstrSQL_Where = " "

        '全社チェック
        If gblnKaisya_FT = False Then
            ' The company number is concatenated into the SQL as a literal. For example, gintIni会社
            ' = 3 gives " WHERE A.KAISYA = 3".
            mstrSQL_Where = mstrSQL_Where & " WHERE A.KAISYA = " & gintIni会社
        Else
            ' BETWEEN includes both ends. For example, gintKaisya_S = 1 and gintKaisya_E = 5 keep
            ' companies 1 through 5.
            mstrSQL_Where = mstrSQL_Where & " WHERE A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        ' Must be empty before the builders run, because each builder opens " GROUP BY " only when
        ' it finds this field empty. Leftover text from an earlier build would make them append a
        ' comma instead.
        mstrSQL_Group = ""
        ' Reset for safety, although subWhere_Yosan_Up0 later assigns it from scratch on every
        ' path.
        mstrHAVING_Yosan = ""
        ' From5 and Where5 are joined straight after the main FROM and WHERE text, so anything
        ' added by join or condition subroutines lands there. Both are cleared before any of those
        ' subroutines run.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        '----------------------------------------------------------------------------------------
        If int取得 = 27 Then
            ' This extra condition step runs only for kind 27 and only when gblnTanaFlag is True.
            ' It runs after the fragments are cleared, so what it adds is kept.
            If gblnTanaFlag = True Then Call Sub部門条件追加_予算()
        End If
        '-----------------------------------------------------------------------------

        Call subTable_Chk_Clear() 'フィルドテーブルフラグクリア

        'クェリー作成
        Call subYOSAN_基本(int取得)
        ' The select columns and HAVING are already in place when the item and WHERE steps run, so
        ' those steps extend the fragments rather than start them.
        Call subYOSAN_Item(int取得)
        Call subYOSAN_Where(int取得)

        ' The order matters for valid SQL: the column list comes before FROM, joins come before
        ' the WHERE text, and GROUP BY must come before HAVING. Empty fragments simply add
        ' nothing.
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group & mstrHAVING_Yosan

    End Sub

    ''' <summary>
    ''' Sends each kind to its own select-list builder. An unknown kind matches no Case and adds no
    ''' columns. The HAVING clause is still built for every kind afterwards.
    ''' </summary>
    Private Sub subYOSAN_基本(ByVal int取得 As Integer)
        '========================================================================
        'SQL項目区分別にSQL文を作成

        Select Case int取得
            Case 27
                Call subYOSAN_基本_27()
            Case 28
                Call subYOSAN_基本_28()
            Case 29
                Call subYOSAN_基本_29()
            Case 30
                Call subYOSAN_基本_30()
            ' Kind 38 has its own builder, in which the code column is item 34 rather than 6, 7 or
            ' 11.
            Case 38 '御中元御歳暮ランキング
                Call subYOSAN_基本_38()
        End Select

        ' Runs after the kind-specific builder on every path, so mstrSQL_HAVING_Yosan reflects the
        ' current gPara明細 flags whatever kind was chosen.
        Call subWhere_Yosan_Up0()

    End Sub

    ''' <summary>
    ''' Builds a HAVING clause that keeps a group only when at least one flagged amount column sums
    ''' above zero. Items 1, 3, 6 and 9 are never tested.
    ''' </summary>
    Private Sub subWhere_Yosan_Up0()
        '================================================================================
        '機能予算入力HAVING

        Dim i As Integer
        ' Counts the conditions appended so far. It decides both the OR separators and whether the
        ' clause is kept at all.
        Dim intCnt As Integer

        '------------------------------------------------------------------------------------

        ' 14 is the highest index the loop below reads from gPara明細, so that array must reach it.

        intCnt = 0
        ' Opened on trust; the closing line drops the whole text when intCnt stays 0.
        mstrHAVING_Yosan = " HAVING ( "

        For i = 1 To 14
            '予算入力項目で対象になるものだけを設定する
            Select Case i

                ' Only these item numbers carry an amount column. Any other index up to 14 is
                ' skipped even if its blnGetFlag is True.
                Case 2, 4, 5, 7, 8, 10, 11, 12, 13, 14
                    '金額は0円以上
                    If gPara明細(i).blnGetFlag = True Then
                        intCnt = intCnt + 1
                        ' Conditions are joined with OR. For example, flags on items 2 and 4 give
                        ' " HAVING ( SUM(NVL(A.SIIRE ,0 )) > 0 OR SUM(NVL(A.URIAGE ,0 )) > 0 )",
                        ' which keeps a group when either sum is positive.
                        If intCnt > 1 Then mstrHAVING_Yosan = mstrHAVING_Yosan & " OR "

                        ' Maps each item number to one YOSAN column. NVL turns nulls into 0, so a
                        ' group whose values are all null sums to 0 and fails the test.
                        Select Case i
                            Case 2 '仕入
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.SIIRE  ,0 )) > 0 "
                            Case 4 '売上
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.URIAGE ,0 )) > 0 "
                            Case 5 '在庫
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.ZAIKO  ,0 )) > 0 "
                            Case 7 '粗利
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.ARARI  ,0 )) > 0 "
                            Case 8 '粗利率
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.ARITU  ,0 )) > 0 "
                            ' Items 10 to 14 test the columns with the trailing 1 (URIAGE1,
                            ' SIIRE1, ARARI1, ZAIKO1, ARITU1), while items 2 to 8 test the
                            ' unsuffixed ones.
                            Case 10  '売上
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.URIAGE1 ,0 )) > 0 "
                            Case 11  '仕入
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.SIIRE1  ,0 ))  > 0 "
                            Case 12  '粗利
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.ARARI1  ,0 ))  > 0 "
                            Case 13  '在庫
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.ZAIKO1  ,0 ))  > 0 "
                            Case 14  '粗利率
                                mstrHAVING_Yosan = mstrHAVING_Yosan & " SUM(NVL(A.ARITU1  ,0 ))  > 0 "
                        End Select

                    End If

            End Select
        Next

        ' With no amount item flagged there is no condition, so no HAVING clause is written.
        If intCnt = 0 Then mstrHAVING_Yosan = "" Else mstrHAVING_Yosan = mstrHAVING_Yosan & " )"
    End Sub


    ''' <summary>
    ''' Select-list builder for kind 27. mintGroup must hold at least mintGROUP_Max + 1 item
    ''' numbers, and mstr基本 must have an entry for each of them, because each column is named after
    ''' that entry. Items 1, 3, 6, 29 and 46 come from YOSAN columns and are grouped; any other
    ''' number becomes a constant 0 column.
    ''' </summary>
    Private Sub subYOSAN_基本_27()
        Dim I As Integer
        Dim AR_i As Integer
        '================================================================================
        'SELECT文 顧客分析
        '
        'AR_i  := 処理項目


        For I = 0 To mintGROUP_Max
            ' Item numbers are processed in the order stored in mintGroup, so the result columns
            ' follow that order.
            AR_i = mintGroup(I)

            'GROUP BY文項目設定
            If I > 0 Then
                ' Item 0 adds no comma. For example, items {1, 2} give " SELECT NVL(A.YMD , 0 ) AS
                ' <name1> , 0 AS <name2>".
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            ' This list must name exactly the item numbers that append to mstrSQL_Group below.
            ' Items that only emit a constant column get a comma in the select list but none
            ' in GROUP BY. The first item that appends to mstrSQL_Group opens GROUP BY instead of a
            ' comma.
            Select Case AR_i
                Case 1, 3, 6, 29
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                ' Item 46 does the same GROUP BY bookkeeping as the items above, because it too
                ' appends a grouping column below.
                Case 46
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case Else
            End Select

            '項目設定
            Select Case AR_i
                Case 1  '年月
                    ' The select list wraps the column in NVL, while GROUP BY uses the bare
                    ' column. This is accepted because the selected expression depends only on a
                    ' grouped column.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.YMD , 0 ) AS  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.YMD "

                Case 2 '前会計対比
                    ' A constant column keeps this item's name in the result without needing any
                    ' grouping.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 3  '店舗
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "

                Case 4   '新規客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 5  '総客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 6  'コード
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.CD , 0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.CD "

                Case 7 'ALL客単価
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 8  '終日対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 9   '同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 10  '累計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 11 '昨年同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 12 '昨年終日対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 13 '昨年同月累計比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 14 '客数比較対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 15 '新規客数前会計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 16 '新規総客数比較
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 17 'ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 18 'HCT対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 19
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 20
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 21
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 22
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 23
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 24
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 25
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 26
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 27
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 28
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 29
                    ' The alias follows the expression without AS, which SQL accepts. The GROUP BY
                    ' entry for this item was opened above through the 29 in the list.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 )  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "

                Case 46  '基本項目
                    ' Company number column, grouped like the others. With a BETWEEN company range
                    ' it splits the totals per company.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(AR_i) '項目名称

                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "

                ' Any item number not listed still produces a column, so the column count always
                ' equals mintGROUP_Max + 1.
                Case Else
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称
            End Select

        Next I
    End Sub

    ''' <summary>
    ''' Select-list builder for kind 28. It matches kind 27 except that the code column is item 7
    ''' instead of 6, and item 31 reads CYOUAI from alias H.
    ''' </summary>
    Private Sub subYOSAN_基本_28()
        '================================================================================
        'SELECT文 顧客分析-顧客商品
        '
        'AR_i  := 処理項目



        Dim I As Integer
        Dim AR_i As Integer

        For I = 0 To mintGROUP_Max
            ' The same item number can mean a different column in each kind's builder. For
            ' example, item 6 is the code here in kind 27, but a constant 0 column in kind 28.
            AR_i = mintGroup(I)

            'GROUP BY文項目設定
            If I > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            ' The first item that appends to mstrSQL_Group opens GROUP BY instead of a comma.
            Select Case AR_i
                ' Item 31 joins this list because it appends H.CYOUAI to GROUP BY below.
                Case 1, 3, 7, 29, 31
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case 46
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case Else
            End Select

            '項目設定
            Select Case AR_i
                Case 1  '年月
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.YMD, 0 ) AS  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.YMD "

                Case 2 '前会計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 3  '店舗
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO, 0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "

                Case 4   '新規客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 5  '総客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 6 'ALL客単価
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 7  'コード
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.CD, 0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.CD "

                Case 8   '前期対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 9  '同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 10 '累計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 11 '昨年同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 12 '昨年終日対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 13 '昨年同月累計比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 14 '客数比較対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 15 '新規客数前会計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 16 '新規総客数比較
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 17 'ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 18 'HCT対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 19
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 20
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 21
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 22
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 23
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 24
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 25
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 26
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 27
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 28
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 29
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 )  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "
                Case 31
                    ' Alias H is not declared in mstrSQL_From, so this column needs the join step
                    ' below to have added H.
                    mstrSQL_Head = mstrSQL_Head & " NVL(H.CYOUAI, 0 )  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " H.CYOUAI "
                    ' The join call is made only while blnTable(6) is False, so whether it runs
                    ' depends on that flag's state when this item is reached.
                    If blnTable(6) = False Then Call subSIIRE_ADD_YOSAN()

                Case 46  '基本項目
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(AR_i) '項目名称

                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "

                Case Else
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称
            End Select

        Next I
    End Sub

    ''' <summary>
    ''' Select-list builder for kind 29. Here the code column A.CD is item 11, and items 6 to 10 and
    ''' 12 to 28 become constant 0 columns.
    ''' </summary>
    Private Sub subYOSAN_基本_29()
        '================================================================================
        'SELECT文 交差分析
        '
        'AR_i  := 処理項目

        Dim I As Integer
        Dim AR_i As Integer

        For I = 0 To mintGROUP_Max
            ' The item-number meanings differ from kind 28, so the same mintGroup contents would
            ' give different SQL under each kind.
            AR_i = mintGroup(I)

            'GROUP BY文項目設定
            If I > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            ' The first item that appends to mstrSQL_Group opens GROUP BY instead of a comma.
            Select Case AR_i
                ' Item 11 is in this list because it is the grouped code column in this kind.
                Case 1, 3, 11, 29
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case 46
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case Else
            End Select

            '項目設定
            Select Case AR_i
                Case 1  '年月
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.YMD,0 ) AS  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.YMD "

                Case 2 '前会計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 3  '店舗
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "

                Case 4   '新規客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 5  '総客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 6   '前期対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 7  '同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 8  '累計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 9 '昨年同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 10 '昨年終日対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                ' Code column for this kind. If the item number changes, it must also change in
                ' the GROUP BY list above, or the comma or GROUP BY opener goes missing.
                Case 11  'コード
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.CD, 0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.CD "

                Case 12 '新規客数前会計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 13 '前年象徴月
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 14 '前年ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 15 'ゲスト総客数比較
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 16 'ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 17
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 18
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 19
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 20
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 21
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 22
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 23
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 24
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 25
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 26
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 27
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 28
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 29
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 )  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "

                Case 46  '基本項目
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(AR_i) '項目名称

                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "

                Case Else
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称
            End Select

        Next I

    End Sub

    ''' <summary>
    ''' Select-list builder for kind 30. Item 11 is a constant 0 here, and items 36 and 37 read GRUP
    ''' and GYOUTAICD from alias I, with the join made through subTENPO_ADD.
    ''' </summary>
    Private Sub subYOSAN_基本_30()
        '================================================================================
        'SELECT文 交差分析
        '
        'AR_i  := 処理項目

        Dim I As Integer
        Dim AR_i As Integer

        For I = 0 To mintGROUP_Max
            ' Apart from items 36 and 37, every grouped column comes from alias A.
            AR_i = mintGroup(I)

            'GROUP BY文項目設定
            If I > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            ' The first item that appends to mstrSQL_Group opens GROUP BY instead of a comma.
            Select Case AR_i
                ' Items 36 and 37 are listed because they append I-columns to GROUP BY below.
                Case 1, 3, 29, 36, 37
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case 46
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case Else
            End Select

            '項目設定
            Select Case AR_i
                Case 1  '年月
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.YMD,0 ) AS  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.YMD "

                Case 2 '前会計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 3  '店舗
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "

                Case 4   '新規客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 5  '総客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 6   '前期対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 7  '同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 8  '累計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 9 '昨年同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 10 '昨年終日対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 11  'コード
                    ' Unlike kinds 28 and 29, the code item adds no A.CD column and no grouping
                    ' here.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 12 '新規客数前会計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 13 '前年象徴月
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 14 '前年ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i)

                Case 15 'ゲスト総客数比較
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 16 'ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 17
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 18
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 19
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 20
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 21
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 22
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 23
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 24
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 25
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 26
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 27
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 28
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 29
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 )  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "

                Case 30
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 31
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 32
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 33
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 34
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 35
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 36
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "

                    ' Items 36 and 37 share this same blnTable(7) guard before calling
                    ' subTENPO_ADD.
                    If blnTable(7) = False Then Call subTENPO_ADD()

                Case 37
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "

                    ' When both 36 and 37 are chosen, the second call is skipped only if the first
                    ' one left blnTable(7) True.
                    If blnTable(7) = False Then Call subTENPO_ADD()

                Case 46  '基本項目
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(AR_i) '項目名称

                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "

                Case Else
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称
            End Select

        Next I

    End Sub

    ''' <summary>
    ''' Select-list builder for kind 38. The code column A.CD is item 34, while item 11 is a
    ''' constant 0. No other table alias is used, so no join subroutine is called.
    ''' </summary>
    Private Sub subYOSAN_基本_38()
        '================================================================================
        'SELECT文 交差分析
        '
        'AR_i  := 処理項目

        Dim I As Integer
        Dim AR_i As Integer

        For I = 0 To mintGROUP_Max
            ' As in the other builders, the loop covers indexes 0 through mintGROUP_Max inclusive.
            AR_i = mintGroup(I)

            'GROUP BY文項目設定
            If I > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            ' The first item that appends to mstrSQL_Group opens GROUP BY instead of a comma.
            Select Case AR_i
                ' Item 34 takes the place that item 6, 7 or 11 has in the other builders' grouped
                ' lists.
                Case 1, 3, 29, 34
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case 46
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case Else
            End Select

            '項目設定
            Select Case AR_i
                Case 1  '年月
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.YMD,0 ) AS  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.YMD "

                Case 2 '前会計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 3  '店舗
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "

                Case 4   '新規客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 5  '総客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 6   '前期対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 7  '同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 8  '累計対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 9 '昨年同月対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 10 '昨年終日対比
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 11  'コード
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 12 '新規客数前会計
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 13 '前年象徴月
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 14 '前年ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) 

                Case 15 'ゲスト総客数比較
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 16 'ゲスト客数
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 17
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 18
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 19
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 20
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(AR_i) '項目名称

                Case 21
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 22
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 23
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 24
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 25
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 26
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 27
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 28
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称

                Case 29
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 )  " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "


                Case 34
                    ' Code column for this kind. It is grouped on A.CD through the 34 in the list
                    ' above.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.CD, 0 ) AS " & mstr基本(AR_i) '項目名称

                    '他のテーブルに同一フィールドがある場合追加する
                    mstrSQL_Group = mstrSQL_Group & " A.CD "

                Case 46  '基本項目
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(AR_i) '項目名称

                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "

                Case Else
                    ' Numbers 30 to 33 and 35 to 45, like any other unlisted number, fall through
                    ' to here and become constant 0 columns.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(AR_i) '項目名称
            End Select

        Next I

    End Sub


End Class
