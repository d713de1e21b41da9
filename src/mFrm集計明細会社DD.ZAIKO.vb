' Builds the Oracle-style SELECT text in mstrSQL that totals inventory rows from table ZAITZ
' (alias A) for this form. subMake_SQL_ZAIKO resets the shared SQL fragment fields and writes the
' fixed filters. It then calls subZAIKO_基本 to add one SELECT column and, where needed, one GROUP
' BY expression and join for each code in mintGroup. Next, subZAIKO_Item appends the flagged
' aggregate columns and subZAIKO_Where adds further conditions. Finally the fragments are joined
' in a fixed order: head, items, FROM, extra FROM, WHERE, extra WHERE, GROUP BY.
Partial Public Class mFrm集計明細会社DD


#Region " Windows フォーム デザイナで必要です "
   Inherits System.Windows.Forms.Form

#End Region

#Region "　在庫 SQL 作成 - subMake_SQL_ZAIKO"

    ''' <summary>
    ''' int取得 only chooses the alias prefix passed on to subZAIKO_Item. Every fragment field is
    ''' reassigned here, so a second call does not carry text over from an earlier build.
    ''' </summary>
    Private Sub subMake_SQL_ZAIKO(ByVal int取得 As Integer)
        mstrSQL = ""
        mstrSQL_Head = " SELECT "
        ' The text held in gParaヒント(10).strHinto goes straight after SELECT and before the first
        ' column, so it must be valid in that position or be empty.
        mstrSQL_Head = mstrSQL_Head & gParaヒント(10).strHinto
        mstrSQL_Item = ""
        mstrSQL_From = " FROM  ZAITZ A "
        ' The WHERE clause opens with the DELDATE = 0 test, so every condition added later can
        ' simply start with AND.
        mstrSQL_Where = " WHERE  A.DELDATE = 0 "

        ' A single company uses gintIni会社. Otherwise the range is inclusive, for example start 1
        ' and end 3 gives " AND A.KAISYA BETWEEN 1 AND 3".
        If gblnKaisya_FT = False Then
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA = " & gintIni会社
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.KAISYA BETWEEN " & gintKaisya_S & " AND " & gintKaisya_E
        End If

        ' Type 0 keeps rows whose TAKOSU differs from TYKOSU. Type 1 also keeps rows where the
        ' TADKEI/TYDKEI or TAUKEI/TYUKEI pairs differ. Any other value adds no difference filter.
        Select Case gintZAITZ_Ros_Type
            Case 0
                mstrSQL_Where = mstrSQL_Where & " AND A.TAKOSU <> A.TYKOSU "
            Case 1
                mstrSQL_Where = mstrSQL_Where & " AND (A.TAKOSU <> A.TYKOSU OR A.TADKEI <> A.TYDKEI OR A.TAUKEI <> A.TYUKEI)"
        End Select
        ' Must be empty before subZAIKO_基本 runs, because that method treats an empty string as the
        ' signal to write " GROUP BY ".
        mstrSQL_Group = ""

        ' Runs before the column loop, which checks the blnTable flags to decide whether each join
        ' still has to be added.
        Call subTable_Chk_Clear()
        ' gintBaraType 0 keeps MKUBN 0 and 1. Any other value keeps MKUBN 0 and 2.
        If gintBaraType = 0 Then
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
        Else
            mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
        End If

        ' These are cleared because they are filled only by the department or product condition
        ' routine. When both flags are set, only the department routine runs.
        mstrSQL_From5 = ""
        mstrSQL_Where5 = ""
        If gblnTanaFlag = True Then
            Call Sub部門条件追加()
        ElseIf gblnTanaJanFlag = True Then
            Call Sub商品条件追加()
        End If
        ' This must run before subZAIKO_Item. Each item column begins with " , ", so it relies on
        ' at least one grouping column already being in the head.
        Call subZAIKO_基本()

        Call subZAIKO_Item(int取得)
        '--------------------  Where Add  -----------------
        Call subZAIKO_Where()
        '--------------------  マージ  -----------------

        mstrSQL = mstrSQL_Head & _
                  mstrSQL_Item & _
                  mstrSQL_From & _
                  mstrSQL_From5 & _
                  mstrSQL_Where & _
                  mstrSQL_Where5 & _
                  mstrSQL_Group

    End Sub

    ''' <summary>
    ''' Writes one SELECT column per mintGroup entry, aliased mstr基本(code). Real columns also get a
    ''' matching GROUP BY expression, and each needed join is added once through its blnTable guard.
    ''' For example, codes 7 and 8 both read D but call subSYOHN_Add only once. Placeholder codes
    ''' select a constant 0 and are not grouped.
    ''' </summary>
    Private Sub subZAIKO_基本()
        Dim intBase As Integer
        Dim int基本 As Integer

        ' The range is inclusive, so mintGroup is read from index 0 through mintGROUP_Max. For
        ' codes {3, 2, 6} the head gains " NVL(A.TENPO,0) AS … , 0 AS … , NVL(A.BUMON,0) AS …" and
        ' the group becomes " GROUP BY A.TENPO , A.BUMON".
        For intBase = 0 To mintGROUP_Max
            int基本 = mintGroup(intBase)

            'SELECT区切り
            ' Later entries put their comma in front of their own column.
            If intBase > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            Select Case int基本
                ' These two lists must match the codes below that append to mstrSQL_Group, or
                ' GROUP BY gets a stray or missing comma. The first of them opens GROUP BY.
                Case 1, 3, 4, 5, 6, 7, 8, 9, 10, 14, 15, 16, 19, 26, 27
                    '14：ROSUQ 15:REPO 16:TANABAN　26:HINBAN
                    '27:COLONO 28:SIZENO 29:KISETU
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
                Case 28, 29, 30, 32, 33, 34, 35, 36, 37, 46
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
            End Select

            Select Case int基本
                Case 1 '伝票日付
                    ' Grouping on the raw column still allows NVL of it in the SELECT, since that
                    ' expression is a function of the grouped column.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.S_DATE, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.S_DATE "
                Case 2 '伝票NO
                    ' A constant 0 column keeps this code's alias in the result without grouping
                    ' on it. For that reason the code is absent from both comma lists above.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)

                Case 3 '店舗
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "

                Case 4 '店部グループ
                    ' The group expression repeats the NVL form used in the SELECT so the two
                    ' match. This code needs both the join guarded by blnTable(1) and the one
                    ' guarded by blnTable(2).
                    mstrSQL_Head = mstrSQL_Head & " NVL(C.GRUP,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(C.GRUP,0) "
                    If blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If
                    If blnTable(2) = False Then
                        Call subBUNRI_Add()
                    End If


                Case 5 '	部門グループ
                    mstrSQL_Head = mstrSQL_Head & " NVL(B.GRUP,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(B.GRUP,0) "
                    If blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If
                Case 6 '部門コード
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.BUMON, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.BUMON "
                Case 7 '仕入先
                    ' Every D-aliased column depends on subSYOHN_Add, which is guarded by
                    ' blnTable(3).
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SIIRE,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SIIRE,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 8 'メーカー
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.MAKER,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.MAKER,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 9 '分類
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.CLASS,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.CLASS,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 10 'JAN
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.JAN, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.JAN "
                Case 11 '集計 期（自）
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)

                Case 12 '集計 期（至）
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)

                Case 13  '集計日付
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)

                Case 14 'ロスクイック
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SYUKYU,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SYUKYU,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 15 ' 棚おろし　----　レポット　"D.REPOT"
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.REPOT,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.REPOT,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 16 '棚番     
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.TANABAN,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.TANABAN,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 17 ' 取得区分   
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)
                Case 18 ' 備考   
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)
                Case 19 ' 委託区分    
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.ITAK,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.ITAK,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 20 '温度帯  
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)

                Case 21 ' 税込区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)

                Case 22 '選択区分  
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 23 ' 入力区分   
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)

                Case 24 ' 集計区分   
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 25 '取扱区分  
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(int基本)
                Case 26 '品番  
                    ' Text columns default to a blank ' ' rather than 0, so the NVL result keeps
                    ' the column's string type.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.HINBAN,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.HINBAN "
                Case 27 '色番  
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLONO, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.COLONO "
                Case 28 ' サイズNO  
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SIZENO, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.SIZENO "
                Case 29 '季節  
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "

                Case 30   'アパレル区分
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.HINKUBN2, 0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.HINKUBN2,0)"
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 31      'サイズ区分
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)
                Case 32      '色
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLOR,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.COLOR "
                Case 33      'サイズ
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SSIZE,' ' ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.SSIZE "

                Case 34 ' 担当者     
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.TANTO,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.TANTO,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 35 ' 登録日付   
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SSDATE,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SSDATE,0) "
                    If blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If
                Case 36 ' 店部門   
                    ' I-aliased columns depend on subTENPO_ADD, which is guarded by blnTable(7).
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                Case 37 '業態コード   
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If
                ' Codes 38 to 45 only output a constant 0 under their own alias.
                Case 38 To 45
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(int基本)
                Case 46
                    ' Grouping by company separates the totals when the BETWEEN range above covers
                    ' more than one company.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(int基本)
                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "
                Case Else
            End Select
        Next

    End Sub

    ''' <summary>
    ''' Appends the aggregate columns for each gPara明細 entry 1 to C_明細 whose blnGetFlag is set.
    ''' gPara明細 must hold at least index C_明細.
    ''' </summary>
    Private Sub subZAIKO_Item(ByVal int取得 As Integer)
        Dim i As Integer
        Dim strName As String


        ' Adding this prefix to every alias lets the same detail item get a different column name
        ' for each int取得 value.
        strName = mstr取得(int取得)
        ' Indexes that are flagged but not listed below, such as 7 to 13, add no column.
        For i = 1 To C_明細
            If gPara明細(i).blnGetFlag Then
                Select Case i
                    Case 1 '2:伝票個数	伝データ入力本数
                        ' Each column begins with " , " so it follows the last grouping column.
                        ' The value is the A-side total minus the Y-side total, for example TAKOSU
                        ' totals 120 and TYKOSU totals 100 give 20.
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TAKOSU   ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "   - SUM(NVL(A.TYKOSU   ,0 )) AS " & strName & mstr明細(i)
                    Case 2 '	4:伝票金額	伝売上金額
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TADKEI   ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "   - SUM(NVL(A.TYDKEI   ,0 )) AS " & strName & mstr明細(i)

                    Case 3
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TAUKEI   ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "   - SUM(NVL(A.TYUKEI   ,0 )) AS " & strName & mstr明細(i)

                    Case 4  '数量	テンポラリ.伝票数量(伝本数) 
                        ' Cases 4 to 6 total only the A-side column, with no subtraction.
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TAKOSU   ,0 )) AS " & strName & mstr明細(i)
                    Case 5 '売上	テンポラリ.伝票金額(伝売上金額) 
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TADKEI   ,0 )) AS " & strName & mstr明細(i)
                    Case 6 ' 値引
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TAUKEI   ,0 )) AS " & strName & mstr明細(i)
                    ' These indexes are matched only to keep them from producing any column.
                    Case 7, 8, 9, 10 '粗利粗利率粗利益粗利益率

                    Case 14 '	額	テンポラリ.伝票売上金額(伝粗利額) 
                        ' This follows the same difference pattern as case 2, applied to the
                        ' S-suffixed columns.
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TADKEIS   ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "   - SUM(NVL(A.TYDKEIS   ,0 )) AS " & strName & mstr明細(i)

                    Case 15
                        mstrSQL_Item = mstrSQL_Item & " , + SUM(NVL(A.TAUKEIS   ,0 )) "
                        mstrSQL_Item = mstrSQL_Item & "   - SUM(NVL(A.TYUKEIS   ,0 )) AS " & strName & mstr明細(i)
                    Case 18
                        ' Counts the ZAITZ rows that pass the filters, per GROUP BY group, or over
                        ' all rows when no grouping column was added.
                        mstrSQL_Item = mstrSQL_Item & " ,COUNT(*) AS " & strName & mstr明細(i)

                End Select
            End If

        Next


    End Sub

#End Region

End Class
