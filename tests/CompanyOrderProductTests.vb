''' <summary>
''' Kinds 51 to 54 and 56 (every company in range), 65 and 66 (orders) and 67 to 70 (products per
''' store, item numbers, products).
''' </summary>
Public Class CompanyOrderProductTests

    ''' <summary>Stocktake scope for the settings' company 1, store 1, terminal 1.</summary>
    Private Const TANAKAN As String = "INSERT INTO TANAKAN (KAISYA, TENPO, TNMTNO, TYOU, TTENPO, TBUMON, TJAN) VALUES (1, 1, 1, 1, 1, 10, 11)"

    <Fact>
    Public Sub AllSalesTotalsPerStoreOverSlipTypesOneAndTwoOfTheCompany()
        Dialog.Clear()
        ' Excluded: KUBN 3, MKUBN 2, deleted, company 2.
        Dialog.Exec("INSERT INTO URTZM (KAISYA, TENPO, JAN, KUBN, MKUBN, DELDATE, DDATE, KOSU, DKEI, URKEI) VALUES " &
                    "(1, 1, 11, 1, 0, 0, 20260101, 2, 200, 150), (1, 1, 12, 11, 1, 0, 20260103, 3, 300, 200), " &
                    "(1, 1, 11, 2, 0, 0, 20260102, -1, -100, -80), (1, 2, 21, 12, 0, 0, 20260105, 4, 400, 300), " &
                    "(1, 1, 11, 3, 0, 0, 20260101, 90, 9, 9), (1, 1, 11, 1, 2, 0, 20260101, 90, 9, 9), " &
                    "(1, 1, 11, 1, 0, 20260109, 20260101, 90, 9, 9), (2, 1, 11, 1, 0, 0, 20260101, 90, 9, 9)")
        Assert.Equal({"GTENPO=1,URIALL_KOSU=4,URIALL_DKEI=400,URIALL_KSUU=1,URIALL_SORI=-130,URIALL_DKEIN=20260101,URIALL_UKEIN=20260103,URIALL_COUNT=3",
                      "GTENPO=2,URIALL_KOSU=4,URIALL_DKEI=400,URIALL_KSUU=0,URIALL_SORI=-100,URIALL_DKEIN=20260105,URIALL_UKEIN=20260105,URIALL_COUNT=1"},
                     Dialog.Rows(Dialog.Run({51}, {3}, {1, 2, 6, 7, 9, 10, 18})))
    End Sub

    <Fact>
    Public Sub AllSalesWithoutTaxSplitsRegularFromBargainRows()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO URTZM (KAISYA, TENPO, KUBN, MKUBN, DELDATE, TOKUBAI, KOSU, DKEI) VALUES " &
                    "(1, 1, 1, 0, 0, 0, 5, 500), (1, 1, 2, 0, 0, 1, 3, 300), (1, 2, 11, 0, 0, 2, 1, 100), (1, 2, 3, 0, 0, 0, 9, 9)")
        Assert.Equal({"GTENPO=1,URIALL_S_KOSU=5,URIALL_S_DKEI=500,URIALL_S_KOSU_S=3,URIALL_S_DKEI_S=300",
                      "GTENPO=2,URIALL_S_KOSU=0,URIALL_S_DKEI=0,URIALL_S_KOSU_S=1,URIALL_S_DKEI_S=100"},
                     Dialog.Rows(Dialog.Run({52}, {3}, {1, 2, 13, 14})))
    End Sub

    <Fact>
    Public Sub AllPurchasesTotalsPerStoreOverSlipTypesOneToFour()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO SITZM (KAISYA, TENPO, KUBN, MKUBN, DELDATE, HSDATE, KOSU, DKEI, DKEIS) VALUES " &
                    "(1, 1, 1, 0, 0, 20260102, 2, 200, 20), (1, 1, 4, 1, 0, 20260104, 3, 300, 30), (1, 2, 12, 0, 0, 20260103, 1, 100, 10), " &
                    "(1, 1, 5, 0, 0, 20260101, 9, 9, 9), (1, 1, 1, 2, 0, 20260101, 9, 9, 9), (1, 1, 1, 0, 1, 20260101, 9, 9, 9), (3, 1, 1, 0, 0, 20260101, 9, 9, 9)")
        Assert.Equal({"GTENPO=1,SIRALL_KOSU=5,SIRALL_DKEI=500,SIRALL_DKEIN=20260102,SIRALL_UKEIN=20260104,SIRALL_DKEI_S=50,SIRALL_COUNT=2",
                      "GTENPO=2,SIRALL_KOSU=1,SIRALL_DKEI=100,SIRALL_DKEIN=20260103,SIRALL_UKEIN=20260103,SIRALL_DKEI_S=10,SIRALL_COUNT=1"},
                     Dialog.Rows(Dialog.Run({53}, {3}, {1, 2, 9, 10, 14, 18})))
    End Sub

    <Fact>
    Public Sub AllMovementsTotalsPerStoreOverSlipTypesOneToFour()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO IDOTZ (KAISYA, TENPO, KUBN, MKUBN, DELDATE, KOSU, DKEI, UKEI, UKEIS) VALUES " &
                    "(1, 1, 3, 0, 0, 2, 200, 250, 20), (1, 1, 11, 0, 0, 3, 300, 350, 30), (1, 2, 4, 1, 0, 1, 100, 150, 10), " &
                    "(1, 1, 51, 0, 0, 9, 9, 9, 9), (1, 1, 1, 2, 0, 9, 9, 9, 9), (1, 1, 1, 0, 5, 9, 9, 9, 9), (2, 1, 1, 0, 0, 9, 9, 9, 9)")
        Assert.Equal({"GTENPO=1,IDOALL_KOSU=5,IDOALL_DKEI=500,IDOALL_UKEI=600,IDOALL_DKEI_S=50,IDOALL_UKEI_S=50,IDOALL_COUNT=2",
                      "GTENPO=2,IDOALL_KOSU=1,IDOALL_DKEI=100,IDOALL_UKEI=150,IDOALL_DKEI_S=10,IDOALL_UKEI_S=10,IDOALL_COUNT=1"},
                     Dialog.Rows(Dialog.Run({54}, {3}, {1, 2, 3, 14, 15, 18})))
    End Sub

    <Fact>
    Public Sub AllCompanyKindsTakeTheCompanyRangeWhenAsked()
        Dialog.Clear()
        For Each t As String In {"URTZM", "SITZM", "IDOTZ"}
            Dialog.Exec("INSERT INTO " & t & " (KAISYA, TENPO, KUBN, MKUBN, DELDATE, KOSU) VALUES (1, 1, 1, 0, 0, 1), (2, 1, 1, 0, 0, 2), (3, 1, 1, 0, 0, 4)")
        Next
        Dialog.Exec("UPDATE URTZM SET TOKUBAI = 0",
                    "INSERT INTO EIGYO (KAISYA, TENPO, KYAKU1) VALUES (1, 1, 1), (2, 1, 2), (3, 1, 4)",
                    "INSERT INTO HACYU (KAISYA, TENPO, DELDATE, KOSU) VALUES (1, 1, 0, 1), (2, 1, 0, 2), (3, 1, 0, 4)",
                    "INSERT INTO SYOHN (KAISYA, TENPO, CD, DELDATE, BUMON) VALUES (1, 1, 5, 0, 1), (2, 1, 5, 0, 2), (3, 1, 5, 0, 4)")
        Dim setup As Action(Of mFrm集計明細会社DD) = Sub(f)
                                                        f.gblnKaisya_FT = True
                                                        f.gintKaisya_S = 2
                                                        f.gintKaisya_E = 3
                                                    End Sub
        Assert.Equal({"GKAISYA=2,GTENPO=1,URIALL_KOSU=2,URIALL_S_KOSU=2,SIRALL_KOSU=2,IDOALL_KOSU=2,EIGYO_KOSU=2,HACYU_SS_KOSU=2,HACYU_S_KOSU=2",
                      "GKAISYA=3,GTENPO=1,URIALL_KOSU=4,URIALL_S_KOSU=4,SIRALL_KOSU=4,IDOALL_KOSU=4,EIGYO_KOSU=4,HACYU_SS_KOSU=4,HACYU_S_KOSU=4"},
                     Dialog.Rows(Dialog.Run({51, 52, 53, 54, 56, 65, 66}, {46, 3}, {1}, setup)))
        ' Per store and product (the highest department): kind 68 takes the range, kind 67 keeps to
        ' the settings' company.
        Assert.Equal({"GTENPO=1,GSYOHN=5,TENPOJAN_KOSU=4"}, Dialog.Rows(Dialog.Run({68}, {3, 10}, {1}, setup)))
        Assert.Equal({"GTENPO=1,GSYOHN=5,MAIN_KOSU=1"}, Dialog.Rows(Dialog.Run({67}, {3, 10}, {1}, setup)))
        ' Products: the highest department over the companies in range.
        Assert.Equal({"GSYOHN=5,SYOHN_KOSU=4"}, Dialog.Rows(Dialog.Run({70}, {10}, {1}, setup)))
    End Sub

    <Fact>
    Public Sub AllCompanyKindsKeepToTheStocktakeScopeOfTheTanaFlags()
        Dialog.Clear()
        Dialog.Exec(TANAKAN)
        ' Only (store 1, department 10, product 11) is in scope for both flags; the other rows
        ' differ in store, department or product.
        For Each t As String In {"URTZM", "SITZM", "IDOTZ"}
            Dialog.Exec("INSERT INTO " & t & " (KAISYA, TENPO, BUMON, JAN, KUBN, MKUBN, DELDATE, KOSU) VALUES " &
                        "(1, 1, 10, 11, 1, 0, 0, 1), (1, 2, 10, 11, 1, 0, 0, 2), (1, 1, 20, 11, 1, 0, 0, 4), (1, 1, 10, 12, 1, 0, 0, 8)")
        Next
        Dialog.Exec("UPDATE URTZM SET TOKUBAI = 0")
        Dim run = Function(setup As Action(Of mFrm集計明細会社DD)) Dialog.Rows(Dialog.Run({51, 52, 53, 54}, {3}, {1}, setup))
        Assert.Equal({"GTENPO=1,URIALL_KOSU=9,URIALL_S_KOSU=9,SIRALL_KOSU=9,IDOALL_KOSU=9"}, run(Sub(f) f.gblnTanaFlag = True))
        Assert.Equal({"GTENPO=1,URIALL_KOSU=5,URIALL_S_KOSU=5,SIRALL_KOSU=5,IDOALL_KOSU=5"}, run(Sub(f) f.gblnTanaJanFlag = True))
        ' The department flag wins over the product flag.
        Assert.Equal({"GTENPO=1,URIALL_KOSU=9,URIALL_S_KOSU=9,SIRALL_KOSU=9,IDOALL_KOSU=9"},
                     run(Sub(f)
                             f.gblnTanaFlag = True
                             f.gblnTanaJanFlag = True
                         End Sub))
    End Sub

    <Fact>
    Public Sub BusinessFiguresTotalPerStoreAndStoreGroup()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO EIGYO (KAISYA, TENPO, YMD, KYAKU1, KYAKU2) VALUES " &
                    "(1, 1, 20260101, 10, 1), (1, 1, 20260102, 20, 2), (1, 2, 20260101, 40, 4), (1, 3, 20260101, 80, 8), " &
                    "(1, 1, 20260201, 900, 9), (2, 1, 20260101, 900, 9)",
                    "INSERT INTO TENPO (KAISYA, CD, GRUP, GYOUTAICD) VALUES (1, 1, 7, 70), (1, 2, 7, 80)")
        Dim inJanuary As Action(Of mFrm集計明細会社DD) = Sub(f) Dialog.Where(f, 1, 20260101, 20260131)
        Assert.Equal({"GTENPO=1,EIGYO_KOSU=30,EIGYO_DKEI=3", "GTENPO=2,EIGYO_KOSU=40,EIGYO_DKEI=4", "GTENPO=3,EIGYO_KOSU=80,EIGYO_DKEI=8"},
                     Dialog.Rows(Dialog.Run({56}, {3}, {1, 2}, inJanuary)))
        ' Store group and type from the store master; store 3 has none and falls under 0.
        Assert.Equal({"GTENGRP=0,GTENGYO=0,EIGYO_KOSU=80", "GTENGRP=7,GTENGYO=70,EIGYO_KOSU=30", "GTENGRP=7,GTENGYO=80,EIGYO_KOSU=40"},
                     Dialog.Rows(Dialog.Run({56}, {36, 37}, {1}, inJanuary)))
        Assert.Equal({"GDATE=20260101,EIGYO_KOSU=40"},
                     Dialog.Rows(Dialog.Run({56}, {1}, {1}, Sub(f)
                                                                 inJanuary(f)
                                                                 Dialog.Where(f, 36, 7, 7)
                                                                 Dialog.Where(f, 37, 80, 80)
                                                             End Sub)))
    End Sub

    <Fact>
    Public Sub OrdersTotalPerStoreNetOfReceivedForKind65AndGrossForKind66()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO HACYU (KAISYA, TENPO, DELDATE, KOSU, SIKOSU, DKIN, UKIN) VALUES " &
                    "(1, 1, 0, 5, 2, 100, 150), (1, 1, 0, 3, NULL, 10, 20), (1, 2, 0, 4, 4, 50, 60), (1, 1, 7, 9, 0, 9, 9), (2, 1, 0, 9, 0, 9, 9)")
        Assert.Equal({"GTENPO=1,HACYU_SS_KOSU=6,HACYU_SS_DKEI=330,HACYU_SS_UKEI=510,HACYU_S_KOSU=8,HACYU_S_DKEI=530,HACYU_S_UKEI=810",
                      "GTENPO=2,HACYU_SS_KOSU=0,HACYU_SS_DKEI=0,HACYU_SS_UKEI=0,HACYU_S_KOSU=4,HACYU_S_DKEI=200,HACYU_S_UKEI=240"},
                     Dialog.Rows(Dialog.Run({65, 66}, {3}, {1, 2, 3})))
    End Sub

    <Fact>
    Public Sub OrdersGroupByDeliveryOrArrivalDateAndDropClosedOnesWhenAsked()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO HACYU (KAISYA, TENPO, DELDATE, NDATE, NDATE1, SIENDDATE, KOSU) VALUES " &
                    "(1, 1, 0, 20260101, 20260105, 0, 1), (1, 1, 0, 20260101, 20260106, 20260106, 2), (1, 1, 0, 20260102, 20260105, 0, 4)")
        Assert.Equal({"GDATE=20260101,HACYU_SS_KOSU=3,HACYU_S_KOSU=3", "GDATE=20260102,HACYU_SS_KOSU=4,HACYU_S_KOSU=4"},
                     Dialog.Rows(Dialog.Run({65, 66}, {1}, {1})))
        Assert.Equal({"GDATE=20260105,HACYU_SS_KOSU=5,HACYU_S_KOSU=5"},
                     Dialog.Rows(Dialog.Run({65, 66}, {1}, {1}, Sub(f)
                                                                     f.gintH_Type = 1
                                                                     f.gblnSIEndDate = True
                                                                     Dialog.Where(f, 1, 20260105, 20260105)
                                                                 End Sub)))
    End Sub

    <Fact>
    Public Sub OrdersGroupByKeysFromTheDepartmentProductAndStoreMasters()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO HACYU (KAISYA, TENPO, BUMON, JAN, DELDATE, KOSU) VALUES (1, 1, 10, 11, 0, 1), (1, 1, 20, 12, 0, 2), (1, 2, 10, 13, 0, 4)",
                    "INSERT INTO BUMON (KAISYA, CD, GRUP) VALUES (1, 10, 100), (1, 20, 200)",
                    "INSERT INTO BUNRI (KAISYA, CD, GRUP) VALUES (1, 100, 7), (1, 200, 7)",
                    "INSERT INTO SYOHN (KAISYA, TENPO, CD, CLASS, SSDATE) VALUES (1, 1, 11, 3, 20260101), (1, 1, 12, 3, 20260101)",
                    "INSERT INTO TENPO (KAISYA, CD, GRUP) VALUES (1, 1, 5)")
        Assert.Equal({"GDBNRI=7,GCLASS=0,GSSDATE=0,GTENGRP=0,HACYU_S_KOSU=4", "GDBNRI=7,GCLASS=3,GSSDATE=20260101,GTENGRP=5,HACYU_S_KOSU=3"},
                     Dialog.Rows(Dialog.Run({66}, {4, 9, 35, 36}, {1})))
    End Sub

    <Fact>
    Public Sub OrdersIgnoreTheStocktakeScopeOfAnEarlierKind()
        Dialog.Clear()
        Dialog.Exec(TANAKAN,
                    "INSERT INTO URTZM (KAISYA, TENPO, BUMON, KUBN, MKUBN, DELDATE, KOSU) VALUES (1, 1, 10, 1, 0, 0, 1)",
                    "INSERT INTO HACYU (KAISYA, TENPO, BUMON, DELDATE, KOSU) VALUES (1, 1, 10, 0, 1), (1, 2, 20, 0, 2)")
        Assert.Equal({"GTENPO=1,URIALL_KOSU=1,HACYU_SS_KOSU=1,HACYU_S_KOSU=1", "GTENPO=2,URIALL_KOSU=0,HACYU_SS_KOSU=2,HACYU_S_KOSU=2"},
                     Dialog.Rows(Dialog.Run({51, 65, 66}, {3}, {1}, Sub(f) f.gblnTanaFlag = True)))
    End Sub

    <Fact>
    Public Sub ProductsPerStoreGiveTheMasterValuesOfEachStoreAndCode()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, DELDATE, SETDATE, BUMON, UKIN, HINBAN, NM) VALUES " &
                    "(1, 1, 11, 0, 20260101, 10, 100, 'H1', 'Tea'), (1, 2, 11, 0, 20260101, 20, 120, 'H1', 'Tea'), " &
                    "(1, 1, 12, 0, 20260101, 10, 200, 'H2', 'Rice'), (1, 1, 13, 20260102, 20260101, 30, 300, 'H3', 'Gone'), " &
                    "(2, 1, 11, 0, 20260101, 90, 900, 'H9', 'Other')")
        Dim strAll() As String = {"GTENPO=1,GSYOHN=11,#_DKEI=100,#_NAME=Tea", "GTENPO=1,GSYOHN=12,#_DKEI=200,#_NAME=Rice",
                                  "GTENPO=2,GSYOHN=11,#_DKEI=120,#_NAME=Tea"}
        Assert.Equal(strAll.Select(Function(s) s.Replace("#", "MAIN")), Dialog.Rows(Dialog.Run({67}, {3, 10}, {2, 20})))
        Assert.Equal(strAll.Select(Function(s) s.Replace("#", "TENPOJAN")), Dialog.Rows(Dialog.Run({68}, {3, 10}, {2, 20})))
    End Sub

    <Fact>
    Public Sub ProductsPerStoreTakeDeletedSetDateAndStocktakeConditions()
        Dialog.Clear()
        Dialog.Exec(TANAKAN,
                    "INSERT INTO SYOHN (KAISYA, TENPO, CD, DELDATE, SETDATE, BUMON) VALUES " &
                    "(1, 1, 11, 0, 20260101, 1), (1, 1, 12, 0, 20260301, 2), (1, 2, 11, 0, 20260101, 4), (1, 1, 13, 20260102, 20260101, 8)")
        For Each k As Integer In {67, 68}
            Dim run = Function(setup As Action(Of mFrm集計明細会社DD)) Dialog.Rows(Dialog.Run({k}, {3, 10}, {1}, setup)).Select(Function(s) s.Substring(0, s.IndexOf("_")))
            Dim p As String = If(k = 67, "MAIN", "TENPOJAN")
            Assert.Equal({"GTENPO=1,GSYOHN=13," & p}, run(Sub(f) f.gblnDelete_Get = True))
            Assert.Equal({"GTENPO=1,GSYOHN=11," & p, "GTENPO=2,GSYOHN=11," & p}, run(Sub(f) f.gintSetDate = 20260201))
            Assert.Equal({"GTENPO=1,GSYOHN=11," & p}, run(Sub(f) f.gblnTanaJanFlag = True))
        Next
    End Sub

    <Fact>
    Public Sub ItemNumbersListTheMasterOfTheCompanyWithinTheItemNumberRange()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO HINBAN (KAISYA, MAKER, HINBAN, ITEM, NM) VALUES " &
                    "(1, 5, 'A1', 3, 'Coat'), (1, 5, 'B1', 4, 'Hat'), (1, 6, 'C1', NULL, 'Cap'), (2, 5, 'A9', 9, 'Other')")
        Assert.Equal({"GMAKER=5,GHINBAN=A1,HINBAN_KOSU=3,HINBAN_DKEI=5,HINBAN_NAME=Coat", "GMAKER=5,GHINBAN=B1,HINBAN_KOSU=4,HINBAN_DKEI=5,HINBAN_NAME=Hat",
                      "GMAKER=6,GHINBAN=C1,HINBAN_KOSU=0,HINBAN_DKEI=6,HINBAN_NAME=Cap"},
                     Dialog.Rows(Dialog.Run({69}, {8, 26}, {1, 2, 20})))
        Dim run = Function(setup As Action(Of mFrm集計明細会社DD)) Dialog.Rows(Dialog.Run({69}, {8, 26}, {1}, setup))
        Assert.Equal({"GMAKER=5,GHINBAN=B1,HINBAN_KOSU=4", "GMAKER=6,GHINBAN=C1,HINBAN_KOSU=0"},
                     run(Sub(f)
                             Dialog.Where(f, 26, 0, 0)
                             f.gstrHINBANFrom = "B"
                         End Sub))
        Assert.Equal({"GMAKER=5,GHINBAN=A1,HINBAN_KOSU=3"},
                     run(Sub(f)
                             Dialog.Where(f, 26, 0, 0)
                             f.gstrHINBANFrom = "A1"
                             f.gstrHINBANTo = "A1"
                         End Sub))
        Assert.Equal({"GMAKER=5,GHINBAN=A1,HINBAN_KOSU=3"}, run(Sub(f) Dialog.Where(f, 6, 1, 3)))
    End Sub

    <Fact>
    Public Sub ItemNumbersIgnoreTheStocktakeScopeOfAnEarlierKind()
        Dialog.Clear()
        Dialog.Exec(TANAKAN, "INSERT INTO HINBAN (KAISYA, MAKER, HINBAN, ITEM) VALUES (1, 5, 'A1', 3)")
        Assert.Equal({"GMAKER=5,GHINBAN=A1,URIALL_KOSU=0,HINBAN_KOSU=3"}, Dialog.Rows(Dialog.Run({51, 69}, {8, 26}, {1}, Sub(f) f.gblnTanaJanFlag = True)))
    End Sub

    <Fact>
    Public Sub ProductsGiveTheHighestMasterValuesOverTheStoresOfEachCode()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO SYOHN (KAISYA, TENPO, CD, DELDATE, BUMON, UKIN, HINBAN, NM) VALUES " &
                    "(1, 1, 11, 0, 10, 100, 'H1', 'Tea'), (1, 2, 11, 0, 20, 90, 'H1', 'Tea'), (1, 1, 12, 0, 10, 200, 'H2', 'Rice'), " &
                    "(1, 1, 13, 5, 30, 300, 'H3', 'Gone'), (2, 1, 11, 0, 90, 900, 'H9', 'Other')")
        Assert.Equal({"GSYOHN=11,SYOHN_KOSU=20,SYOHN_DKEI=100,SYOHN_HINBAN=H1,SYOHN_NAME=Tea", "GSYOHN=12,SYOHN_KOSU=10,SYOHN_DKEI=200,SYOHN_HINBAN=H2,SYOHN_NAME=Rice"},
                     Dialog.Rows(Dialog.Run({70}, {10}, {1, 2, 19, 20})))
    End Sub

    <Fact>
    Public Sub ProductsTakeTheStocktakeScopeTheDepartmentMasterTheItemNumberRangeAndList()
        Dialog.Clear()
        Dialog.Exec(TANAKAN, "INSERT INTO SYOHN (KAISYA, TENPO, CD, DELDATE, BUMON, HINBAN) VALUES " &
                    "(1, 1, 11, 0, 1, 'A1'), (1, 2, 12, 0, 2, 'B1'), (1, 1, 13, 0, 4, 'C1')",
                    "INSERT INTO BUMON (KAISYA, CD, GRUP, ZKUBN) VALUES (1, 1, 50, 0), (1, 2, 60, 2)")
        Dim run = Function(setup As Action(Of mFrm集計明細会社DD)) Dialog.Rows(Dialog.Run({70}, {10}, {1}, setup))
        Assert.Equal({"GSYOHN=11,SYOHN_KOSU=1"}, run(Sub(f) f.gblnTanaJanFlag = True))
        Assert.Equal({"GSYOHN=11,SYOHN_KOSU=1"}, run(Sub(f) Dialog.Where(f, 5, 50, 50)))
        ' Departments of category 2 are left out; a product without a department master stays.
        Assert.Equal({"GSYOHN=11,SYOHN_KOSU=1", "GSYOHN=13,SYOHN_KOSU=4"}, run(Sub(f) f.gblnBumonZkubnNot2 = True))
        Assert.Equal({"GSYOHN=12,SYOHN_KOSU=2", "GSYOHN=13,SYOHN_KOSU=4"},
                     run(Sub(f)
                             Dialog.Where(f, 26, 0, 0)
                             f.gstrHINBANFrom = "B1"
                         End Sub))
        Assert.Equal({"GSYOHN=11,SYOHN_KOSU=1", "GSYOHN=13,SYOHN_KOSU=4"},
                     run(Sub(f)
                             Dialog.Where(f, 26, 0, 0)
                             f.mblnHINBANFree = True
                             f.mudtHINBAN_SET = {"A1", "C1"}
                             f.mintHINBAN_Free_MAX = 2
                         End Sub))
    End Sub

End Class
