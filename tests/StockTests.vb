' Stock kinds (1, 3, 4, 5) and since-snapshot kinds (7 to 12, 59, 60): each store's latest
' ZAITZ snapshot on or before the period start (gPara基本(1).lngFrom) decides what counts.
Public Class StockTests

    ''' <summary>
    ''' This is the period start for every test here. Snapshots count only if dated on or before it,
    ''' and move rows dated on it are expected to stay out.
    ''' </summary>
    Private Const From As Long = 20260115

    ''' <summary>Snapshots: store 1 on 0101 and 0110, store 2 on 0105, store 1 again after From.</summary>
    Private Sub Snapshots()
        ' Rows of 100 or 1000 are the ones a correct read skips: MKUBN 2, a nonzero DELDATE, a
        ' date after From, and company 2. Store 1's 0101 row loses to its 0110 rows, of which
        ' MKUBN 0 and 1 count.
        Dialog.Exec("INSERT INTO ZAITZ (KAISYA,TENPO,S_DATE,DELDATE,MKUBN,JAN,BUMON,TAKOSU,TADKEI) VALUES " &
                    "(1,1,20260101,0,0,1,1,5,50),(1,1,20260110,0,0,1,1,7,70),(1,1,20260110,0,1,2,2,1,10)," &
                    "(1,1,20260110,0,2,1,1,100,1000),(1,1,20260110,1,0,1,1,100,1000),(1,1,20260120,0,0,1,1,100,1000)," &
                    "(1,2,20260105,0,0,1,1,3,30),(2,1,20260110,0,0,1,1,100,1000)")
    End Sub

    ''' <summary>Rows (store, date, KUBN, quantity[, company, MKUBN, DELDATE, JAN, BUMON]) of a since-snapshot table.</summary>
    Private Sub Moves(ByVal strTable As String, ByVal ParamArray r()() As Long)
        ' When a row is shorter, company, MKUBN, DELDATE, JAN and BUMON default to 1, 0, 0, 1 and
        ' 1, and DKEI is always ten times the quantity; {1, 20260112, 3, 1, 1, 2} thus becomes a
        ' company 1 row with MKUBN 2.
        Dialog.Exec("INSERT INTO " & strTable & " (KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,JAN,BUMON,KOSU,DKEI) VALUES " &
                    String.Join(",", r.Select(Function(x) String.Format("({0},{1},{2},{3},{4},{5},{6},{7},{8},{9})",
                        If(x.Length > 4, x(4), 1), x(0), x(1), x(2), If(x.Length > 5, x(5), 0), If(x.Length > 6, x(6), 0),
                        If(x.Length > 7, x(7), 1), If(x.Length > 8, x(8), 1), x(3), x(3) * 10)).ToArray()))
    End Sub

    ''' <summary>
    ''' Sets basic item 1 to From through the month's end and then runs extra, so extra can add
    ''' filters or flags on top of the date range.
    ''' </summary>
    Private Function Period(Optional ByVal extra As Action(Of mFrm集計明細会社DD) = Nothing) As Action(Of mFrm集計明細会社DD)
        Return Sub(f)
                   Dialog.Where(f, 1, From, 20260131)
                   If extra IsNot Nothing Then extra(f)
               End Sub
    End Function

    <Fact>
    Public Sub SnapshotStockReadsEachStoresLatestSnapshotBeforeThePeriod()
        Dialog.Clear()
        Snapshots()
        ' Store 1 reads only its 0110 rows, 7 + 1 = 8 and 70 + 10 = 80; store 2 reads its single
        ' 0105 row.
        Assert.Equal({"GTENPO=1,SZAI_TA_KOSU=8,SZAI_TA_DKEI=80", "GTENPO=2,SZAI_TA_KOSU=3,SZAI_TA_DKEI=30"},
                     Dialog.Rows(Dialog.Run({1}, {3}, {1, 2}, Period())))
    End Sub

    <Fact>
    Public Sub StockSumsInMinusOutOverThePeriodWhereTheyDiffer()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO ZAITZ (KAISYA,TENPO,S_DATE,DELDATE,MKUBN,TAKOSU,TYKOSU,TADKEI,TYDKEI) VALUES " &
                    "(1,1,20260115,0,0,10,4,100,40),(1,1,20260131,0,1,3,1,30,10),(1,1,20260201,0,0,9,0,90,0)," &
                    "(1,1,20260120,0,0,5,5,50,0),(1,2,20260120,0,0,2,0,20,0),(1,2,20260120,0,2,9,0,90,0)")
        ' Store 1 expects quantities (10-4)+(3-1)+(5-5) = 8. Item 2 sums 60+20 = 80 without the
        ' 0120 row, whose quantities are equal, and item 5 adds that row's 50 to reach 130. The
        ' 0201 row is past the period end, and store 2's MKUBN 2 row is left out.
        Assert.Equal({"GTENPO=1,ZAI_R_KOSU=8,ZAI_R_DKEI=80,ZAI_R_ZAIKO=130", "GTENPO=2,ZAI_R_KOSU=2,ZAI_R_DKEI=20,ZAI_R_ZAIKO=20"},
                     Dialog.Rows(Dialog.Run({3}, {3}, {1, 2, 5}, Period())))
    End Sub

    <Fact>
    Public Sub BookStockReadsTheSnapshotOfThePeriodEnd()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO ZAITZ (KAISYA,TENPO,S_DATE,DELDATE,MKUBN,TAKOSU,TYKOSU,TADKEI,TYDKEI) VALUES " &
                    "(1,1,20260131,0,0,10,4,100,40),(1,1,20260131,0,1,3,1,30,10),(1,1,20260130,0,0,9,9,90,90)," &
                    "(1,2,20260131,0,0,2,1,20,10),(1,2,20260131,1,0,9,9,90,90)")
        ' Only the 0131 snapshot counts: store 1 adds its MKUBN 0 and 1 rows, 10+3 and 4+1, and
        ' skips the 0130 row; store 2 skips its deleted row.
        Assert.Equal({"GTENPO=1,EZAI_TA_KOSU=13,EZAI_TA_DKEI=130,EZAI_TY_KOSU=5,EZAI_TY_DKEI=50",
                      "GTENPO=2,EZAI_TA_KOSU=2,EZAI_TA_DKEI=20,EZAI_TY_KOSU=1,EZAI_TY_DKEI=10"},
                     Dialog.Rows(Dialog.Run({4, 5}, {3}, {1, 2}, Period())))
    End Sub

    <Fact>
    Public Sub PurchasesCountAfterEachStoresSnapshotUpToThePeriodStart()
        Dialog.Clear()
        Snapshots()
        ' Store 1 from 0110 (exclusive), store 2 from 0105, store 3 has no snapshot; From itself is out.
        Moves("SITZM", {1, 20260110, 4, 90}, {1, 20260111, 4, 2}, {1, 20260114, 1, 3}, {1, 20260114, 12, 4},
              {1, 20260115, 4, 90}, {1, 20260112, 3, 1, 1, 2}, {2, 20260105, 3, 90}, {2, 20260106, 4, 5},
              {2, 20260107, 3, 1}, {3, 20260112, 4, 90}, {1, 20260112, 4, 90, 1, 0, 1})
        ' In store 1, KUBN 4 gives 2, KUBN 1 and 12 give 3+4 = 7, and its KUBN 3 row has MKUBN 2.
        ' In store 2, KUBN 4 gives 5 and KUBN 3 gives 1. The rows of 90 fall on a snapshot date,
        ' on From, at store 3, or on a deleted row.
        Assert.Equal({"GTENPO=1,SSIR_B_KOSU=2,SSIR_B_DKEI=20,SSIR_KOSU=7,SSIR_DKEI=70,SSIR_N_KOSU=0,SSIR_N_DKEI=0",
                      "GTENPO=2,SSIR_B_KOSU=5,SSIR_B_DKEI=50,SSIR_KOSU=0,SSIR_DKEI=0,SSIR_N_KOSU=1,SSIR_N_DKEI=10"},
                     Dialog.Rows(Dialog.Run({7, 8, 9}, {3}, {1, 2}, Period())))
    End Sub

    <Fact>
    Public Sub MovesCountAfterEachStoresSnapshotUpToThePeriodStart()
        Dialog.Clear()
        Snapshots()
        Moves("IDOTZ", {1, 20260110, 1, 90}, {1, 20260111, 1, 2}, {1, 20260114, 12, 3}, {1, 20260113, 5, 4},
              {1, 20260115, 1, 90}, {2, 20260105, 51, 90}, {2, 20260106, 51, 5}, {2, 20260106, 4, 1}, {3, 20260112, 1, 90})
        ' Kind 10 takes every KUBN here, so store 1 has 2+4+3 = 9 and store 2 has 5+1 = 6. Kind 59
        ' gets the KUBN 1 and 4 rows (2 and 1), and kind 60 gets the KUBN 12 and 51 rows (3 and
        ' 5).
        Assert.Equal({"GTENPO=1,SIDO_KOSU=9,SIDO_DKEI=90,SIDO_IDO_KOSU=2,SIDO_IDO_DKEI=20,SIDO_FUR_KOSU=3,SIDO_FUR_DKEI=30",
                      "GTENPO=2,SIDO_KOSU=6,SIDO_DKEI=60,SIDO_IDO_KOSU=1,SIDO_IDO_DKEI=10,SIDO_FUR_KOSU=5,SIDO_FUR_DKEI=50"},
                     Dialog.Rows(Dialog.Run({10, 59, 60}, {3}, {1, 2}, Period())))
    End Sub

    <Fact>
    Public Sub SalesCountAfterEachStoresSnapshotUpToThePeriodStart()
        Dialog.Clear()
        Snapshots()
        Moves("URTZM", {1, 20260110, 1, 90}, {1, 20260111, 1, 2}, {1, 20260114, 12, 3}, {1, 20260113, 5, 90},
              {1, 20260115, 1, 90}, {2, 20260105, 1, 90}, {2, 20260106, 2, 5}, {3, 20260112, 1, 90})
        ' Moves sets no URKEI, so SURI_URKEI stays 0; NEBK becomes 100 per unit for kind 12 to
        ' sum.
        Dialog.Exec("UPDATE URTZM SET NEBK = KOSU * 100")
        ' Store 1 counts its KUBN 1 and 12 rows, 2+3 = 5 with NEBK 500, and drops the KUBN 5 row;
        ' store 2 counts its KUBN 2 row of 5. Kind 12 puts the NEBK sum in both of its items.
        Assert.Equal({"GTENPO=1,SURI_KOSU=5,SURI_URKEI=0,SURI_UNEBIK=0,SURI_N_KOSU=0,SURI_N_URKEI=500,SURI_N_UNEBIK=500",
                      "GTENPO=2,SURI_KOSU=5,SURI_URKEI=0,SURI_UNEBIK=0,SURI_N_KOSU=0,SURI_N_URKEI=500,SURI_N_UNEBIK=500"},
                     Dialog.Rows(Dialog.Run({11, 12}, {3}, {1, 4, 11}, Period())))
    End Sub

    ''' <summary>The same since-snapshot rows (store, date, quantity, company, JAN, BUMON) in SITZM, IDOTZ and URTZM.</summary>
    Private Sub AllMoves(ByVal ParamArray r()() As Long)
        For Each t In {"SITZM", "IDOTZ", "URTZM"}
            ' Each row goes to all three tables, with KUBN 4 in SITZM and 1 elsewhere and MKUBN
            ' and DELDATE 0, so kinds 7, 10 and 11 each see the same quantities.
            Moves(t, r.Select(Function(x) New Long() {x(0), x(1), If(t = "SITZM", 4, 1), x(2), x(3), 0, 0, x(4), x(5)}).ToArray())
        Next
    End Sub

    <Fact>
    Public Sub TanakanLimitsEachBuilderToTheTerminalsListedStoreDepartmentsOrProducts()
        Dialog.Clear()
        Snapshots()
        ' Listed for terminal 1 with TYOU 1: store 1 with JAN 1 / BUMON 1, store 2 with JAN 2 / BUMON 2.
        Dialog.Exec("INSERT INTO TANAKAN (KAISYA,TENPO,TNMTNO,TYOU,TTENPO,TJAN,TBUMON) VALUES " &
                    "(1,1,1,1,1,1,1),(1,1,1,1,2,2,2),(1,1,1,0,1,2,2),(1,1,2,1,2,1,1)")
        AllMoves({1, 20260111, 2, 1, 1, 1}, {1, 20260112, 3, 1, 2, 2}, {2, 20260106, 5, 1, 2, 2}, {2, 20260107, 7, 1, 1, 1})
        ' Kept are store 1's JAN 1 move of 2 and snapshot of 7, and store 2's JAN 2 move of 5. The
        ' moves of 3 and 7 and store 2's snapshot of 3 pair a store with an unlisted JAN and
        ' BUMON, and the TYOU 0 and terminal 2 rows add nothing.
        Dim strWant() As String = {"GTENPO=1,SZAI_TA_KOSU=7,SSIR_B_KOSU=2,SIDO_KOSU=2,SURI_KOSU=2",
                                   "GTENPO=2,SZAI_TA_KOSU=0,SSIR_B_KOSU=5,SIDO_KOSU=5,SURI_KOSU=5"}
        Assert.Equal(strWant, Dialog.Rows(Dialog.Run({1, 7, 10, 11}, {3}, {1}, Period(Sub(f) f.gblnTanaFlag = True))))
        ' Each listed JAN pairs with the same BUMON, so the JAN filter keeps the same rows as the
        ' department filter.
        Assert.Equal(strWant, Dialog.Rows(Dialog.Run({1, 7, 10, 11}, {3}, {1}, Period(Sub(f) f.gblnTanaJanFlag = True))))
        ' Customer (12) and terminal (17) keys: a constant in the outer select of the TANAKAN
        ' variants that have no column for them, and no GROUP BY term.
        Assert.Equal({"GKAYKU=0,GTENPO=1,GHTNO=0,SZAI_TA_KOSU=7,SSIR_B_KOSU=2,SIDO_KOSU=2,SURI_KOSU=2",
                      "GKAYKU=0,GTENPO=2,GHTNO=0,SZAI_TA_KOSU=0,SSIR_B_KOSU=5,SIDO_KOSU=5,SURI_KOSU=5"},
                     Dialog.Rows(Dialog.Run({1, 7, 10, 11}, {12, 3, 17}, {1}, Period(Sub(f) f.gblnTanaJanFlag = True))))
    End Sub

    <Fact>
    Public Sub CompanyRangeReadsEveryCompanyInIt()
        Dialog.Clear()
        Snapshots()
        Dialog.Exec("INSERT INTO ZAITZ (KAISYA,TENPO,S_DATE,DELDATE,MKUBN,TAKOSU,TYKOSU) VALUES (1,1,20260131,0,0,4,1),(2,1,20260131,0,0,6,2),(3,1,20260131,0,0,90,0)")
        AllMoves({1, 20260111, 2, 1, 1, 1}, {1, 20260112, 3, 2, 1, 1}, {1, 20260112, 90, 3, 1, 1})
        ' Company 3's rows of 90 are out. Store 1 has snapshots 8 (company 1) and 100 (company 2),
        ' in minus out (4-1)+(6-2) = 7, 0131 stock 4+6 = 10, and moves 2+3 = 5 per kind.
        Assert.Equal({"GTENPO=1,SZAI_TA_KOSU=108,ZAI_R_KOSU=7,EZAI_TA_KOSU=10,SSIR_B_KOSU=5,SIDO_KOSU=5,SURI_KOSU=5",
                      "GTENPO=2,SZAI_TA_KOSU=3,ZAI_R_KOSU=0,EZAI_TA_KOSU=0,SSIR_B_KOSU=0,SIDO_KOSU=0,SURI_KOSU=0"},
                     Dialog.Rows(Dialog.Run({1, 3, 4, 7, 10, 11}, {3}, {1}, Period(
                         Sub(f)
                             f.gblnKaisya_FT = True
                             f.gintKaisya_S = 1
                             f.gintKaisya_E = 2
                         End Sub))))
    End Sub

    <Fact>
    Public Sub GroupOnTheDepartmentsGroupJoinsBumonAndBunri()
        Dialog.Clear()
        Snapshots()
        Dialog.Exec("INSERT INTO BUMON (KAISYA,CD,GRUP) VALUES (1,1,10),(1,2,20),(1,3,10)",
                    "INSERT INTO BUNRI (KAISYA,CD,GRUP) VALUES (1,10,100),(1,20,200)",
                    "INSERT INTO TANAKAN (KAISYA,TENPO,TNMTNO,TYOU,TTENPO,TJAN) VALUES (1,1,1,1,1,1),(1,1,1,1,1,2),(1,1,1,1,2,1)")
        AllMoves({1, 20260111, 2, 1, 1, 1}, {1, 20260112, 3, 1, 1, 3}, {2, 20260106, 5, 1, 1, 2}, {1, 20260113, 7, 1, 1, 9})
        ' Departments 1 and 3 map through group 10 to 100, and department 2 through 20 to 200. So
        ' 100 takes the snapshots 7+3 and the moves 2+3, 200 takes snapshot 1 and move 5, and
        ' department 9, which has no BUMON row, lands under 0.
        Dim strWant() As String = {"GDBNRI=0,SZAI_TA_KOSU=0,SSIR_B_KOSU=7,SIDO_KOSU=7,SURI_KOSU=7",
                                   "GDBNRI=100,SZAI_TA_KOSU=10,SSIR_B_KOSU=5,SIDO_KOSU=5,SURI_KOSU=5",
                                   "GDBNRI=200,SZAI_TA_KOSU=1,SSIR_B_KOSU=5,SIDO_KOSU=5,SURI_KOSU=5"}
        Assert.Equal(strWant, Dialog.Rows(Dialog.Run({1, 7, 10, 11}, {4}, {1}, Period())))
        ' Every row read has its store and JAN listed in TANAKAN, so the JAN filter leaves the
        ' totals unchanged.
        Assert.Equal(strWant, Dialog.Rows(Dialog.Run({1, 7, 10, 11}, {4}, {1}, Period(Sub(f) f.gblnTanaJanFlag = True))))
    End Sub

    <Fact>
    Public Sub SalesOnListedProductsGroupOnTheSameKeysAsAllSales()
        Dialog.Clear()
        Snapshots()
        Dialog.Exec("INSERT INTO URTZM (KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,JAN,UTIME,KYAKU,KYKSO,REGNO,CCD,CYOUAI,KOSU) VALUES " &
                    "(1,1,20260111,1,0,0,1,10,5,2,3,7,0,2),(1,1,20260112,1,0,0,1,10,5,2,3,7,0,3),(1,1,20260112,1,0,0,1,10,6,2,3,7,0,4)",
                    "INSERT INTO KMF (KAISYA,CCD,CHIKU) VALUES (1,7,40)",
                    "INSERT INTO TANAKAN (KAISYA,TENPO,TNMTNO,TYOU,TTENPO,TJAN) VALUES (1,1,1,1,1,1)")
        ' Customer 5's lines merge, 2+3 = 5, while customer 6 stays apart; GCHIKU comes from the
        ' KMF row of CCD 7.
        Dim strWant() As String = {"GTENPO=1,GTIME=10,GKAYKU=5,GKYKSO=2,GREGNO=3,GCHIKU=40,GCYOUAI=0,SURI_KOSU=5",
                                   "GTENPO=1,GTIME=10,GKAYKU=6,GKYKSO=2,GREGNO=3,GCHIKU=40,GCYOUAI=0,SURI_KOSU=4"}
        Dim intGroups() As Integer = {3, 2, 12, 13, 20, 22, 31}
        Assert.Equal(strWant, Dialog.Rows(Dialog.Run({11}, intGroups, {1}, Period())))
        Assert.Equal(strWant, Dialog.Rows(Dialog.Run({11}, intGroups, {1}, Period(Sub(f) f.gblnTanaJanFlag = True))))
    End Sub

    <Fact>
    Public Sub StockGroupsOnAProductMasterKeyAndOnAKeyItHasNoColumnFor()
        Dialog.Clear()
        Snapshots()
        Dialog.Exec("INSERT INTO SYOHN (KAISYA,TENPO,CD,SSDATE) VALUES (1,1,1,20250101)")
        ' SYOHN matches only store 1's JAN 1 snapshot, giving 20250101; the JAN 2 row and store 2
        ' get 0, and key 31 is 0 in every row.
        Assert.Equal({"GTENPO=1,GCYOUAI=0,GSSDATE=0,SZAI_TA_KOSU=1", "GTENPO=1,GCYOUAI=0,GSSDATE=20250101,SZAI_TA_KOSU=7",
                      "GTENPO=2,GCYOUAI=0,GSSDATE=0,SZAI_TA_KOSU=3"},
                     Dialog.Rows(Dialog.Run({1}, {3, 31, 35}, {1}, Period())))
    End Sub

End Class
