Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

#Region "サブルーチン"

    ''' <summary>
    ''' 作成日：2007/04/24
    ''' 名前　：subIDO_基本
    ''' 目的　：移動テーブルの取引先以外のレイアウトを作成する
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub subIDO_基本()

        Dim i As Integer
        Dim int基本 As Integer

        ' The bound is inclusive, so mintGroup must hold mintGROUP_Max + 1 codes. Example with
        ' codes {1, 2, 3} and an empty group string: the head becomes NVL(A.DDATE,0) AS …, 0 AS …,
        ' NVL(A.TENPO,0) AS …, and the group becomes GROUP BY A.DDATE , A.TENPO. Code 2 gets a
        ' head comma but no group comma.
        For i = 0 To mintGROUP_Max

            ' The key code also serves as the index into mstr基本, so the alias for code n is
            ' mstr基本(n).
            int基本 = mintGroup(i)

            ' The first key gets no leading comma. Every later key adds a separating comma to the
            ' head.
            If i > 0 Then
                Me.mstrSQL_Head = Me.mstrSQL_Head & " , "
            End If

            Select Case int基本
                ' These codes put only a constant column in the head and add nothing to GROUP
                ' BY (47 to 50 have no Case below and write only the select-list comma). They
                ' take no separating comma there, so no empty item appears between commas.
                Case 2, 12, 13, 17, 18, 20, 21, 22, 23, 24, 25, 38, 39, 40, 44, 45, 47, 48, 49, 50
                    'NULL挿入用のスキップ
                Case Else
                    ' The first key with an expression opens GROUP BY; each later one adds a comma.
                    If Me.mstrSQL_Group = "" Then Me.mstrSQL_Group = " GROUP BY  " Else Me.mstrSQL_Group = Me.mstrSQL_Group & " , "
            End Select

            ' Each branch writes its head item, and for non-constant keys its group item, right
            ' after the commas written above. Both Select blocks therefore have to agree on which
            ' codes are constants.
            Select Case int基本
                Case 1  '納品日
                    ' Columns of A are grouped by their raw value while the head wraps them in
                    ' NVL. This is accepted because the NVL result is a function of a GROUP BY
                    ' expression.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.DDATE,  0 ) AS  " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.DDATE "
                Case 2  '仮伝区分 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 3  '店別 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.TENPO "
                Case 4  '部門 
                    ' A column from a joined table is grouped by the same NVL expression used in
                    ' the head, so rows where C.GRUP is null are grouped together with rows where
                    ' it is 0.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(C.GRUP,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(C.GRUP , 0) "
                    ' Department grouping relies on the tables added by both subBUMON_Add and
                    ' subBUNRI_Add. Each sub is called only while its blnTable flag is False, and
                    ' this method only reads those flags.
                    If Me.blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If
                    If Me.blnTable(2) = False Then
                        Call subBUNRI_Add()
                    End If

                Case 5  '取引先 
                    ' B is guarded by blnTable(1) and subBUMON_Add, the same flag and sub that
                    ' case 4 uses for its first table.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(B.GRUP,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(B.GRUP, 0) "
                    If Me.blnTable(1) = False Then
                        Call subBUMON_Add()
                    End If

                Case 6  '部門コード 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.BUMON,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.BUMON "
                Case 7  '仕入先コード 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.SIIRE,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.SIIRE "
                Case 8  'メーカコード 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.MAKER,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.MAKER "

                Case 9  '商品分類 
                    ' Every D column (cases 9, 14, 15, 16, 19, 30, 34, 35) shares the blnTable(3)
                    ' guard and subSYOHN_Add.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.CLASS,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.CLASS,0) "
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 10 'JANコード 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.JAN,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.JAN "
                Case 11 '担当者コード 
                    ' Unlike the other branches, this alias follows the expression without AS. SQL
                    ' in the NVL dialect accepts a column alias written that way.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.TANTO,  0 )  " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.TANTO "
                Case 12 'ロケ
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 13 'ロケ内
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)

                Case 14  '集計区分コード 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.SYUKYU,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.SYUKYU,0) "
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 15  '稼働区分コード 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.REPOT,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.REPOT,0) "
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 16  '棚番 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.TANABAN,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.TANABAN,0) "
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 17 '取り寄せ
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 18 '入荷口
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 19 '一括仕入 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.ITAK,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.ITAK,0) "
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 20 '配送日オフセット
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 21 '入荷日オフセット
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 22 '配送口
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 23 '仕分順
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 24 '個建
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)
                Case 25 '行摘要
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)

                Case 26 '品番 
                    ' HINBAN, COLOR (case 32) and SSIZE (case 33) fall back to a single space
                    ' instead of 0, so their NVL default is a string.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.HINBAN,' ' ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.HINBAN "
                Case 27 'カラーNo.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.COLONO, 0 )  AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.COLONO "
                Case 28 '素材／サイズNo.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.SIZENO, 0 )  AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.SIZENO "
                Case 29 '季節
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.KISETU, 0 )  AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.KISETU "

                Case 30 '品区分2
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.HINKUBN2, 0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.HINKUBN2,0)"
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 31 '調合
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.CYOUAI, 0 )  AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.CYOUAI "
                Case 32 'カラー
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.COLOR,' ' ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.COLOR "
                Case 33 'サイズ
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.SSIZE,' ' ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.SSIZE "

                Case 34 '担当者
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.TANTO,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.TANTO,0) "
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 35 'SS日 
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(D.SSDATE,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(D.SSDATE,0) "
                    If Me.blnTable(3) = False Then
                        Call subSYOHN_Add()
                    End If

                Case 36 '店舗グループ
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(I.GRUP,0) "
                    If Me.blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If

                Case 37 '店舗業態コード
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
                    If Me.blnTable(7) = False Then
                        Call subTENPO_ADD()
                    End If

                Case 41 '会計部門
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.ATEN,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.ATEN "

                Case 42 '会計部門グループ
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(J.GRUP,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(J.GRUP,0) "
                    If Me.blnTable(8) = False Then
                        Call subATEN_ADD()
                    End If

                Case 43 '会計部門業態コード
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(J.GYOUTAICD,  0 ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " NVL(J.GYOUTAICD,0) "
                    If Me.blnTable(8) = False Then
                        Call subATEN_ADD()
                    End If

                ' These five codes share one constant branch. They must also stay in the skip list
                ' of the first Select, or a group comma with no item after it would be written.
                Case 38, 39, 40, 44, 45
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " 0 AS  " & Me.mstr基本(int基本)

                Case 46 '会社
                    ' Code 46 is the highest code that adds a group item. A company key therefore
                    ' splits the totals per A.KAISYA value.
                    Me.mstrSQL_Head = Me.mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & Me.mstr基本(int基本)
                    Me.mstrSQL_Group = Me.mstrSQL_Group & " A.KAISYA "
            End Select
        Next

    End Sub


#End Region

End Class
