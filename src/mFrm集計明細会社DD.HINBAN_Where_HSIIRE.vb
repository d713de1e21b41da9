' Builds an SQL query that totals purchase rows from SITZM per store and JAN, measured against
' each pair's latest stocktake date in TNATZ. subMake_SQL_HSIIRE resets the form-level mstrSQL_*
' fragments, then calls helpers that append conditions and columns to them, and finally joins two
' SELECT branches with UNION ALL. Branch 0 covers pairs whose latest stocktake falls after
' gintTanaDate and subtracts their later movements; branch 1 covers the remaining pairs and adds
' movements since their stocktake. subHINBAN_Where appends to mstrSQL_Where the filters enabled in
' gPara基本.
Partial Public Class mFrm集計明細会社DD
  Inherits System.Windows.Forms.Form




  ''' <summary>
  ''' Walks every basic condition and appends a filter only when its blnWhereFlag is set. Indexes
  ''' not listed in the Select add nothing.
  ''' </summary>
  Private Sub subHINBAN_Where()

    Dim intCnt As Integer

    For intCnt = 1 To C_基本
      With gPara基本(intCnt)
        If .blnWhereFlag Then
          Select Case intCnt
            ' In free mode the prepared IN text is appended. Otherwise equal bounds give equality:
            ' From 12, To 12 yields " AND A.ITEM = 12". Bounds of 0 to 9999 or more add nothing.
            Case 6 '品番帯  
              If mblnBumonFree Then
                mstrSQL_Where = mstrSQL_Where & "  AND  A.ITEM  " & mstrWhereInBumon
              Else
                If .lngFrom = .lngTo Then
                  mstrSQL_Where = mstrSQL_Where & "  AND  A.ITEM  = " & CStr(.lngFrom)
                Else
                  If (.lngFrom = 0 And .lngTo >= 9999) Then
                    ' Exit Select leaves only this case, and the loop goes on to the next index.
                    Exit Select
                  End If
                  mstrSQL_Where = mstrSQL_Where & _
                      "  AND  A.ITEM  BETWEEN " & _
                      CStr(.lngFrom) & " AND " & CStr(.lngTo)
                End If
              End If
            Case 8
              If mblnMakerFree Then
                mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER " & mstrWhereInMaker
              Else
                If .lngFrom = .lngTo Then
                  mstrSQL_Where = mstrSQL_Where & "  AND  A.MAKER = " & CStr(.lngFrom)
                Else
                  ' For the maker code, a range counts as full only from 0 up to 999999999 or
                  ' more.
                  If (.lngFrom = 0 And .lngTo >= 999999999) Then
                    Exit Select
                  End If
                  mstrSQL_Where = mstrSQL_Where & _
                          "  AND  A.MAKER BETWEEN " & _
                          CStr(.lngFrom) & " AND " & CStr(.lngTo)
                End If
              End If
            Case 26 '品番
              ' Doubling single quotes keeps a quote inside a value within the literal. A range
              ' from " " to the "z" string adds no filter.
              If gstrHINBANFrom = gstrHINBANTo Then
                mstrSQL_Where = mstrSQL_Where & _
                      "  AND  A.HINBAN = '" & Replace(gstrHINBANFrom, "'", "''") & "'"
              ElseIf gstrHINBANFrom = " " And gstrHINBANTo = "zzzzzzzzzzzzzzz" Then
              Else
                mstrSQL_Where = mstrSQL_Where & _
                      " AND  A.HINBAN  BETWEEN '" & Replace(gstrHINBANFrom, "'", "''") & "' AND '" & Replace(gstrHINBANTo, "'", "''") & "'"
              End If
            Case 29 '季節
              If mblnKisetuFree Then
                ' Follows the same pattern as the item range, with 0 to 9999 treated as full.
                mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU " & mstrWhereInKisetu
              Else
                If .lngFrom = .lngTo Then
                  mstrSQL_Where = mstrSQL_Where & "  AND  A.KISETU = " & CStr(.lngFrom)
                Else
                  If (.lngFrom = 0 And .lngTo >= 9999) Then
                    Exit Select
                  End If
                  mstrSQL_Where = mstrSQL_Where & _
                          "  AND  A.KISETU BETWEEN " & _
                          CStr(.lngFrom) & " AND " & CStr(.lngTo)
                End If
              End If
          End Select
        End If
      End With
    Next
  End Sub

  ''' <summary>
  ''' Builds mstrSQL from fragments. Every fragment is reset or rebuilt before use, so repeated
  ''' calls do not pile up text.
  ''' </summary>
  Private Sub subMake_SQL_HSIIRE(ByVal int取得 As Integer)

    mstrSQL = ""

    'FROM 句
    mstrSQL_From0 = _
             " , ( SELECT NVL(Y.TENPO ,0) AS ZTENPO ,NVL(Y.JAN   ,0) AS ZJAN   ,MAX(NVL(Y.SDATE ,0)) AS ZSDATE " & _
             " FROM TNATZ Y "
    mstrSQL_From0_A = ""

    ' When either tana flag is set, this text starts with AND. It then continues the condition
    ' text that mstrSQL_From5 and mstrSQL_Where5 place before it in the final query; otherwise it
    ' opens the subquery's own WHERE.
    If gblnTanaJanFlag = True Or gblnTanaFlag = True Then
      mstrSQL_From0_A = mstrSQL_From0_A & _
             "   AND Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "
    Else
      mstrSQL_From0_A = mstrSQL_From0_A & _
             " Where Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND Y.TNAERR = 0 "

    End If


    mstrSQL_From0_A = mstrSQL_From0_A & _
             " AND Y.KUBN = 1 "
    mstrSQL_From0_A = mstrSQL_From0_A & _
             " GROUP BY Y.TENPO , Y.JAN  "
    ' Only pairs whose latest stocktake is after gintTanaDate are kept here. From1_A uses <=, so
    ' each TENPO/JAN pair lands in exactly one branch.
    mstrSQL_From0_A = mstrSQL_From0_A & _
             " HAVING MAX(NVL(Y.SDATE ,0)) > " & gintTanaDate & _
             " ) Z "

    mstrSQL_From1 = _
             " , ( SELECT NVL(Y.TENPO ,0) AS ZTENPO ,NVL(Y.JAN   ,0) AS ZJAN   ,MAX(NVL(Y.SDATE ,0)) AS ZSDATE " & _
             " FROM TNATZ Y "

    mstrSQL_From1_A = ""
    If gblnTanaJanFlag = True Or gblnTanaFlag = True Then
      mstrSQL_From1_A = mstrSQL_From1_A & _
             "   AND Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND TNAERR = 0 "
    Else
      mstrSQL_From1_A = mstrSQL_From1_A & _
             " where Y.KAISYA = " & gintIni会社 & " AND Y.DELDATE = 0 AND TNAERR = 0 "

    End If

    mstrSQL_From1_A = mstrSQL_From1_A & _
             " AND Y.KUBN = 1 "
    mstrSQL_From1_A = mstrSQL_From1_A & _
             " GROUP BY Y.TENPO , Y.JAN  "
    mstrSQL_From1_A = mstrSQL_From1_A & _
             " HAVING MAX(NVL(Y.SDATE ,0)) <= " & gintTanaDate & _
             " ) Z "

    'WHERE 句
    mstrSQL_Where0 = " AND  A.DDATE > " & gintTanaDate & " AND A.DDATE <= Z.ZSDATE "


    ' Worked example with a target date of 100. A pair last counted at 105 joins branch 0, which
    ' takes DDATE 101 to 105 and negates it. A pair last counted at 95 joins branch 1, which takes
    ' DDATE 96 to 100.
    mstrSQL_Where1 = " AND A.DDATE > Z.ZSDATE AND  A.DDATE <= " & gintTanaDate


    mstrSQL = ""

    'SELECT 基本項目作成
    mstrSQL_Head = " SELECT "
    ' The optimizer hint text goes straight after SELECT and before the columns.
    mstrSQL_Head = mstrSQL_Head & gParaヒント(6).strHinto


    mstrSQL_Item0 = ""
    mstrSQL_Item1 = ""

    'FROM 句
    mstrSQL_From = _
             " FROM  SITZM A "

    'WHERE 基本
    mstrSQL_Where = _
             " WHERE  A.KAISYA = " & gintIni会社 & " AND A.DELDATE = 0 " & _
             "   AND  A.TENPO  = Z.ZTENPO " & _
             " AND  A.JAN = Z.ZJAN "

    'グループ化
    mstrSQL_Group = ""

    subTable_Chk_Clear()

    ' gintBaraType 0 keeps MKUBN 0 and 1; any other value keeps 0 and 2.
    If gintBaraType = 0 Then
      mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 1 ) "
    Else
      mstrSQL_Where = mstrSQL_Where & " AND A.MKUBN IN ( 0 , 2 ) "
    End If

    mstrSQL_From5 = ""
    mstrSQL_Where5 = ""
    ' The department condition takes precedence, so the product condition is added only when
    ' gblnTanaFlag is off.
    If gblnTanaFlag = True Then
      Call Sub部門条件追加_A()
    Else
      If gblnTanaJanFlag = True Then
        Call Sub商品条件追加_A()
      End If
    End If


    Call subSIIRE_基本()



    ' This step must run after mstrSQL_Where is reset, because it appends the KUBN filter to it.
    Call subHSIIRE_Item(int取得)


    Call subHSIIRE_Where()

    ' Both branches share head, joins, conditions and grouping. Item0 and Item1 are built together
    ' in the same order, so their column lists line up for UNION ALL.
    mstrSQL = mstrSQL_Head & _
             mstrSQL_Item0 & _
             mstrSQL_From & _
             mstrSQL_From0 & _
             mstrSQL_From5 & _
             mstrSQL_Where5 & _
             mstrSQL_From0_A & _
             mstrSQL_Where & _
             mstrSQL_Where0 & _
             mstrSQL_Group & _
             " UNION ALL " & _
             mstrSQL_Head & _
             mstrSQL_Item1 & _
             mstrSQL_From & _
             mstrSQL_From1 & _
             mstrSQL_From5 & _
             mstrSQL_Where5 & _
             mstrSQL_From1_A & _
             mstrSQL_Where & _
             mstrSQL_Where1 & _
             mstrSQL_Group
  End Sub

  ''' <summary>
  ''' Code 33 keeps KUBN 1, 11, 2, 12 and 3, and code 34 keeps KUBN 4. Any other code adds no filter
  ''' and no columns.
  ''' </summary>
  Private Sub subHSIIRE_Item(ByVal int取得 As Integer)
    Select Case int取得
      Case 33
        mstrSQL_Where = mstrSQL_Where & _
              "  AND A.KUBN  IN ( 1 , 11 , 2 , 12 , 3 ) "
        Call subItemHS_通常(int取得)
      Case 34
        mstrSQL_Where = mstrSQL_Where & _
              "  AND A.KUBN  = 4 "
        Call subItemHS_通常(int取得)
    End Select
  End Sub

  Private Sub subItemHS_通常(ByVal int取得 As Integer)
    Dim intCnt As Integer
    Dim str取得 As String

    ' Each column alias joins the mstr取得 prefix for this code with the mstr明細 suffix for the
    ' detail index.
    str取得 = mstr取得(int取得)

    For intCnt = 1 To C_明細
      With gPara明細(intCnt)
        If .blnGetFlag Then
          Dim str取得明細 As String
          str取得明細 = str取得 & mstr明細(intCnt)

          Select Case intCnt
            Case 1
              ' Branch 0 negates every sum, so movements after gintTanaDate, up to a later stocktake,
              ' are taken back out.
              mstrSQL_Item0 = mstrSQL_Item0 & " ,- SUM(NVL(A.KOSU   ,0 )) AS " & str取得明細
              mstrSQL_Item1 = mstrSQL_Item1 & " ,SUM(NVL(A.KOSU   ,0 )) AS " & str取得明細
            Case 2
              mstrSQL_Item0 = mstrSQL_Item0 & " ,- SUM(NVL(A.DKEI   ,0 )) AS " & str取得明細
              mstrSQL_Item1 = mstrSQL_Item1 & " ,SUM(NVL(A.DKEI   ,0 )) AS " & str取得明細
            Case 3
              mstrSQL_Item0 = mstrSQL_Item0 & " ,- SUM(NVL(A.UKEI   ,0 )) AS " & str取得明細
              mstrSQL_Item1 = mstrSQL_Item1 & " ,SUM(NVL(A.UKEI   ,0 )) AS " & str取得明細
            ' VB Select Case does not fall through, so detail indexes 4 to 8 add no column; only 9
            ' adds DKEIN.
            Case 4
            Case 5
            Case 6
            Case 7
            Case 8
            Case 9
              mstrSQL_Item0 = mstrSQL_Item0 & " ,- SUM(NVL(A.DKEIN ,0 )) AS " & str取得明細
              mstrSQL_Item1 = mstrSQL_Item1 & " ,SUM(NVL(A.DKEIN ,0 )) AS " & str取得明細
            Case 10
              mstrSQL_Item0 = mstrSQL_Item0 & " ,- SUM(NVL(A.UKEIN ,0 )) AS " & str取得明細
              mstrSQL_Item1 = mstrSQL_Item1 & " ,SUM(NVL(A.UKEIN ,0 )) AS " & str取得明細
            Case Else
          End Select
        End If
      End With
    Next
  End Sub

End Class
