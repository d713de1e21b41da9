' Builds the column list and GROUP BY clause of a grouped SQL query from the list of grouping keys
' the user picked. For each key it appends a select expression, aliased by mstr基本, to
' mstrSQL_Head, and usually a matching grouping column to mstrSQL_Group. Keys read from joined
' tables (aliases B, C, D, I) also call the matching table-add routine when that table's blnTable
' flag is still False. Both strings are appended to and never reset, so the caller must prepare
' them beforehand, with mstrSQL_Group empty.
Partial Public Class mFrm集計明細会社DD
    Inherits System.Windows.Forms.Form

#Region "subTANALast_基本"
    ''' <summary>
    ''' Walks the chosen keys in order, so the select columns come out in the same order as
    ''' mintGroup. Example with keys 3, 12, 46: the head gets the TENPO column, then " 0 AS " with
    ''' the key 12 alias, then the KAISYA column, each separated by " , ". The group string becomes
    ''' " GROUP BY " followed by A.TENPO and A.KAISYA, separated by " , ".
    ''' </summary>
    Private Sub subTANALast_基本()
        Dim i As Integer
        Dim iGroupNo As Integer

        ' The bound is inclusive, so mintGROUP_Max is the index of the last key, not a count.
        For i = 0 To mintGROUP_Max
            iGroupNo = mintGroup(i)

            ' The first key gets no leading comma in the select list.
            If i > 0 Then
                mstrSQL_Head = mstrSQL_Head & " , "
            End If
            Select Case iGroupNo
                ' These keys never add a GROUP BY column, so they get no comma there. The
                ' comma is written before the next grouped key instead, so keys 1, 12, 3 give
                ' "GROUP BY A.SDATE , A.TENPO", and the first grouped key opens the clause.
                Case 12, 13, 18, 20, 21, 22, 23, 24, 25, 30, 31, 38, 39, 40, 41, 42, 43, 44, 45, 47, 48, 49, 50
                Case Else
                    ' The test only checks whether the string is empty, so any text already in
                    ' mstrSQL_Group when the method starts makes the first grouped key get a comma
                    ' instead of the clause opener.
                    If mstrSQL_Group = "" Then mstrSQL_Group = " GROUP BY  " Else mstrSQL_Group = mstrSQL_Group & " , "
            End Select

            ' This second Select writes the actual expressions; it must run after the separator
            ' step above so each column lands after its comma.
            Select Case iGroupNo
                Case 1
                    ' NVL turns a null key into 0 in the output, while grouping stays on the raw
                    ' column; Oracle still groups nulls together, and they then show as 0.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SDATE,  0 ) AS  " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.SDATE "
                Case 2
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.STIME,  0 ) AS  " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.STIME "
                Case 3
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TENPO,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.TENPO "
                Case 4
                    mstrSQL_Head = mstrSQL_Head & " NVL(C.GRUP,  0 ) AS " & mstr基本(iGroupNo)
                    ' For columns from joined tables, the grouping is on the same NVL expression
                    ' as the select, so null rows from the outer side group with real zeros.
                    mstrSQL_Group = mstrSQL_Group & " NVL(C.GRUP,0) "
                    ' Key 4 reads alias C yet calls both the BUMON and BUNRI adders, each only
                    ' when its flag is False; key 5 below reads B and needs only the BUMON adder.
                    If blnTable(1) = False Then
                        subTanaBUMON_Add()
                    End If
                    If blnTable(2) = False Then
                        subTanaBUNRI_Add()
                    End If
                Case 5
                    mstrSQL_Head = mstrSQL_Head & " NVL(B.GRUP,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(B.GRUP,0) "
                    If blnTable(1) = False Then
                        subTanaBUMON_Add()
                    End If
                Case 6
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.BUMON,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.BUMON "
                Case 7
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SIIRE,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.SIIRE "
                Case 8
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.MAKER,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.MAKER "
                Case 9
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.CLASS,  0 ) AS " & mstr基本(iGroupNo)
                    ' Keys 9, 14, 15, 19, 34 and 35 all read alias D and share blnTable(3), so
                    ' several of them in one run still reach subTanaSYOHN_Add only while that flag
                    ' is False.
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.CLASS,0) "
                    If blnTable(3) = False Then
                        subTanaSYOHN_Add()
                    End If
                Case 10
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.JAN,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.JAN "
                Case 11
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TANTO,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.TANTO "
                Case 12
                    ' Constant-zero keys keep a placeholder column, so the result's column
                    ' positions still follow mintGroup. They add nothing to GROUP BY, which
                    ' matches the first Select's list.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(iGroupNo)
                Case 13
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(iGroupNo)
                Case 14
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SYUKYU,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SYUKYU,0) "
                    If blnTable(3) = False Then
                        subTanaSYOHN_Add()
                    End If
                Case 15
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.REPOT,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.REPOT,0) "
                    If blnTable(3) = False Then
                        subTanaSYOHN_Add()
                    End If
                Case 16
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.TANA,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.TANA "
                Case 17
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.HTNO,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.HTNO "
                Case 18
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 19
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.ITAK,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.ITAK,0) "
                    If blnTable(3) = False Then
                        subTanaSYOHN_Add()
                    End If
                Case 20
                    mstrSQL_Head = mstrSQL_Head & " 0 AS " & mstr基本(iGroupNo)
                Case 21
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 22
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 23
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 24
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 25
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 26
                    ' There is no AS here, but the alias still names the column, since Oracle
                    ' accepts a bare alias after an expression. Text keys like this one default to
                    ' a single space instead of 0.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.HINBAN,' ' )  " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.HINBAN "
                Case 27
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLONO, 0 )  " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.COLONO "
                Case 28
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SIZENO, 0 )  " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.SIZENO "
                Case 29
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KISETU, 0 )  " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.KISETU "
                Case 30
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 31
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 32
                    ' Colour and size are text columns, so nulls become ' ' rather than 0 and keep
                    ' a string type.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.COLOR,' ' ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.COLOR "
                Case 33
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.SSIZE,' ' ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.SSIZE "
                Case 34
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.TANTO,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.TANTO,0) "
                    If blnTable(3) = False Then
                        subTanaSYOHN_Add()
                    End If
                Case 35
                    mstrSQL_Head = mstrSQL_Head & " NVL(D.SSDATE,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(D.SSDATE,0) "
                    If blnTable(3) = False Then
                        subTanaSYOHN_Add()
                    End If
                Case 36
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GRUP,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GRUP,0) "
                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If
                Case 37
                    mstrSQL_Head = mstrSQL_Head & " NVL(I.GYOUTAICD,  0 ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " NVL(I.GYOUTAICD,0) "
                    If blnTable(7) = False Then
                        subTENPO_ADD()
                    End If
                Case 38 To 45
                    ' Keys 38 to 45 all take this single branch and emit a zero placeholder,
                    ' consistent with their no-GROUP-BY entry above.
                    mstrSQL_Head = mstrSQL_Head & " 0 AS  " & mstr基本(iGroupNo)
                Case 46
                    ' Key 46 groups on A.KAISYA directly, like the other base-table keys, while
                    ' its select maps nulls to 0.
                    mstrSQL_Head = mstrSQL_Head & " NVL(A.KAISYA,0  ) AS " & mstr基本(iGroupNo)
                    mstrSQL_Group = mstrSQL_Group & " A.KAISYA "
            End Select
        Next

    End Sub
#End Region

End Class
