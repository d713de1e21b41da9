' What the dialog does around the kinds: group keys that join the masters, free lists, customer
' code conversion, totals 41 to 49, sort and slot, cancel, refused queries. Sales (kind 23 over
' URTZM, items 1 KOSU and 2 DKEI) carries each test unless it needs another kind.
Imports System.IO
Imports System.Windows.Forms

Public Class DialogTests

    ''' <summary>Sales rows of company 1 (DELDATE 0, KUBN 1, MKUBN 0), one per value list.</summary>
    Private Shared Function Uri(ByVal strCols As String, ByVal ParamArray strRows() As String) As String
        Return "INSERT INTO URTZM (KAISYA, DELDATE, KUBN, MKUBN, " & strCols & ") VALUES " &
            String.Join(",", strRows.Select(Function(s) "(1, 0, 1, 0, " & s & ")"))
    End Function

    Private Shared Function Run23(ByVal intGroups() As Integer, Optional ByVal setup As Action(Of mFrm集計明細会社DD) = Nothing) As String()
        Return Dialog.Rows(Dialog.Run({23}, intGroups, {1, 2}, setup))
    End Function

    <Fact>
    Public Sub MasterKeysGroupOnTheMasterValueAndKeepRowsWithoutMasterUnder0()
        Dialog.Clear()
        ' Departments 10 and 11 in line 100 of class 7, 12 in line 200 (no class row), 13 with
        ' no master of company 1; store 1 in group 40, store 2 without master; card 77 in
        ' district 3, card 78 without customer.
        Dialog.Exec("INSERT INTO BUMON VALUES (1, 10, 100), (1, 11, 100), (1, 12, 200), (2, 13, 300)",
                    "INSERT INTO BUNRI VALUES (1, 100, 7), (2, 200, 9)",
                    "INSERT INTO TENPO VALUES (1, 1, 40, 5), (2, 2, 50, 6)",
                    "INSERT INTO KMF (KAISYA, CD, CCD, CHIKU) VALUES (1, 900, 77, 3), (2, 901, 78, 4)",
                    Uri("TENPO, BUMON, CCD, KOSU, DKEI", "1, 10, 77, 1, 10", "1, 11, 77, 2, 20", "2, 12, 78, 4, 40", "2, 13, 78, 8, 80"))
        Assert.Equal({"GBUNRI=0,URI_KOSU=8,URI_DKEI=80", "GBUNRI=100,URI_KOSU=3,URI_DKEI=30", "GBUNRI=200,URI_KOSU=4,URI_DKEI=40"}, Run23({5}))
        Assert.Equal({"GDBNRI=0,URI_KOSU=12,URI_DKEI=120", "GDBNRI=7,URI_KOSU=3,URI_DKEI=30"}, Run23({4}))
        Assert.Equal({"GTENGRP=0,URI_KOSU=12,URI_DKEI=120", "GTENGRP=40,URI_KOSU=3,URI_DKEI=30"}, Run23({36}))
        Assert.Equal({"GCHIKU=0,URI_KOSU=12,URI_DKEI=120", "GCHIKU=3,URI_KOSU=3,URI_DKEI=30"}, Run23({22}))
        ' Departments of ZKUBN 2 are left out on request; those without master stay.
        Dialog.Exec("UPDATE BUMON SET ZKUBN = 2 WHERE CD = 12")
        Assert.Equal({"GBUNRI=0,URI_KOSU=8,URI_DKEI=80", "GBUNRI=100,URI_KOSU=3,URI_DKEI=30"}, Run23({5}, Sub(f) f.gblnBumonZkubnNot2 = True))
    End Sub

    <Fact>
    Public Sub ProductKeyJoinsPerStoreOrStore0ByTheLock()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, CLASS) VALUES (1, 1, 501, 5), (1, 0, 501, 6), (1, 0, 502, 7)",
                    Uri("TENPO, JAN, KOSU, DKEI", "1, 501, 1, 10", "2, 501, 2, 20", "1, 502, 4, 40"))
        Assert.Equal({"GCLASS=0,URI_KOSU=6,URI_DKEI=60", "GCLASS=5,URI_KOSU=1,URI_DKEI=10"}, Run23({9}))
        ' Load reads the lock from SNAME company 1, MAIN 999, SUB 40.
        Dialog.Exec("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1) VALUES (1, 999, 40, 1)")
        Assert.Equal({"GCLASS=6,URI_KOSU=3,URI_DKEI=30", "GCLASS=7,URI_KOSU=4,URI_DKEI=40"}, Run23({9}))
    End Sub

    <Fact>
    Public Sub TimeZoneKeyPutsEachSaleInTheZoneOfItsTime()
        Dialog.Clear()
        ' Zones are SNAME MAIN 5 rows of company 1: SUB is the zone, VALUE1 to VALUE2 its times.
        Dialog.Exec("INSERT INTO SNAME (KAISYA, MAIN, SUB, VALUE1, VALUE2) VALUES (1, 5, 1, 900, 1159), (1, 5, 2, 1200, 1759), (2, 5, 3, 0, 2359)",
                    Uri("UTIME, KOSU, DKEI", "930, 1, 10", "1159, 2, 20", "1200, 4, 40", "1800, 8, 80"))
        Assert.Equal({"GTZONE=1,URI_KOSU=3,URI_DKEI=30", "GTZONE=2,URI_KOSU=4,URI_DKEI=40"}, Run23({18}))
    End Sub

    <Fact>
    Public Sub SupplierJoinOfBudgetGroupsOnTheSupplierTerms()
        Dialog.Clear()
        ' Budget kind 28 reads YOSAN KUBN 2 rows; CD is the supplier, key 31 its CYOUAI.
        Dialog.Exec("INSERT INTO SIIRE VALUES (1, 300, 9), (2, 302, 8)",
                    "INSERT INTO YOSAN (KAISYA, KUBN, CD, SIIRE, URIAGE) VALUES (1, 2, 300, 1, 10), (1, 2, 301, 2, 20), (1, 2, 302, 4, 40)")
        Assert.Equal({"GCYOUAI=0,YOS_S_DKEI=6,YOS_S_URKEI=60", "GCYOUAI=9,YOS_S_DKEI=1,YOS_S_URKEI=10"},
                     Dialog.Rows(Dialog.Run({28}, {31}, {2, 4})))
    End Sub

    <Fact>
    Public Sub MovementJoinsStoreAndOtherStoreEachToItsOwnStoreRow()
        Dialog.Clear()
        ' Kind 17 reads IDOTZ KUBN 1 rows; key 36 is the group of TENPO, key 42 that of ATEN.
        Dialog.Exec("INSERT INTO TENPO VALUES (1, 1, 40, 5), (1, 2, 50, 6)",
                    "INSERT INTO IDOTZ (KAISYA, DELDATE, KUBN, MKUBN, TENPO, ATEN, KOSU, DKEI) VALUES " &
                    "(1, 0, 1, 0, 1, 2, 1, 10), (1, 0, 1, 0, 2, 3, 2, 20), (1, 0, 1, 0, 3, 1, 4, 40)")
        Assert.Equal({"GTENGRP=0,GATENGRP=40,IDO_O_KOSU=4,IDO_O_DKEI=40", "GTENGRP=40,GATENGRP=50,IDO_O_KOSU=1,IDO_O_DKEI=10",
                      "GTENGRP=50,GATENGRP=0,IDO_O_KOSU=2,IDO_O_DKEI=20"},
                     Dialog.Rows(Dialog.Run({17}, {36, 42}, {1, 2})))
    End Sub

    <Fact>
    Public Sub StocktakeKeysJoinTheMastersOfTheLatestCount()
        Dialog.Clear()
        ' Kind 32 keeps per store, shelf and JAN the latest count (SDATE, STIME).
        Dialog.Exec("INSERT INTO BUMON VALUES (1, 10, 100), (1, 11, 200)",
                    "INSERT INTO BUNRI VALUES (1, 100, 7)",
                    "INSERT INTO SYOHN (KAISYA, TENPO, CD, CLASS) VALUES (1, 1, 501, 5)",
                    "INSERT INTO TNATZ (KAISYA, DELDATE, TNAERR, KUBN, MKUBN, TENPO, TANA, JAN, BUMON, SDATE, STIME, KOSU, DKEI) VALUES " &
                    "(1, 0, 0, 1, 0, 1, 1, 501, 10, 1, 0, 99, 990), (1, 0, 0, 1, 0, 1, 1, 501, 10, 2, 0, 1, 10), " &
                    "(1, 0, 0, 1, 0, 1, 1, 502, 11, 1, 0, 2, 20), (1, 0, 0, 1, 0, 1, 2, 503, 12, 1, 0, 4, 40)")
        Dim run = Function(intGroup As Integer) Dialog.Rows(Dialog.Run({32}, {intGroup}, {1, 2}))
        Assert.Equal({"GBUNRI=0,TANA_L_KOSU=4,TANA_L_DKEI=40", "GBUNRI=100,TANA_L_KOSU=1,TANA_L_DKEI=10", "GBUNRI=200,TANA_L_KOSU=2,TANA_L_DKEI=20"}, run(5))
        Assert.Equal({"GDBNRI=0,TANA_L_KOSU=6,TANA_L_DKEI=60", "GDBNRI=7,TANA_L_KOSU=1,TANA_L_DKEI=10"}, run(4))
        Assert.Equal({"GCLASS=0,TANA_L_KOSU=6,TANA_L_DKEI=60", "GCLASS=5,TANA_L_KOSU=1,TANA_L_DKEI=10"}, run(9))
    End Sub

    <Fact>
    Public Sub FreeListsKeepOnlyTheListedCodes()
        Dialog.Clear()
        ' Row 1 and row 2 are in every list; each later row misses one list (store 2, department
        ' 11, supplier 21, maker 31, season 5); store 4 is in the set past the count.
        Dialog.Exec(Uri("TENPO, BUMON, SIIRE, MAKER, KISETU, KOSU, DKEI",
                        "1, 10, 20, 30, 4, 1, 10", "3, 12, 22, 32, 6, 2, 20", "2, 10, 20, 30, 4, 4, 40", "1, 11, 20, 30, 4, 8, 80",
                        "1, 10, 21, 30, 4, 16, 160", "1, 10, 20, 31, 4, 32, 320", "1, 10, 20, 30, 5, 64, 640", "4, 10, 20, 30, 4, 128, 1280"))
        Assert.Equal({"GTENPO=1,URI_KOSU=1,URI_DKEI=10", "GTENPO=3,URI_KOSU=2,URI_DKEI=20"}, Run23({3},
            Sub(f)
                For Each i As Integer In {3, 6, 7, 8, 29}
                    Dialog.Where(f, i, 0, 0)
                Next
                f.mblnTenpoFree = True : f.mudtTENPO_SET = {1, 3, 4} : f.mintTENPO_Free_MAX = 2
                f.mblnBumonFree = True : f.mudtBUMON_SET = {10, 12} : f.mintBUMON_Free_MAX = 2
                f.mblnSiireFree = True : f.mudtSIIRE_SET = {20, 22} : f.mintSIIRE_Free_MAX = 2
                f.mblnMakerFree = True : f.mudtMAKER_SET = {30, 32} : f.mintMAKER_Free_MAX = 2
                f.mblnKisetuFree = True : f.mudtKISETU_SET = {4, 6} : f.mintKISETU_Free_MAX = 2
            End Sub))
        ' The product-number list is read by the product kind 70 (SYOHN), quotes doubled.
        Dialog.Exec("INSERT INTO SYOHN (KAISYA, DELDATE, TENPO, CD, BUMON, HINBAN) VALUES (1, 0, 1, 1, 10, 'A''1'), (1, 0, 1, 2, 20, 'B'), (1, 0, 1, 3, 30, 'C')")
        Assert.Equal({"GSYOHN=1,SYOHN_KOSU=10", "GSYOHN=2,SYOHN_KOSU=20"}, Dialog.Rows(Dialog.Run({70}, {10}, {1},
            Sub(f)
                Dialog.Where(f, 26, 0, 0)
                f.mblnHINBANFree = True : f.mudtHINBAN_SET = {"A'1", "B"} : f.mintHINBAN_Free_MAX = 2
            End Sub)))
    End Sub

    <Fact>
    Public Sub CustomerRangeOfCardCodesBecomesCustomerCodesThroughKMF()
        Dialog.Clear()
        ' Card 77 is customer 900 of company 1; card 5 is a customer of company 2 only.
        Dialog.Exec("INSERT INTO KMF (KAISYA, CD, CCD) VALUES (1, 900, 77), (2, 1, 5)",
                    Uri("KYAKU, KOSU, DKEI", "4, 1, 10", "5, 2, 20", "800, 4, 40", "900, 8, 80", "901, 16, 160"))
        ' Cards 5 to 77 become customers 5 (no such card, kept) to 900.
        Assert.Equal({"GKAYKU=5,URI_KOSU=2,URI_DKEI=20", "GKAYKU=800,URI_KOSU=4,URI_DKEI=40", "GKAYKU=900,URI_KOSU=8,URI_DKEI=80"},
                     Run23({12}, Sub(f) Dialog.Where(f, 12, 5, 77)))
        Assert.Equal({"GKAYKU=5,URI_KOSU=2,URI_DKEI=20"},
                     Run23({12}, Sub(f)
                                     Dialog.Where(f, 12, 5, 77)
                                     f.gblnCCD_To_KYAKU = False
                                 End Sub))
    End Sub

    <Fact>
    Public Sub KeysAKindHasNoColumnForSelect0AndTheFirstKeyWithATermOpensGroupBy()
        Dialog.Clear()
        ' One row of store 1 for each builder. Key 38 is a column of no kind, 41 (other store)
        ' only of movements, 20 (register) only of sales, 18 (time zone) neither of stocktakes
        ' nor of orders; item 1 alone gives the budget no amount to keep groups by, and expenses
        ' no sum.
        Dialog.Exec("INSERT INTO ZAITZ (KAISYA,TENPO,S_DATE,DELDATE,MKUBN,TAKOSU,TYKOSU) VALUES (1,1,20260105,0,0,3,2)",
                    "INSERT INTO SITZM (KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,KOSU) VALUES (1,1,20260105,1,0,0,2)",
                    "INSERT INTO IDOTZ (KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,KOSU) VALUES (1,1,20260105,1,0,0,3),(1,1,20260105,51,0,0,4)",
                    Uri("TENPO, DDATE, KOSU", "1, 20260105, 5"),
                    "INSERT INTO YOSAN (KAISYA,TENPO,CD,YMD,KUBN) VALUES (1,1,0,202601,1)",
                    "INSERT INTO TNATZ (KAISYA,TENPO,TANA,JAN,SDATE,STIME,KUBN,MKUBN,DELDATE,TNAERR,KOSU) VALUES (1,1,1,1,20260105,0,1,0,0,0,6)",
                    "INSERT INTO EIGYO (KAISYA,TENPO,YMD,KYAKU1) VALUES (1,1,20260105,7)",
                    "INSERT INTO HACYU (KAISYA,TENPO,DELDATE,KOSU) VALUES (1,1,0,8)")
        Assert.Equal({"GNDATE=0,GTENPO=1,GATEN=0,GREGNO=0,ZAI_R_KOSU=1,SIR_KOSU=2,IDO_O_KOSU=3,URI_KOSU=5,YOS_B_KOSU=0," &
                      "TANA_A_KOSU=6,TANA_L_KOSU=6,EIGYO_KOSU=7,KEIHI_KOSU=0,HACYU_S_KOSU=8"},
                     Dialog.Rows(Dialog.Run({3, 14, 17, 23, 27, 31, 32, 56, 57, 66}, {38, 3, 41, 20}, {1})))
        Assert.Equal({"GTZONE=0,GTENPO=1,TANA_L_KOSU=6,HACYU_S_KOSU=8"}, Dialog.Rows(Dialog.Run({32, 66}, {18, 3}, {1})))
    End Sub

    <Fact>
    Public Sub TotalsAddAndSubtractOtherKindsColumnsOnTheMergedRow()
        Dialog.Clear()
        ' Kind 23 reads KUBN 1 rows, kind 24 (returns) KUBN 2 rows; store 2 has no returns.
        Dialog.Exec(Uri("TENPO, KOSU, DKEI", "1, 5, 50", "2, 3, 30"),
                    "INSERT INTO URTZM (KAISYA, DELDATE, KUBN, MKUBN, TENPO, KOSU, DKEI) VALUES (1, 0, 2, 0, 1, 2, 20)")
        Assert.Equal({"GTENPO=1,URI_KOSU=5,URI_H_KOSU=2,TOT1_KOSU=3,TOT9_KOSU=-7", "GTENPO=2,URI_KOSU=3,URI_H_KOSU=0,TOT1_KOSU=3,TOT9_KOSU=-3"},
                     Dialog.Rows(Dialog.Run({23, 24, 41, 49}, {3}, {1},
            Sub(f)
                f.gPara取得(23).intTotal41 = 1
                f.gPara取得(24).intTotal41 = 2
                f.gPara取得(23).intTotal49 = 9
                f.gPara取得(24).intTotal49 = 9
            End Sub)))
    End Sub

    <Fact>
    Public Sub SortItemsThenGroupKeysOrderTheTableInTheChosenSlotOnly()
        Dialog.Clear()
        Dialog.Exec(Uri("TENPO, BUMON, KOSU, DKEI", "2, 10, 1, 10", "1, 11, 1, 10", "1, 10, 1, 10", "3, 10, 5, 50", "1, 12, 2, 20"))
        Dim frm As mFrm集計明細会社DD = Dialog.Show(
            Sub(f)
                f.gPara取得(23).blnGetFlag = True
                f.gPara明細(1).blnGetFlag = True
                f.gPara基本(6).intGroup = 0
                f.gPara基本(3).intGroup = 1
                f.gParaソート(1).blnSort_Flag = True : f.gParaソート(1).strSort_Name = "URI_KOSU" : f.gParaソート(1).intSort_Type = 1
                f.gintDataTableNo = 3
            End Sub)
        Assert.Equal({"GBUMON=10,GTENPO=3,URI_KOSU=5", "GBUMON=12,GTENPO=1,URI_KOSU=2", "GBUMON=10,GTENPO=1,URI_KOSU=1",
                      "GBUMON=10,GTENPO=2,URI_KOSU=1", "GBUMON=11,GTENPO=1,URI_KOSU=1"}, Dialog.Rows(frm.gudtOutTable_3))
        Assert.Equal(5, frm.gintRowCo)
        Assert.Equal(0, frm.gudtOutTable_1.Columns.Count)
        ' Another number hands back none.
        frm = Dialog.Show(
            Sub(f)
                f.gPara取得(23).blnGetFlag = True
                f.gPara基本(3).intGroup = 0
                f.gintDataTableNo = 6
            End Sub)
        Assert.False(frm.gblnCancel)
        Assert.True({frm.gudtOutTable_1, frm.gudtOutTable_2, frm.gudtOutTable_3, frm.gudtOutTable_4, frm.gudtOutTable_5}.All(Function(t) t.Columns.Count = 0))
    End Sub

    <Fact>
    Public Sub CancelBetweenTwoKindsStopsBeforeTheSecond()
        Dialog.Clear()
        ' Enough sales that kind 23 outlasts a tick; the return row of kind 24 is never read.
        Dialog.Exec("INSERT INTO URTZM (KAISYA, DELDATE, KUBN, MKUBN, TENPO, KOSU) SELECT 1, 0, 1, 0, 1, 1 FROM generate_series(1, 1500000)",
                    "INSERT INTO URTZM (KAISYA, DELDATE, KUBN, MKUBN, TENPO, KOSU) VALUES (1, 0, 2, 0, 1, 7)")
        Dim lngLog As Long = If(File.Exists(Dialog.LogFile), New FileInfo(Dialog.LogFile).Length, 0)
        Dim blnClicked As Boolean = False
        Dim frm As mFrm集計明細会社DD = Dialog.Show(
            Sub(f)
                f.gPara取得(23).blnGetFlag = True
                f.gPara取得(24).blnGetFlag = True
                f.gPara明細(1).blnGetFlag = True
                f.gPara基本(3).intGroup = 0
            End Sub,
            Sub(f)
                ' The button shows the kind in hand; after kind 23 the next tick lands between kinds.
                If Not blnClicked AndAlso f.Controls("btnCancel").Text.EndsWith("(23)") Then
                    blnClicked = True
                    CType(f.Controls("btnCancel"), Button).PerformClick()
                End If
            End Sub)
        Assert.True(frm.gblnCancel)
        Assert.Equal(1, Dialog.MessageCount)
        Dim strLog As String = ReadFrom(lngLog)
        Assert.Contains("ユーザーキャンセルされました。", strLog)
        Assert.DoesNotContain("URI_H_KOSU", strLog)
        Assert.Equal({"GTENPO=1,URI_KOSU=1500000,URI_H_KOSU=0"}, Dialog.Rows(frm.gudtOutTable_1))
    End Sub

    <Fact>
    Public Sub RefusedQueryIsLoggedWithItsSqlCancelsAndCloses()
        Dialog.Clear()
        Dialog.Exec(Uri("TENPO, KOSU", "1, 5"),
                    "INSERT INTO IDOTZ (KAISYA, DELDATE, KUBN, MKUBN, TENPO, KOSU) VALUES (1, 0, 1, 0, 1, 3)")
        Dim lngLog As Long = If(File.Exists(Dialog.LogFile), New FileInfo(Dialog.LogFile).Length, 0)
        ' Kind 17 loads; the sales hint (slot 4) is no comment, so the database refuses kind 23.
        Dim frm As mFrm集計明細会社DD = Dialog.Show(
            Sub(f)
                f.gPara取得(17).blnGetFlag = True
                f.gPara取得(23).blnGetFlag = True
                f.gPara明細(1).blnGetFlag = True
                f.gPara基本(3).intGroup = 0
                f.gParaヒント(4).strHinto = " NO HINT "
            End Sub)
        Assert.True(frm.gblnCancel)
        Assert.Equal(0, frm.gintRowCo)
        Assert.Matches("ERR .* SELECT  NO HINT .*FROM  URTZM A", ReadFrom(lngLog))
    End Sub

    Private Shared Function ReadFrom(ByVal lngStart As Long) As String
        Using s As New FileStream(Dialog.LogFile, FileMode.Open, FileAccess.Read)
            s.Position = lngStart
            Return New StreamReader(s).ReadToEnd()
        End Using
    End Function

End Class
