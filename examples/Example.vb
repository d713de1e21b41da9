' The calling program's part: fill the dialog's parameters from the command line, show it, print
' the table it hands back. Arguments, each name=value:
'   kinds=23,24          kinds to aggregate (gPara取得().blnGetFlag)
'   groups=3,5           group keys, in order (gPara基本().intGroup)
'   where=3:1:5;26:0:0   filter ranges, item:from:to (gPara基本().blnWhereFlag, lngFrom, lngTo)
'   items=1,2            detail items (gPara明細().blnGetFlag)
'   sort=GTENPO:desc,…   sort items (gParaソート())
'   total41=23:1,24:2    totals 41 to 49, kind:flag (gPara取得(kind).intTotal41 …)
'   slot=1               output slot (gintDataTableNo), 1 when not given
'   any other public field of the dialog by its name, e.g. gblnKaisya_FT=True, gintKaisya_S=1,
'   mblnTenpoFree=True mudtTENPO_SET=1,2 mintTENPO_Free_MAX=2, gstrHINBANFrom=A
Imports Frm集計明細会社DD

Module Example
    Function Main(ByVal args() As String) As Integer
        Dim frm As New mFrm集計明細会社DD
        ' Runs before the arguments are applied, so any field that a matching argument names ends
        ' up with the argument's value.
        frm.subPara_new()
        ' Slot 1 is the default, and a later slot argument replaces it.
        frm.gintDataTableNo = 1
        For Each strArg As String In args
            ' Only the first '=' splits; an argument without one makes IndexOf return -1 and
            ' Substring throw.
            Dim strName As String = strArg.Substring(0, strArg.IndexOf("="c))
            Dim strValue As String = strArg.Substring(strArg.IndexOf("="c) + 1)
            Dim lst() As String = strValue.Split(","c)
            Select Case strName
                Case "kinds"
                    For Each s As String In lst
                        frm.gPara取得(CInt(s)).blnGetFlag = True
                    Next
                Case "groups"
                    For i As Integer = 0 To lst.Length - 1
                        ' The list position becomes the group order: groups=3,5 sets item 3 to 0
                        ' and item 5 to 1.
                        frm.gPara基本(CInt(lst(i))).intGroup = i
                    Next
                Case "where"
                    For Each s As String In strValue.Split(";"c)
                        ' Each entry needs item, from and to; where=3:1:5 sets item 3 to the range
                        ' 1 to 5.
                        Dim p() As String = s.Split(":"c)
                        frm.gPara基本(CInt(p(0))).blnWhereFlag = True
                        frm.gPara基本(CInt(p(0))).lngFrom = CLng(p(1))
                        frm.gPara基本(CInt(p(0))).lngTo = CLng(p(2))
                    Next
                Case "items"
                    For Each s As String In lst
                        frm.gPara明細(CInt(s)).blnGetFlag = True
                    Next
                Case "sort"
                    For i As Integer = 0 To lst.Length - 1
                        Dim p() As String = lst(i).Split(":"c)
                        frm.gParaソート(i + 1).blnSort_Flag = True
                        frm.gParaソート(i + 1).strSort_Name = p(0)
                        ' Slots count from 1 in list order; only an exact lower-case desc gives 1,
                        ' and anything else or nothing gives 0.
                        frm.gParaソート(i + 1).intSort_Type = If(p.Length > 1 AndAlso p(1) = "desc", 1, 0)
                    Next
                Case "total41", "total42", "total43", "total44", "total45", "total46", "total47", "total48", "total49"
                    ' For total41=23:1,24:2 this yields 41, which switches item 41 on and sets
                    ' intTotal41 to 1 on item 23 and to 2 on item 24.
                    Dim intTotal As Integer = CInt(strName.Substring(5))
                    frm.gPara取得(intTotal).blnGetFlag = True
                    For Each s As String In lst
                        Dim p() As String = s.Split(":"c)
                        With frm.gPara取得(CInt(p(0)))
                            Select Case intTotal
                                Case 41 : .intTotal41 = CInt(p(1))
                                Case 42 : .intTotal42 = CInt(p(1))
                                Case 43 : .intTotal43 = CInt(p(1))
                                Case 44 : .intTotal44 = CInt(p(1))
                                Case 45 : .intTotal45 = CInt(p(1))
                                Case 46 : .intTotal46 = CInt(p(1))
                                Case 47 : .intTotal47 = CInt(p(1))
                                Case 48 : .intTotal48 = CInt(p(1))
                                Case 49 : .intTotal49 = CInt(p(1))
                            End Select
                        End With
                    Next
                Case "slot"
                    frm.gintDataTableNo = CInt(strValue)
                Case Else
                    ' GetField finds public fields only; an unknown name leaves fld Nothing, so
                    ' reading FieldType throws.
                    Dim fld As Reflection.FieldInfo = frm.GetType().GetField(strName)
                    If fld.FieldType.IsArray Then
                        ' An array field gets a new array with one element per comma-separated
                        ' part, each converted to the element type.
                        Dim ary As Array = Array.CreateInstance(fld.FieldType.GetElementType(), lst.Length)
                        For i As Integer = 0 To lst.Length - 1
                            ary.SetValue(Convert.ChangeType(lst(i), fld.FieldType.GetElementType()), i)
                        Next
                        fld.SetValue(frm, ary)
                    Else
                        ' A scalar field takes the whole value, commas included, converted to its
                        ' type, so True parses as a Boolean.
                        fld.SetValue(frm, Convert.ChangeType(strValue, fld.FieldType))
                    End If
            End Select
        Next

        ' The output tables are read only after the dialog closes.
        frm.ShowDialog()

        Dim dtb As DataTable = Nothing
        ' A slot outside 1 to 5 leaves dtb Nothing, so nothing is printed.
        Select Case frm.gintDataTableNo
            Case 1 : dtb = frm.gudtOutTable_1
            Case 2 : dtb = frm.gudtOutTable_2
            Case 3 : dtb = frm.gudtOutTable_3
            Case 4 : dtb = frm.gudtOutTable_4
            Case 5 : dtb = frm.gudtOutTable_5
        End Select
        If dtb IsNot Nothing Then
            ' Prints a tab-separated header of column names, then one line per row.
            Console.WriteLine(String.Join(vbTab, dtb.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)))
            For Each row As DataRow In dtb.Rows
                Console.WriteLine(String.Join(vbTab, row.ItemArray))
            Next
        End If
        ' A cancel still prints any table first, then returns exit code 1.
        If frm.gblnCancel Then
            Console.Error.WriteLine("gblnCancel")
            Return 1
        End If
        Return 0
    End Function
End Module
