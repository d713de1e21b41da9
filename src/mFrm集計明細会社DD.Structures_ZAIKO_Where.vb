' Builds the WHERE text for a stock query by walking the numbered filter slots of gPara基本 from 1
' to C_基本 and appending one "AND" clause for each slot whose blnWhereFlag is set and whose bounds
' are narrower than that slot's full default span. Each slot index maps to one column. The column
' is either on alias A or on alias B, C, D or I; before naming those aliases the code calls
' subBUMON_Add, subBUNRI_Add, subSYOHN_Add or subTENPO_ADD, each guarded by a blnTable flag.
' Several slots switch to a ready-made mstrWhereIn… fragment when the matching mbln…Free flag is
' set. The text slots for HINBAN, COLOR and SSIZE read the gstr…From and gstr…To strings instead
' of the numeric bounds. The remaining structures hold flag, name, type and hint fields.
Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

    '基本情報構造体の定義
    Structure 基本項目
        ''' <summary>
        ''' intGroup is not read by subZAIKO_Where; only the flag and the two bounds drive the
        ''' filters.
        ''' </summary>
        Dim intGroup As Integer
        ''' <summary>
        ''' When False, the slot is skipped whole, whatever lngFrom and lngTo hold.
        ''' </summary>
        Dim blnWhereFlag As Boolean
        ''' <summary>
        ''' Inclusive lower bound; 0 here, together with lngTo at or above the slot's ceiling, means
        ''' no filter is added.
        ''' </summary>
        Dim lngFrom As Long
        ''' <summary>
        ''' Inclusive upper bound; Long is wide enough for the 13-digit ceiling 9999999999999 used
        ''' by the JAN slot.
        ''' </summary>
        Dim lngTo As Long
    End Structure

    ''' <summary>
    ''' Only appends to mstrSQL_Where and never clears it, so a second call repeats every clause;
    ''' every fragment begins with "AND", so the result only reads correctly after an existing
    ''' condition. Clauses come out in slot order, 1 upward, with the ZKUBN clause last.
    ''' </summary>
    Private Sub subZAIKO_Where()
        Dim intCnt1 As Integer
        For intCnt1 = 1 To C_基本
            ' The flag gates everything for the slot, including the join routines, so an unflagged
            ' slot never causes a blnTable routine to run.
            If gPara基本(intCnt1).blnWhereFlag Then
                Select Case intCnt1
                    Case 1    '入出庫日付
                        If gPara基本(2).blnWhereFlag Then
                            '入出庫区分が指定されれば区分の設定で
                        Else
                            With gPara基本(intCnt1)
                                ' The equality test runs before the full-range test, so From = To
                                ' = 0 adds "A.S_DATE = 0" rather than nothing. Example: From 0 and
                                ' To 99999999 adds nothing; From 100 and To 200 adds "  AND
                                ' A.S_DATE BETWEEN 100 AND 200".
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE = " & .lngFrom
                                Else
                                    If .lngFrom = 0 And .lngTo >= 99999999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.S_DATE BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End With
                        End If

                    ' Adds no clause of its own; its flag only stops slot 1 from adding the S_DATE
                    ' range.
                    Case 2    '入出庫区分
                    Case 3    '店番
                        ' mstrWhereInTenpo is pasted straight after "A.TENPO ", so it must carry
                        ' the rest of the predicate; the numeric bounds are ignored in this mode.
                        If mblnTenpoFree Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO " & mstrWhereInTenpo
                        Else
                            With gPara基本(intCnt1)
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO = " & .lngFrom
                                Else
                                    ' The shop ceiling is the five-digit 99999, where most other
                                    ' slots use 9999.
                                    If .lngFrom = 0 And .lngTo >= 99999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.TENPO  BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End With
                        End If

                    Case 4    '店部グループ
                        With gPara基本(intCnt1)
                            ' Here the full-range test comes before the equality test: From 0 with
                            ' To 9999 adds nothing and calls neither join routine, while From = To
                            ' = 0 still falls through and adds "NVL(C.GRUP, 0 ) = 0".
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                ' Both routines are called, each only while its blnTable flag is
                                ' False, before any clause naming alias C is appended.
                                If Not blnTable(1) Then Call subBUMON_Add()
                                If Not blnTable(2) Then Call subBUNRI_Add()
                                If .lngFrom = .lngTo Then
                                    ' NVL turns a missing group into 0, so any range that starts
                                    ' at 0 also keeps rows whose C.GRUP is NULL.
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(C.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 5    '部門グループ
                        With gPara基本(intCnt1)
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                ' Only the blnTable(1) routine is needed here because the clause
                                ' names alias B alone.
                                If Not blnTable(1) Then Call subBUMON_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.GRUP , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 6    '部門
                        ' In free mode the bounds are ignored and mstrWhereInBumon must supply the
                        ' whole remainder of the predicate after "A.BUMON ".
                        If mblnBumonFree Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON " & mstrWhereInBumon
                        Else
                            With gPara基本(intCnt1)
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON = " & .lngFrom
                                Else
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.BUMON BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End With
                        End If

                    Case 7    '仕入
                        If mblnSiireFree Then
                            ' In free mode subSYOHN_Add is called whenever blnTable(3) is False,
                            ' because the list clause always names alias D.
                            If Not blnTable(3) Then Call subSYOHN_Add()
                            mstrSQL_Where = mstrSQL_Where & "  AND  D.SIIRE " & mstrWhereInSiire
                        Else
                            With gPara基本(intCnt1)
                                ' Six-digit ceiling; only in the range path does a full span skip
                                ' both the clause and the subSYOHN_Add call.
                                If .lngFrom = 0 And .lngTo >= 999999 Then
                                    '条件指定なし
                                Else
                                    If Not blnTable(3) Then Call subSYOHN_Add()
                                    If .lngFrom = .lngTo Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SIIRE, 0 ) = " & .lngFrom
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SIIRE, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End With
                        End If

                    Case 8    'メーカー
                        If mblnMakerFree Then
                            If Not blnTable(3) Then Call subSYOHN_Add()
                            mstrSQL_Where = mstrSQL_Where & "  AND D.MAKER " & mstrWhereInMaker
                        Else
                            With gPara基本(intCnt1)
                                ' Nine-digit ceiling. Example: From 0 and To 999999999 adds
                                ' nothing; From 5 and To 5 adds "  AND NVL(D.MAKER, 0 ) = 5".
                                If .lngFrom = 0 And .lngTo >= 999999999 Then
                                    '条件指定なし
                                Else
                                    If Not blnTable(3) Then Call subSYOHN_Add()

                                    If .lngFrom = .lngTo Then
                                        mstrSQL_Where = mstrSQL_Where & "  AND NVL(D.MAKER, 0 ) = " & .lngFrom
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND NVL(D.MAKER, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End With
                        End If

                    Case 9    '商品分類
                        With gPara基本(intCnt1)
                            ' Same shape as slots 4 and 5, but on alias D, so the blnTable(3)
                            ' routine is the one needed.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If Not blnTable(3) Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.CLASS , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 10    'JANコード
                        With gPara基本(intCnt1)
                            ' A.JAN has no NVL, so rows with a NULL JAN never match any clause
                            ' built here; equality is tested first, as in slot 1.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999999999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.JAN   BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 11    'ロットNO開始
                        '先でチェックする
                    Case 12    'ロットNO終了
                    ' Indexes 11 to 14, 17, 18, 20 to 25 and 31 have empty cases, so their flags
                    ' add nothing here.
                    Case 13    '検収元帳番号開始
                    Case 14    '検収元帳番号終了
                    Case 15    'レポート№
                        With gPara基本(intCnt1)
                            ' Full-range test first, four-digit ceiling; a narrower range or equal
                            ' bounds filter on D.REPOT.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If Not blnTable(3) Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.REPOT, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 16    '棚番
                        With gPara基本(intCnt1)
                            ' Eight-digit ceiling for the shelf number.
                            If .lngFrom = 0 And .lngTo >= 99999999 Then
                            Else
                                If Not blnTable(3) Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANABAN, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 17    '社内コード開始
                    Case 18    '社内コード終了
                    Case 19   '入荷区分
                        With gPara基本(intCnt1)
                            ' Four-digit ceiling; D.ITAK is compared through NVL, so its NULLs
                            ' count as 0.
                            If .lngFrom = 0 And .lngTo >= 9999 Then
                            Else
                                If Not blnTable(3) Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.ITAK, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.ITAK, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 20    '会社区分
                    Case 21    '品番指定開始
                    Case 22    '品番指定終了
                    Case 23    'カラー指定開始
                    Case 24    'カラー指定終了
                    Case 25    'サイズ指定開始
                    Case 26    '品番
                        ' Both bounds are trimmed before comparing, so "AB " and "AB" count as
                        ' equal and give one equality clause; single quotes are doubled so a quote
                        ' inside the value stays inside the SQL string literal.
                        If gstrHINBANFrom.Trim = gstrHINBANTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.HINBAN = '" & gstrHINBANFrom.Trim.Replace("'", "''") & "'"
                        Else
                            ' Only a blank From paired with exactly this z-filled To, after
                            ' trimming, means no filter; any other To gives a BETWEEN clause.
                            If gstrHINBANFrom.Trim = "" And gstrHINBANTo.Trim = "zzzzzzzzzzzzzzz" Then
                            Else
                                ' PadRight(1) makes a blank lower bound one space, as subMain_Syori does for HINBAN:
                                ' Oracle reads '' as NULL, and BETWEEN NULL matches no row.
                                mstrSQL_Where = mstrSQL_Where & " AND  A.HINBAN  BETWEEN '" & gstrHINBANFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrHINBANTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If
                    Case 27    'カラーNO
                        With gPara基本(intCnt1)
                            ' Equality first, then the four-digit full-range test, as for JAN;
                            ' A.COLONO is compared without NVL.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.COLONO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 28    'サイズNO
                        With gPara基本(intCnt1)
                            ' Same rules as slot 27, applied to A.SIZENO.
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO = " & .lngFrom
                            Else
                                If .lngFrom = 0 And .lngTo >= 9999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.SIZENO BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 29    '季節
                        ' In free mode mstrWhereInKisetu supplies the remainder of the predicate
                        ' after "A.KISETU "; otherwise the numeric rules of slot 3 apply with a
                        ' four-digit ceiling.
                        If mblnKisetuFree Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
                        Else
                            With gPara基本(intCnt1)
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & .lngFrom
                                Else
                                    If .lngFrom = 0 And .lngTo >= 9999 Then
                                    Else
                                        mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU BETWEEN " & .lngFrom & " AND " & .lngTo
                                    End If
                                End If
                            End With
                        End If

                    Case 30    '品区分２
                        With gPara基本(intCnt1)
                            ' Two-digit ceiling: From 0 with To 99 or more adds nothing.
                            If .lngFrom = 0 And .lngTo >= 99 Then
                            Else
                                If Not blnTable(3) Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.HINKUBN2, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 31
                    Case 32    'カラー名
                        ' Same text rules as HINBAN, with the blank lower bound padded to one
                        ' space; here the no-filter pair needs a ten-character z-filled To.
                        If gstrCOLORNMFrom.Trim = gstrCOLORNMTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.COLOR = '" & gstrCOLORNMFrom.Trim.Replace("'", "''") & "'"
                        Else
                            If gstrCOLORNMFrom.Trim = "" And gstrCOLORNMTo.Trim = "zzzzzzzzzz" Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND  A.COLOR  BETWEEN '" & gstrCOLORNMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrCOLORNMTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 33    'サイズ名
                        ' Same text rules as the colour-name slot, with the same ten-character
                        ' no-filter To, applied to A.SSIZE.
                        If gstrSIZENMFrom.Trim = gstrSIZENMTo.Trim Then
                            mstrSQL_Where = mstrSQL_Where & "  AND  A.SSIZE = '" & gstrSIZENMFrom.Trim.Replace("'", "''") & "'"
                        Else
                            If gstrSIZENMFrom.Trim = "" And gstrSIZENMTo.Trim = "zzzzzzzzzz" Then
                            Else
                                mstrSQL_Where = mstrSQL_Where & " AND  A.SSIZE  BETWEEN '" & gstrSIZENMFrom.Trim.PadRight(1).Replace("'", "''") & "' AND '" & gstrSIZENMTo.Trim.Replace("'", "''") & "'"
                            End If
                        End If

                    Case 34    '担当者ＣＤ
                        With gPara基本(intCnt1)
                            ' Twelve-digit ceiling for D.TANTO; the full-range test comes first.
                            If .lngFrom = 0 And .lngTo >= 999999999999 Then
                            Else
                                If Not blnTable(3) Then Call subSYOHN_Add()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.TANTO, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 35    '採番日付
                        With gPara基本(intCnt1)
                            ' Unlike the other alias-D slots, the blnTable(3) check runs before
                            ' any range test, so subSYOHN_Add can be called even when no SSDATE
                            ' clause follows.
                            If Not blnTable(3) Then Call subSYOHN_Add()
                            If .lngFrom = .lngTo Then
                                mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) = " & .lngFrom
                            Else
                                ' Eight-digit ceiling, tested only after equality, so From = To =
                                ' 0 adds "NVL(D.SSDATE , 0 ) = 0".
                                If .lngFrom = 0 And .lngTo >= 99999999 Then
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(D.SSDATE , 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 36    '店舗グループ
                        With gPara基本(intCnt1)
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If Not blnTable(7) Then Call subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GRUP, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                    Case 37    '業態
                        With gPara基本(intCnt1)
                            ' Same rules as slot 36, applied to I.GYOUTAICD.
                            If .lngFrom = 0 And .lngTo >= 999 Then
                            Else
                                If Not blnTable(7) Then Call subTENPO_ADD()
                                If .lngFrom = .lngTo Then
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) = " & .lngFrom
                                Else
                                    mstrSQL_Where = mstrSQL_Where & "  AND  NVL(I.GYOUTAICD, 0 ) BETWEEN " & .lngFrom & " AND " & .lngTo
                                End If
                            End If
                        End With
                End Select
            End If
        Next

        ' Runs after the loop whatever the slot flags; NVL maps a NULL ZKUBN to 0, so those rows
        ' are kept and only rows with ZKUBN equal to 2 are dropped.
        If gblnBumonZkubnNot2 Then
            If Not blnTable(1) Then Call subBUMON_Add()
            mstrSQL_Where = mstrSQL_Where & "  AND  NVL(B.ZKUBN , 0 ) !=  2 "
        End If


    End Sub
    '取得項目構造体の定義
    Structure 取得項目
        ''' <summary>
        ''' subZAIKO_Where reads none of these fields.
        ''' </summary>
        Dim blnGetFlag As Boolean
        Dim intTotal41 As Integer
        Dim intTotal42 As Integer
        Dim intTotal43 As Integer
        Dim intTotal44 As Integer
        Dim intTotal45 As Integer
        Dim intTotal46 As Integer
        Dim intTotal47 As Integer
        Dim intTotal48 As Integer
        Dim intTotal49 As Integer
    End Structure
    '(SORT)ソート項目構造体の定義
    Structure ソート項目
        ''' <summary>
        ''' Holds a sort flag, a name string and an integer type; subZAIKO_Where reads none of them.
        ''' </summary>
        Dim blnSort_Flag As Boolean
        Dim strSort_Name As String
        Dim intSort_Type As Integer
    End Structure
    'ヒント項目構造体の定義
    Structure ヒント項目
        ''' <summary>
        ''' A single string field; subZAIKO_Where does not read it.
        ''' </summary>
        Dim strHinto As String
    End Structure

    '明細項目構造体の定義
    Structure 明細項目
        ''' <summary>
        ''' Holds one flag per entry; subZAIKO_Where does not read it.
        ''' </summary>
        Dim blnGetFlag As Boolean
    End Structure

End Class
