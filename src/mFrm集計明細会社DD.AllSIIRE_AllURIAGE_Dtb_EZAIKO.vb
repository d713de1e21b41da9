' Builds aggregate SQL statements using NVL and DECODE for the sales table URTZM and the stock
' table ZAITZ, and prepares the DataTable mdtb明細 that holds the aggregated rows. Each statement
' builder resets the shared mstrSQL_* fragment fields and adds company, slip-type and MKUBN
' filters. Optional condition routines may then add to the From5/Where5 fragments, one aggregate
' column is added per selected detail index, and the fragments are joined into mstrSQL. Every
' aggregate column is aliased mstr取得(acquisition) & mstr明細(detail), the same name subDtb_Item
' gives the matching table column. subDataTable_Name builds the table in three steps: key columns,
' then value columns, then computed totals.
Option Strict Off
Option Explicit On

Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Value 19 equals the detail index that subDtb_Item creates as a String column and for which
    ''' the item builders add no SQL column.
    ''' </summary>
    Private Const C_予５ As Integer = 19
    ''' <summary>
    ''' Upper bound of the acquisition index loops in subDtb_Item and subDtb_Total, so gPara取得 and
    ''' mstr取得 must cover indexes 1 to 70.
    ''' </summary>
    Private Const C_取得 As Integer = 70

    ''' <summary>
    ''' Appends one aggregate column to mstrSQL_Item for each detail flagged in gPara明細, using the
    ''' KOSU, DKEI, UKEI, HSDATE, DKEIS and UKEIS columns of alias A. Unflagged details and indexes
    ''' without a Case branch add nothing. Each fragment begins with a comma, so a select column
    ''' must already precede it in the statement.
    ''' </summary>
    Private Sub subAllSIIRE_Item(ByVal int取得 As Integer)

        Dim int明細 As Integer
        Dim str取得明細 As String
        Dim str取得 As String

        str取得 = mstr取得(int取得)

        For int明細 = 1 To C_明細
            If gPara明細(int明細).blnGetFlag = True Then
                str取得明細 = str取得 & mstr明細(int明細)
                Select Case int明細
                    Case 1

                        '     0)数
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,SUM(NVL(A.KOSU   ,0 )) AS " & str取得明細

                    Case 2
                        '     1)金額(大計)
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,SUM(NVL(A.DKEI   ,0 )) AS " & str取得明細

                    Case 3
                        '     2)売上高(小計)
                        mstrSQL_Item = mstrSQL_Item _
                                         & " ,SUM(NVL(A.UKEI   ,0 )) AS " & str取得明細

                    ' Indexes 9 and 10 together give the date range of each group. Because NVL
                    ' turns a null HSDATE into 0, a single null row makes the minimum 0.
                    Case 9

                        '     8)仕入日範囲（開始）
                        mstrSQL_Item = mstrSQL_Item _
                                    & " ,MIN(NVL(A.HSDATE ,0 )) AS " & str取得明細

                        '     9)仕入日範囲（終了）
                    Case 10
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,MAX(NVL(A.HSDATE ,0 )) AS " & str取得明細


                    Case 14
                        '   13)一般仕入高//金額
                        mstrSQL_Item = mstrSQL_Item _
                               & " ,SUM(NVL(A.DKEIS   ,0 )) AS " & str取得明細


                    Case 15
                        '   14)一般仕入高//売上高
                        mstrSQL_Item = mstrSQL_Item _
                            & " ,SUM(NVL(A.UKEIS   ,0 )) AS " & str取得明細


                    ' Index 19 is matched before 18 and adds no column.
                    Case 19

                    ' COUNT(*) counts every row of the group, including rows whose amount columns
                    ' are null.
                    Case 18
                        ''件数の項目を追加する
                        mstrSQL_Item = mstrSQL_Item _
                                    & " ,COUNT(*) AS " & str取得明細

                    Case Else

                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the full sales aggregate statement into mstrSQL. The fragment fields are module state
    ''' shared with the condition, base and Where routines, so the steps must run in this order:
    ''' reset, filters, optional conditions, base columns, aggregates, Where, then concatenation.
    ''' </summary>
    Private Sub subMake_SQL_AllURIAGE(ByVal int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' gParaヒント(4) supplies the text placed directly after SELECT; the stock builder uses index
        ' 10 instead.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(4).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  URTZM A  "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        ' When gblnKaisya_FT is False, only the single company gintIni会社 is read. Otherwise every
        ' company from gintKaisya_S to gintKaisya_E inclusive is read.
        If gblnKaisya_FT = False Then   'F
            mstrSQL_Where = mstrSQL_Where _
                       & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where _
                            & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        mstrSQL_Group = ""

        subTable_Chk_Clear()

        '区分 Flag等の条件でWhereに追加する項目あり
        '区分： 1;基本伝票 1Ocnt 11:修正伝票 1N1cnt 2:返品伝票　2Ocnt
        '伝票区分Where追加

        mstrSQL_Where = mstrSQL_Where _
                        & "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 ) "

        '単品 ばらの指定

        If gintBaraType = 0 Then
            ' gintBaraType 0 keeps MKUBN 0 and 1, and any other value keeps 0 and 2, so MKUBN 0
            ' rows are included either way.
            mstrSQL_Where = mstrSQL_Where _
                             & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where _
                            & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        ' Cleared here so that these fragments add nothing to the final statement when none of the
        ' condition routines below runs.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        ' The department condition takes precedence. The product condition is applied only when
        ' gblnTanaFlag is False and gblnTanaJanFlag is True.
        If Me.gblnTanaFlag = True Then
            Sub部門条件追加()
        Else
            If Me.gblnTanaJanFlag = True Then
                Sub商品条件追加()
            End If
        End If

        If Me.gblnKIKAKU_KMF = True Then
            Sub企画顧客条件追加() ' kmf
        End If

        ' Runs before the aggregates because each aggregate fragment starts with a comma and needs
        ' a select column before it.
        subURIAGE_基本()

        subAllURIAGE_Item(int取得)

        subURIAGE_Where()  ''上部でWhere句の追加項目が発生するのでここでWhereを作成

        '次の各項目をつなげてSQL文を作成
        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 _
                & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Sales version of the item builder. It maps each flagged detail index to an aggregate over
    ''' URTZM columns and aliases it mstr取得(int取得) &amp; mstr明細(index). Indexes 5, 8 and 19, and any
    ''' index without a branch, add no column.
    ''' </summary>
    Private Sub subAllURIAGE_Item(ByVal int取得 As Integer)

        Dim int明細 As Integer
        Dim str取得明細 As String
        Dim str取得 As String

        str取得 = mstr取得(int取得)

        For int明細 = 1 To C_明細
            If gPara明細(int明細).blnGetFlag = True Then
                str取得明細 = str取得 & mstr明細(int明細)
                Select Case int明細
                    Case 1

                        '     0)数
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,SUM(NVL(A.KOSU   ,0 )) AS " & str取得明細

                    Case 2
                        '     1)金額(大計)
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,SUM(NVL(A.DKEI   ,0 )) AS " & str取得明細

                    Case 3
                        '     2)売上高(小計)
                        mstrSQL_Item = mstrSQL_Item _
                                         & " ,SUM(NVL(A.UKEI   ,0 )) AS " & str取得明細


                    Case 4
                        '     3)売上原価
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,SUM(NVL(A.URKEI  ,0 )) AS " & str取得明細

                    ' VB Case blocks do not fall through, so index 5 adds nothing and only index 6
                    ' gets the distinct count below.
                    Case 5
                    ' DECODE yields A.JAN only when KUBN is 1 and null otherwise, and COUNT
                    ' ignores nulls. For example, rows (KUBN 1, JAN X), (KUBN 1, JAN X) and (KUBN
                    ' 11, JAN Y) give 1.
                    Case 6

                        '     5)商品数　　　1ojan 1n1jan
                        mstrSQL_Item = mstrSQL_Item _
                                    & " , NVL(COUNT(DISTINCT " _
                                    & "(DECODE(A.KUBN,1, " _
                                    & "(A.JAN)" _
                                    & ")" _
                                    & ")),0) AS " & str取得明細

                    ' Gross margin is computed in SQL as SUM(URKEI) minus SUM(DKEI). For example,
                    ' 1000 and 700 give 300.
                    Case 7
                        '     6)粗利額
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,+SUM(NVL(A.URKEI  ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "  -SUM(NVL(A.DKEI   ,0 ))" _
                                     & " AS " & str取得明細

                    ' Index 8 adds no SQL column; its table column is still created by subDtb_Item
                    ' when flagged.
                    Case 8
                        '     7)粗利率
                    Case 9

                        '     8)伝票日範囲（開始）
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,MIN(NVL(A.DDATE ,0 )) AS " & str取得明細

                        '     9)伝票日範囲（終了）
                    Case 10
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,MAX(NVL(A.DDATE ,0 )) AS " & str取得明細

                    ' Sums NEBK per group, with nulls counted as 0.
                    Case 11
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,+SUM(NVL(A.NEBK ,0 )) AS " & str取得明細


                    ' Indexes 12 and 16 both sum URKEIS and differ only in their alias.
                    Case 12
                        '    12)売上原価
                        mstrSQL_Item = mstrSQL_Item _
                                     & " ,SUM(NVL(A.URKEIS  ,0 )) AS " & str取得明細

                    Case 14
                        '   13)一般仕入高//金額
                        mstrSQL_Item = mstrSQL_Item _
                               & " ,SUM(NVL(A.DKEIS   ,0 )) AS " & str取得明細


                    Case 15
                        '   14)一般仕入高//売上高
                        mstrSQL_Item = mstrSQL_Item _
                            & " ,SUM(NVL(A.UKEIS   ,0 )) AS " & str取得明細

                    Case 16
                        '   14)一般仕入高//売上原価
                        mstrSQL_Item = mstrSQL_Item _
                            & " ,SUM(NVL(A.URKEIS   ,0 )) AS " & str取得明細

                    Case 18
                        ''件数の項目を追加する
                        mstrSQL_Item = mstrSQL_Item _
                                    & " ,COUNT(*) AS " & str取得明細

                    Case 19
                        '   17)予備『５』

                    Case Else

                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' The order matters. subDtb_Total reads and sets the Expression of columns that subDtb_Item
    ''' creates, and looking up a column name that does not exist returns Nothing.
    ''' </summary>
    Private Sub subDataTable_Name()


        ''ソート用キー項目追加
        subDtb_Key()


        ''取得項目をデータテーブルに追加
        subDtb_Item()


        ''合計計算をデータテーブルに作成
        subDtb_Total()

    End Sub

    ''' <summary>
    ''' Creates one key column per group slot 0 to mintGROUP_Max, named by mstr基本 of the group
    ''' number in mintGroup, and makes them the composite primary key, so each combination of group
    ''' values can occur in only one row. It also builds strSORT: chosen sort items come first, then
    ''' all group columns.
    ''' </summary>
    Private Sub subDtb_Key()

        Dim int基本 As Integer
        Dim int項目 As Integer
        Dim int基本No As Integer
        Dim sKeys(mintGROUP_Max) As DataColumn

        ''ソート項目の追加 2016/02/26
        strSORT = ""

        ' Each selected sort item adds its name, " DESC " when intSort_Type is 1, and a trailing
        ' comma. For example, item X with type 1 followed by groups A and B gives "X DESC  ,
        ' A,B".
        For int項目 = 1 To C_ソート
            If gParaソート(int項目).blnSort_Flag = True Then
                strSORT = strSORT & gParaソート(int項目).strSort_Name
                If gParaソート(int項目).intSort_Type = 1 Then
                    strSORT = strSORT & " DESC "
                End If
                strSORT = strSORT & " ,  "
            End If
        Next

        ''グループのKEY


        For int基本 = 0 To mintGROUP_Max
            int基本No = mintGroup(int基本)
            Select Case int基本No
                ' Group numbers 26, 32 and 33 are held as text with default ""; every other group
                ' number is Decimal with default 0.
                Case 26, 32, 33
                    sKeys(int基本) = mdtb明細.Columns.Add(mstr基本(int基本No), GetType(String))
                    mdtb明細.Columns(mstr基本(int基本No)).DefaultValue = ""

                Case Else
                    sKeys(int基本) = mdtb明細.Columns.Add(mstr基本(int基本No), GetType(Decimal))
                    mdtb明細.Columns(mstr基本(int基本No)).DefaultValue = 0

            End Select


            ' The first group name gets no leading comma because any sort items before it already
            ' end with one.
            If int基本 = 0 Then
                strSORT = strSORT & mstr基本(int基本No)
            Else
                strSORT = strSORT & "," & mstr基本(int基本No)
            End If
        Next int基本
        ''キーとするカラム（項目）を複数指定可能


        Me.mdtb明細.PrimaryKey = sKeys

    End Sub

    ''' <summary>
    ''' Adds a column for each pair of flagged acquisition and flagged detail, named like the SQL
    ''' aliases. A name produced twice would make Columns.Add throw, so each name pair must be
    ''' unique.
    ''' </summary>
    Private Sub subDtb_Item()

        Dim int取得 As Integer
        Dim int明細 As Integer
        Dim str取得明細 As String

        ' gPara取得 must hold indexes 1 to C_取得, and gPara明細 must hold indexes 1 to C_明細.
        For int取得 = 1 To C_取得

            If gPara取得(int取得).blnGetFlag = True Then
                For int明細 = 1 To C_明細
                    If gPara明細(int明細).blnGetFlag = True Then

                        ' Details 19 and 20 are text columns with default ""; all others are
                        ' Decimal with default 0.
                        If (int明細 = 20 Or int明細 = 19) Then
                            str取得明細 = mstr取得(int取得) & mstr明細(int明細)
                            mdtb明細.Columns.Add(str取得明細, GetType(String))
                            mdtb明細.Columns(str取得明細).DefaultValue = ""
                        Else

                            'データテーブルに集計用項目の追加
                            str取得明細 = mstr取得(int取得) & mstr明細(int明細)
                            mdtb明細.Columns.Add(str取得明細, GetType(Decimal))
                            mdtb明細.Columns(str取得明細).DefaultValue = 0

                            ' Acquisitions 41 to 49 are total columns. Their Expression starts
                            ' empty, and subDtb_Total extends it.
                            If int取得 > 40 And int取得 < 50 Then
                                mdtb明細.Columns(str取得明細).Expression = ""
                            End If
                        End If

                    End If
                Next


            End If


        Next int取得


    End Sub

    ''' <summary>
    ''' Turns each flagged total acquisition 41 to 49 into a computed column. Per detail it adds or
    ''' subtracts the same detail's column of every acquisition outside 40 to 49, following that
    ''' acquisition's intTotal41 to intTotal49 setting.
    ''' </summary>
    Private Sub subDtb_Total()

        Dim int取得 As Integer
        Dim int明細 As Integer
        Dim int集計 As Integer

        Dim str取得明細 As String
        Dim str集計名 As String
        Dim exp As String      ''データテーブルに作成するカラムで追加した式を保持

        ''合計項目
        For int取得 = 41 To 49
            If gPara取得(int取得).blnGetFlag = True Then

                For int明細 = 1 To C_明細
                    If gPara明細(int明細).blnGetFlag = True Then

                        ''各項目の合計 ＝ 各集計項目の合計
                        '' [合計項目Ｎo]合計 =集計項目[No]-集計項目[No]
                        str取得明細 = mstr取得(int取得) & mstr明細(int明細)
                        ' Starts from the expression already on the column, which subDtb_Item left
                        ' empty, so the first term begins with its sign.
                        exp = mdtb明細.Columns(str取得明細).Expression


                        For int集計 = 1 To C_取得

                            ' Indexes 40 to 49 are never summed, so a total never refers to itself
                            ' or to another total.
                            If (int集計 >= 40 And int集計 <= 49) Then

                            Else
                                ''計算区分
                                Select Case int取得
                                    ' intTotal41 0 leaves the source out, 1 adds it, and any other
                                    ' value subtracts it. For example, acquisition 1 set to 1 and
                                    ' acquisition 3 set to 2 give "+" & mstr取得(1) & d & "-" &
                                    ' mstr取得(3) & d for detail name d.
                                    Case 41
                                        If gPara取得(int集計).intTotal41 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal41 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    Case 42
                                        If gPara取得(int集計).intTotal42 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal42 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    Case 43
                                        If gPara取得(int集計).intTotal43 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal43 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    Case 44
                                        If gPara取得(int集計).intTotal44 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal44 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    Case 45
                                        If gPara取得(int集計).intTotal45 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal45 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    Case 46
                                        If gPara取得(int集計).intTotal46 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal46 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    Case 47
                                        If gPara取得(int集計).intTotal47 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal47 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    Case 48
                                        If gPara取得(int集計).intTotal48 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal48 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                    ' Cases 42 to 49 repeat the rule for their own intTotal field,
                                    ' so a new total index needs both a field and a case here.
                                    Case 49
                                        If gPara取得(int集計).intTotal49 = 0 Then
                                            GoTo Next集計
                                        Else
                                            str集計名 = mstr取得(int集計) & mstr明細(int明細)
                                            If gPara取得(int集計).intTotal49 = 1 Then
                                                exp = exp & "+" & str集計名
                                            Else
                                                exp = exp & "-" & str集計名
                                            End If
                                        End If

                                End Select

                                ' The expression is reassigned after every term, so each source
                                ' column it names must already exist in mdtb明細, or setting
                                ' Expression fails.
                                mdtb明細.Columns(str取得明細).Expression = exp

                            End If

' Reached on a 0 setting, so that source is skipped without touching the expression.
Next集計:
                        Next


                    End If

                Next int明細


            End If


        Next int取得

    End Sub

    ''' <summary>
    ''' Builds the stock aggregate statement over ZAITZ in the same fragment order as the sales
    ''' builder. It has no slip-type filter and no KIKAKU condition, and uses the ZAIKO base and
    ''' EZAIKO Where routines.
    ''' </summary>
    Private Sub subMake_SQL_EZAIKO(ByVal int取得 As Integer)

        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        mstrSQL_Head = mstrSQL_Head & gParaヒント(10).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  ZAITZ A "
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        ''会社指定
        ''またはF or Tの判断
        If gblnKaisya_FT = False Then   'F
            mstrSQL_Where = mstrSQL_Where _
                       & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where _
                            & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If


        mstrSQL_Group = ""

        subTable_Chk_Clear()

        ' Same MKUBN rule as the sales builder: type 0 keeps 0 and 1, and any other value keeps 0
        ' and 2.
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where _
                             & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where _
                            & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""

        ' As in the sales builder, the department condition wins over the product condition.
        If Me.gblnTanaFlag = True Then
            Sub部門条件追加()
        Else
            If Me.gblnTanaJanFlag = True Then
                Sub商品条件追加()
            End If
        End If

        ' Base columns come first because every stock aggregate fragment also begins with a comma.
        subZAIKO_基本()

        subEZAIKO_Item(int取得)

        subEZAIKO_Where()

        mstrSQL = mstrSQL_Head & mstrSQL_Item & mstrSQL_From & mstrSQL_From5 _
                & mstrSQL_Where & mstrSQL_Where5 & mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Only acquisitions 4 and 5 have stock columns; any other value adds no aggregate column to
    ''' the statement.
    ''' </summary>
    Private Sub subEZAIKO_Item(ByVal int取得 As Integer)

        Select Case int取得
            Case 4
                ''棚卸
                subItem_04(int取得)
            Case 5
                ''一般移動
                subItem_05(int取得)

        End Select

    End Sub

    ''' <summary>
    ''' Aggregates the TA-prefixed ZAITZ columns for details 1, 2, 3, 14 and 15. Other flagged
    ''' details add no SQL column, although subDtb_Item still creates their table columns.
    ''' </summary>
    Private Sub subItem_04(ByVal int取得 As Integer)

        Dim int明細 As Integer
        Dim str取得明細 As String
        Dim str取得 As String

        str取得 = mstr取得(int取得)

        For int明細 = 1 To C_明細
            If gPara明細(int明細).blnGetFlag = True Then
                str取得明細 = str取得 & mstr明細(int明細)
                Select Case int明細
                    Case 1

                        '     0)数
                        mstrSQL_Item = mstrSQL_Item _
                                     & " , + SUM(NVL(A.TAKOSU   ,0 )) AS " & str取得明細

                    Case 2
                        '     1)金額(大計)
                        mstrSQL_Item = mstrSQL_Item _
                                     & " , + SUM(NVL(A.TADKEI   ,0 )) AS " & str取得明細

                    Case 3
                        '     2)売上高(小計)
                        mstrSQL_Item = mstrSQL_Item _
                                        & " , + SUM(NVL(A.TAUKEI   ,0 )) AS " & str取得明細

                    ' These indexes have no stock column and add nothing.
                    Case 4
                    Case 5

                    Case 6


                    Case 7


                    Case 8
                        '     7)粗利率
                    Case 9

                    Case 10

                    Case 11

                    Case 12


                    Case 14
                        '   13)一般仕入高//金額
                        mstrSQL_Item = mstrSQL_Item _
                               & " , + SUM(NVL(A.TADKEIS  ,0 )) AS " & str取得明細


                    Case 15
                        '   14)一般仕入高//売上高
                        mstrSQL_Item = mstrSQL_Item _
                            & " , + SUM(NVL(A.TAUKEIS  ,0 )) AS " & str取得明細

                    ' Exit Select leaves the Select with nothing added, the same result as an
                    ' empty branch.
                    Case 16
                        Exit Select
                        '   14)一般仕入高//売上原価

                    Case 18

                    Case 19
                        '   17)予備『５』

                    Case Else

                End Select

            End If
        Next

    End Sub

    ''' <summary>
    ''' Mirrors subItem_04 using the TY-prefixed ZAITZ columns for the same detail indexes 1, 2, 3,
    ''' 14 and 15.
    ''' </summary>
    Private Sub subItem_05(ByVal int取得 As Integer)

        Dim int明細 As Integer
        Dim str取得 As String
        Dim str取得明細 As String

        str取得 = mstr取得(int取得)

        For int明細 = 1 To C_明細
            If gPara明細(int明細).blnGetFlag = True Then
                str取得明細 = str取得 & mstr明細(int明細)
                Select Case int明細
                    Case 1

                        '     0)数
                        mstrSQL_Item = mstrSQL_Item _
                                     & " , + SUM(NVL(A.TYKOSU   ,0 )) AS " & str取得明細

                    Case 2
                        '     1)金額(大計)
                        mstrSQL_Item = mstrSQL_Item _
                                     & " , + SUM(NVL(A.TYDKEI   ,0 )) AS " & str取得明細

                    Case 3
                        '     2)売上高(小計)
                        mstrSQL_Item = mstrSQL_Item _
                                        & " , + SUM(NVL(A.TYUKEI   ,0 )) AS " & str取得明細


                    Case 4

                    Case 5

                    Case 6


                    Case 7


                    Case 8
                        '     7)粗利率
                    Case 9

                    Case 10

                    Case 11

                    Case 12


                    Case 14
                        '   13)一般仕入高//金額
                        mstrSQL_Item = mstrSQL_Item _
                                & " , + SUM(NVL(A.TYDKEIS  ,0 )) AS " & str取得明細


                    Case 15
                        '   14)一般仕入高//売上高
                        mstrSQL_Item = mstrSQL_Item _
                                & " , + SUM(NVL(A.TYUKEIS  ,0 )) AS " & str取得明細

                    ' As in subItem_04, index 16 adds no column.
                    Case 16
                        Exit Select
                        '   14)一般仕入高//売上原価

                    Case 18


                    Case 19
                        '   17)予備『５』

                    Case Else

                End Select

            End If
        Next

    End Sub

End Class
