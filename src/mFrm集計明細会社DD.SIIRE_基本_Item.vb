Imports clsCommDB
Imports clsKMF
Imports clsSNAME
Imports clsZAIDY
Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

#Region "  SQL Head"   ' ------------------------------------------ subSIIRE_基本
    Private Sub subSIIRE_基本()                                       '表示配列作成
        Dim intCols As Integer
        Dim int基本 As Integer
        ' The upper bound is inclusive, so mintGroup needs mintGROUP_Max + 1 entries. The first
        ' entry takes no leading comma in the head.
        For intCols = 0 To mintGROUP_Max
            int基本 = mintGroup(intCols)
            If intCols > 0 Then mstrSQL_Head &= " , "
            ' Codes in this list write a constant column with no GROUP BY term, so no comma is
            ' added to the group list for them. Any code that adds a group term must stay out
            ' of this list. The first group term opens GROUP BY. 47 to 50 are in the list but
            ' have no Case below, so they write only the select-list comma.
            Select Case int基本
                Case 2, 12, 13, 17, 18, 20, 21, 22, 23, 24, 25, 38, 39, 40, 41, 42, 43, 44, 45, 47, 48, 49, 50
                Case Else
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group &= " , "
            End Select
            Select Case int基本
                ' Selecting NVL(A.DDATE, 0) while grouping on A.DDATE is valid in Oracle, because
                ' the NVL is applied to a grouped column.
                Case 1 : mstrSQL_Head &= " NVL(A.DDATE,  0 ) AS  " & mstr基本(int基本) : mstrSQL_Group &= " A.DDATE "         '伝票日付
                ' A constant column keeps the output layout fixed, and it needs no GROUP BY term.
                Case 2 : mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)       '伝 票N
                Case 3 : mstrSQL_Head &= " NVL(A.TENPO,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.TENPO "       '店 舗
                Case 4                                                                                                    '部門コード・名称
                    ' Oracle needs the GROUP BY expression to match the select expression, so
                    ' columns from joined tables are grouped by the same NVL form.
                    mstrSQL_Head &= " NVL(C.GRUP,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(C.GRUP , 0) "         '事業部４け
                    ' Grouping on C.GRUP asks for both the BUMON and BUNRI joins. Each is guarded
                    ' by its blnTable flag so a join is only asked for while its flag is False.
                    If blnTable(1) = False Then subBUMON_Add()
                    If blnTable(2) = False Then subBUNRI_Add()
                Case 5                                                                                                    '部門コード・名称
                    mstrSQL_Head &= " NVL(B.GRUP,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(B.GRUP, 0) "         '事業部４け
                    If blnTable(1) = False Then subBUMON_Add()
                Case 6 : mstrSQL_Head &= " NVL(A.BUMON,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.BUMON "       '部      門
                Case 7 : mstrSQL_Head &= " NVL(A.SIIRE,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.SIIRE "       '仕入先番号
                Case 8 : mstrSQL_Head &= " NVL(A.MAKER,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.MAKER "       'メーカー
                Case 9 : mstrSQL_Head &= " NVL(D.CLASS,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.CLASS,0) "         '商品分類
                    If blnTable(3) = False Then subSYOHN_Add()
                    '                        ２次分類　(INT)
                Case 10 : mstrSQL_Head &= " NVL(A.JAN,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.JAN "       'ＪＡ Ｎ
                Case 11 : mstrSQL_Head &= " NVL(A.TANTO,  0 )  " & mstr基本(int基本) : mstrSQL_Group &= " A.TANTO "       '担当者
                Case 12                                                                                                  '取引先
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本) '                 取引先名称
                Case 13
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        '発注NO
                Case 14 : mstrSQL_Head &= " NVL(D.SYUKYU,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.SYUKYU,0) "         '出   区
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 15 : mstrSQL_Head &= " NVL(D.REPOT,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.REPOT,0) "         'レ ポ 品
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 16 : mstrSQL_Head &= " NVL(D.TANABAN,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.TANABAN,0) "           '棚番
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 19 : mstrSQL_Head &= " NVL(D.ITAK,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.ITAK,0) "         '委託
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 17
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        'sapNO
                Case 18
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        'パリューグループ
                Case 20
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        'ロット単位
                Case 21
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        '価格単位
                Case 22
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        '大口販売
                Case 23
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        '定番　特売
                Case 24
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        '定番期間
                Case 25
                    mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)        '共用
                Case 26 : mstrSQL_Head &= " NVL(A.HINBAN,' ' ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.HINBAN "           '品  番
                Case 27 : mstrSQL_Head &= " NVL(A.COLONO, 0 )  AS " & mstr基本(int基本) : mstrSQL_Group &= " A.COLONO "             'カラーNO
                Case 28 : mstrSQL_Head &= " NVL(A.SIZENO, 0 )  AS " & mstr基本(int基本) : mstrSQL_Group &= " A.SIZENO "             'ｻ ｲ ｽ
                Case 29 : mstrSQL_Head &= " NVL(A.KISETU, 0 )  AS " & mstr基本(int基本) : mstrSQL_Group &= " A.KISETU "             '季節
                Case 30 : mstrSQL_Head &= " NVL(D.HINKUBN2, 0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.HINKUBN2,0)"         'プロパー
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 31 : mstrSQL_Head &= " NVL(A.CYOUAI, 0 )  AS " & mstr基本(int基本) : mstrSQL_Group &= " A.CYOUAI "             '調   合
                Case 32 : mstrSQL_Head &= " NVL(A.COLOR,' ' ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.COLOR "           'カラー名称
                Case 33 : mstrSQL_Head &= " NVL(A.SSIZE,' ' ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.SSIZE "           'サイズ名称
                Case 34 : mstrSQL_Head &= " NVL(D.TANTO,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.TANTO,0) "         '商品担当者
                    If blnTable(3) = False Then subSYOHN_Add()
                Case 35 : mstrSQL_Head &= " NVL(D.SSDATE,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(D.SSDATE,0) "         '更新日付
                    If blnTable(3) = False Then subSYOHN_Add()
                ' Store columns come from I, which is added through subTENPO_ADD under the
                ' blnTable(7) guard.
                Case 36 : mstrSQL_Head &= " NVL(I.GRUP,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(I.GRUP,0) "         '業態
                    If blnTable(7) = False Then subTENPO_ADD()
                Case 37 : mstrSQL_Head &= " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int基本) : mstrSQL_Group &= " NVL(I.GYOUTAICD,0) "         '業態コード
                    If blnTable(7) = False Then subTENPO_ADD()
                Case 38 To 45 : mstrSQL_Head &= " 0 AS  " & mstr基本(int基本)
                Case 46                                                                                                   '会社
                    mstrSQL_Head &= " NVL(A.KAISYA,0  ) AS " & mstr基本(int基本) : mstrSQL_Group &= " A.KAISYA "
            End Select
        Next
    End Sub
#End Region
#Region "  SQL Item"   ' -----------------------------------------  subSIIRE_Item
    Private Sub subSIIRE_Item(ByVal int取得 As Integer)                '仕 入
        Select Case int取得
            ' Each call adds another AND on A.KUBN, so one category per query. The codes are 4 for
            ' total, 1 or 11 for normal, 2 or 12 for red slip, and 3 for adjustment. Any other
            ' int取得 adds neither a filter nor sums.
            Case 13 : mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 4 " : subItemS_通常(int取得)            '合計
            Case 14 : mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 1 , 11 ) " : subItemS_通常(int取得)  '通常
            Case 15 : mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  IN ( 2 , 12 ) " : subItemS_通常(int取得)  '赤字
            Case 16 : mstrSQL_Where = mstrSQL_Where & "  AND A.KUBN  = 3 " : subItemS_通常(int取得)            '調整
        End Select
    End Sub
    Private Sub subItemS_通常(ByVal int取得 As Integer)            '通常時 数量 金額
        Dim int明細 As Integer
        Dim str別 As String
        str別 = mstr取得(int取得)                                                 '仕入 or  売上
        ' gPara明細 and mstr明細 are read at indexes 1 to C_明細, so both need at least C_明細 + 1 elements.
        For int明細 = 1 To C_明細
            If gPara明細(int明細).blnGetFlag = True Then
                ' The alias joins the category prefix from mstr取得 to the item name. This keeps
                ' aliases apart when the same item is summed for different categories.
                Dim strMei As String = str別 & mstr明細(int明細)
                Select Case int明細
                    ' Each sum begins with a comma, so mstrSQL_Item must come after at least one
                    ' head column.
                    Case 1 : mstrSQL_Item &= " ,SUM(NVL(A.KOSU   ,0 )) AS " & strMei  '仕入　個数
                    Case 2 : mstrSQL_Item &= " ,SUM(NVL(A.DKEI   ,0 )) AS " & strMei  '仕入　売上金額
                    Case 3 : mstrSQL_Item &= " ,SUM(NVL(A.UKEI   ,0 )) AS " & strMei  '仕入　原価金額
                    ' Items 4 to 8 add no column even when selected. The same holds for items 11
                    ' to 13 and 16 to 20, which have no case.
                    Case 4
                    Case 5
                    Case 6
                    Case 7
                    Case 8
                    Case 9 : mstrSQL_Item &= " ,SUM(NVL(A.DKEIN ,0 )) AS " & strMei  '仕入　売上純金額
                    Case 10 : mstrSQL_Item &= " ,SUM(NVL(A.UKEIN ,0 )) AS " & strMei  '仕入　原価純金額
                    Case 14 : mstrSQL_Item &= " ,SUM(NVL(A.DKEIS ,0 )) AS " & strMei  '仕入　売上分類金額
                    Case 15 : mstrSQL_Item &= " ,SUM(NVL(A.UKEIS ,0 )) AS " & strMei  '仕入　原価分類金額
                End Select
            End If
        Next
    End Sub

#End Region

End Class
