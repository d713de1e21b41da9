Option Strict Off
Option Explicit On

Imports clsSNAME
Imports clsZAIDY

Partial Public Class mFrm集計明細会社DD
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Walks mintGroup from index 0 to mintGROUP_Max inclusive and adds one select column per code,
    ''' in that order. For example, codes {1, 12, 3} give a head of "NVL(A.SDATE,0) AS .. , 0 AS ..
    ''' , NVL(A.TENPO,0) AS .." and a group of "GROUP BY A.SDATE , A.TENPO".
    ''' </summary>
    Private Sub subTANAAll_基本()
        Dim i As Integer
        Dim int基本 As Integer

        For i = 0 To mintGROUP_Max
            ' The code both picks the case below and indexes mstr基本, whose entry becomes the
            ' column alias.
            int基本 = mintGroup(i)

            ' Only the first item adds no leading comma to the select list.
            If i > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If

            ' These are exactly the codes that later emit a constant "0 AS" column. A constant
            ' needs no grouping, so jumping past the separator keeps the GROUP BY list free of an
            ' empty entry between commas.
            Select Case int基本
                Case 12, 13, 18, 20 To 25, 30 To 31, 38 To 45, 47 To 50
                    GoTo Next_INDEX
            End Select

            ' The first item with a group expression opens the GROUP BY clause.
            If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "

' Both paths meet here, so every code still gets its select column; only grouped codes have a
' separator waiting in mstrSQL_Group.
Next_INDEX:

            Select Case int基本

                Case 1 '年月日
                    ' Columns of alias A are grouped on the bare column while the select list
                    ' wraps them in Oracle's NVL. A NULL group and a 0 group therefore stay
                    ' separate rows, although both display as 0.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SDATE,  0 ) AS  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.SDATE "
                Case 2 '伝票NO
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.STIME,  0 ) AS  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.STIME "
                Case 3 '店部門
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "
                Case 4 '部門
                    mstrSQL_Head = mstrSQL_Head & " NVL(C.GRUP,  0 ) AS " & mstr基本(int基本)
                    ' For joined aliases the GROUP BY repeats the same NVL expression as the
                    ' select list. That keeps the selected expression a grouped one, and it merges
                    ' NULL and 0 into one group.
                    mstrSQL_Group = mstrSQL_Group & " NVL(C.GRUP,0) "

                    ' Code 4 reads alias C. It calls subBUMON_Add only while blnTable(1) is False,
                    ' and subBUNRI_Add only while blnTable(2) is False.
                    If blnTable(1) = False Then
                        subBUMON_Add()
                    End If

                    If blnTable(2) Then

                    Else
                        subBUNRI_Add()
                    End If
                Case 5 '仕入先
                    mstrSQL_Head = mstrSQL_Head & " NVL(B.GRUP,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(B.GRUP,0) "

                    ' Code 5 reads alias B but relies on the same blnTable(1) guard and
                    ' subBUMON_Add call as code 4.
                    If blnTable(1) = False Then
                        subBUMON_Add()
                    End If
                Case 6 '倉庫
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.BUMON,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.BUMON "
                Case 7 '購入先
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SIIRE,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.SIIRE "
                Case 8 '製 　 　 　造
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.MAKER,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.MAKER "
                Case 9 '種別
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.CLASS,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.CLASS,0) "

                    ' Codes 9, 14, 15, 19, 34 and 35 all read alias D, and each checks blnTable(3)
                    ' before calling subSYOHN_Add. When several of them are selected, each one
                    ' repeats the check.
                    If blnTable(3) Then
                    Else
                        subSYOHN_Add()
                    End If

                Case 10 'JANｺｰﾄﾞ
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.JAN,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.JAN "

                Case 11 '担当者
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TANTO,  0 )  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.TANTO "
                Case 12 '取引先
                    ' Constant columns keep the column position and alias for this code without
                    ' reading any table or adding to GROUP BY.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)
                Case 13 '売場
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)
                Case 14 '商品
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SYUKYU,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SYUKYU,0) "

                    If blnTable(3) Then
                    Else
                        subSYOHN_Add()
                    End If

                Case 15 '報告書№
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.REPOT,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.REPOT,0) "
                    If blnTable(3) Then
                    Else
                        subSYOHN_Add()
                    End If
                Case 16 '棚番号
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TANA,  0 )  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.TANA "
                Case 17 '発注番号
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.HTNO,  0 )  " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.HTNO "
                Case 18 'サブクラス
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 19 'ｲﾝｼｭ最高品目名
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.ITAK,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.ITAK,0) "

                    If blnTable(3) Then
                    Else
                        subSYOHN_Add()
                    End If
                Case 20 'ｲﾝｼｭ中項目
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 21 'ｲﾝｼｭ中項目
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 22 '品種
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 23 '商品コード6
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 24 'ﾊﾟｿｺﾝ型番
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 25 'MSｺｰﾄﾞ
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 26 '品番
                    ' Text columns such as 品番, 色 and サイズ default to a single space instead of 0
                    ' when NULL.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.HINBAN,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.HINBAN "

                Case 27 '色NO
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLONO, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.COLONO "

                Case 28 '有りサイズNO
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SIZENO, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.SIZENO "
                Case 29 '季節
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "
                Case 30 '展開先
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 31 '展開後売価
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 32 '色
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLOR,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.COLOR "

                Case 33 'サイズ
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SSIZE,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.SSIZE "

                Case 34 '手入力担当者コード
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.TANTO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.TANTO,0) "

                    If blnTable(3) Then
                    Else
                        subSYOHN_Add()
                    End If

                Case 35 '手入力締め日
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SSDATE,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SSDATE,0) "

                    If blnTable(3) Then
                    Else
                        subSYOHN_Add()
                    End If
                Case 36 '店舗グループ
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "

                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If
                Case 37 '業態コード
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "

                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If

                Case 38 '部分品目　最高部分品目
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 39 '部分品目　部分中項目
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 40 '部分品目　部分中項目
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 41 '在庫区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 42 '発注区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 43 '商品コード1
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 44 '商品コード2
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 45 '商品コード3
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 46 '会社
                    ' Code 46 groups on A.KAISYA, which gives one output row per value of that
                    ' column.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "

                Case 47 '　７０番台計上区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 48 '　値入区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 49 '　中計，総合計区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 50 '　強制現在庫マイナス
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
            End Select

        Next

    End Sub
	''' <summary>
	''' Appends one SUM column to mstrSQL_Item for each measure whose gPara明細 entry has blnGetFlag
	''' set. Columns appear in index order from 1 to C_明細, and each one starts with a comma. The
	''' text is therefore meant to follow the head columns that subTANAAll_基本 builds.
	''' </summary>
	Private Sub subTANAAll_Item(ByVal int取得 As Integer)
        Dim i As Integer
        Dim str別 As String

        ' The entry chosen by int取得 prefixes every alias. Building the items again with a
        ' different int取得 therefore yields different column names for the same measure, provided
        ' the two mstr取得 entries differ.
        str別 = mstr取得(int取得)

        ' Only entries 1 to C_明細 are read, so gPara明細 must be sized to at least C_明細.
        For i = 1 To C_明細
            With gPara明細(i)
                If .blnGetFlag Then
                    Dim strMei As String

                    ' The alias is the prefix followed by the measure's own name from mstr明細(i).
                    strMei = str別 & mstr明細(i)

                    Select Case i
                        Case 1
                            ' Each measure is summed with NVL(...,0), so NULL rows count as zero.
                            ' The SUM needs no GROUP BY entry because it is an aggregate.
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.KOSU   ,0 )) AS " & strMei
                        Case 2
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKEI   ,0 )) AS " & strMei
                        Case 3
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEI   ,0 )) AS " & strMei
                        ' A flagged index in this range adds no SQL column.
                        Case 4, 5, 6, 7, 8, 9, 10
                            '個数　定価計、売価計から計算します

                        Case 14
                            ' Indexes 14 and 15 sum A.DKEIS and A.UKEIS. Flagged indexes with no
                            ' case here (11 to 13 and any above 15) add nothing to mstrSQL_Item.
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.DKEIS  ,0 )) AS " & strMei
                        Case 15
                            mstrSQL_Item = mstrSQL_Item & " ,SUM(NVL(A.UKEIS  ,0 )) AS " & strMei
                    End Select
                End If
            End With
        Next
    End Sub
End Class
