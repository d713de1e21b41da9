' Transaction kinds: purchases 13-16 (SITZM), movements 17-22 (IDOTZ), sales 23-25 (URTZM), sales
' by time zone 26, customer counts 39, reserved sales 55 (TRTZM), expenses 57 (IDOTZ KUBN 51).
Public Class TransactionTests

    Private Const D As String = "20260105"

    ''' <summary>Inserts rows, each "v,v,…" in the order of strCols.</summary>
    Private Sub Put(ByVal strTable As String, ByVal strCols As String, ByVal ParamArray strRows() As String)
        Dialog.Exec("INSERT INTO " & strTable & " (" & strCols & ") VALUES (" & String.Join("),(", strRows) & ")")
    End Sub

    ''' <summary>The rows of a table with only the named columns, as "column=value,…" lines.</summary>
    Private Function Pick(ByVal dtb As DataTable, ByVal ParamArray strCols() As String) As String()
        Return dtb.Rows.Cast(Of DataRow).Select(
            Function(r) String.Join(",", strCols.Select(Function(c) c & "=" & Convert.ToString(r(c))))).ToArray()
    End Function

    ''' <summary>
    ''' One sales line on receipt DENP, with the same line as a purchase (KUBN 1), a movement
    ''' (KUBN 1), a reserved sale (KUBN 1) and an expense (IDOTZ KUBN 51, UKEI = quantity).
    ''' </summary>
    Private Sub Line(ByVal intKaisya As Integer, ByVal intTenpo As Integer, ByVal intBumon As Integer,
                     ByVal lngJan As Long, ByVal intDenp As Integer, ByVal intKosu As Integer)
        Dim s As String = String.Format("{0},{1},{2},{3},{4},0,0,{5}", intKaisya, intTenpo, intBumon, lngJan, D, intKosu)
        Const C As String = "KAISYA,TENPO,BUMON,JAN,DDATE,MKUBN,DELDATE,KOSU,KUBN"
        Put("SITZM", C, s & ",1")
        Put("IDOTZ", C & ",UKEI", s & ",1,0", s & ",51," & intKosu)
        Put("TRTZM", C, s & ",1")
        Put("URTZM", C & ",UTIME,REGNO,DENP", s & ",1,0,1," & intDenp)
    End Sub

    Private Shared ReadOnly Lines As String() = {"SIR_KOSU", "IDO_O_KOSU", "URI_KOSU", "URI_T_KOSU", "KYAKU_KSUU", "TORI_KOSU"}

    <Fact>
    Public Sub PurchasesSumEachKubnSelectionPerStore()
        Dialog.Clear()
        ' MKUBN 2, a deleted row and company 2 are left out.
        Put("SITZM", "KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,KOSU,UKEI",
            "1,1," & D & ",4,0,0,1,10", "1,1," & D & ",1,1,0,2,20", "1,1," & D & ",11,0,0,4,40",
            "1,1," & D & ",2,0,0,-8,-80", "1,1," & D & ",12,0,0,-16,-160", "1,1," & D & ",3,0,0,32,320",
            "1,2," & D & ",1,0,0,64,640", "1,1," & D & ",1,2,0,128,1", "1,1," & D & ",1,0,20260110,256,1",
            "2,1," & D & ",1,0,0,512,1")
        Assert.Equal({"GTENPO=1,SIR_B_KOSU=1,SIR_B_UKEI=10,SIR_KOSU=6,SIR_UKEI=60,SIR_H_KOSU=-24,SIR_H_UKEI=-240,SIR_N_KOSU=32,SIR_N_UKEI=320",
                      "GTENPO=2,SIR_B_KOSU=0,SIR_B_UKEI=0,SIR_KOSU=64,SIR_UKEI=640,SIR_H_KOSU=0,SIR_H_UKEI=0,SIR_N_KOSU=0,SIR_N_UKEI=0"},
                     Dialog.Rows(Dialog.Run({13, 14, 15, 16}, {3}, {1, 3})))
    End Sub

    <Fact>
    Public Sub MovementsSumOneKubnPerKind()
        Dialog.Clear()
        ' KUBN 51 (expenses), MKUBN 2 and a deleted row are left out.
        Put("IDOTZ", "KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,KOSU,DKEI",
            "1,1," & D & ",1,0,0,1,10", "1,1," & D & ",1,1,0,2,20", "1,1," & D & ",2,0,0,4,40",
            "1,1," & D & ",11,0,0,8,80", "1,1," & D & ",12,0,0,16,160", "1,1," & D & ",3,0,0,32,320",
            "1,1," & D & ",4,0,0,64,640", "1,1," & D & ",51,0,0,128,1", "1,1," & D & ",1,2,0,256,1",
            "1,1," & D & ",1,0,1,512,1")
        Assert.Equal({"GTENPO=1,IDO_O_KOSU=3,IDO_O_DKEI=30,IDO_I_KOSU=4,IDO_I_DKEI=40,FUR_O_KOSU=8,FUR_O_DKEI=80," &
                      "FUR_I_KOSU=16,FUR_I_DKEI=160,BFUR_O_KOSU=32,BFUR_O_DKEI=320,BFUR_I_KOSU=64,BFUR_I_DKEI=640"},
                     Dialog.Rows(Dialog.Run({17, 18, 19, 20, 21, 22}, {3}, {1, 2})))
    End Sub

    <Fact>
    Public Sub SalesReturnsAndDiscountsSumTheirKubns()
        Dialog.Clear()
        ' KUBN 3 and MKUBN 2 are no sales; discounts (25) sum NEBK over KUBN 1, 11, 2 and 12.
        Put("URTZM", "KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,KOSU,URKEI,NEBK",
            "1,1," & D & ",1,0,0,1,100,1", "1,1," & D & ",11,1,0,2,200,2", "1,1," & D & ",2,0,0,-4,-400,4",
            "1,1," & D & ",12,0,0,-8,-800,8", "1,1," & D & ",3,0,0,16,1600,16", "1,1," & D & ",1,2,0,32,3200,32")
        Assert.Equal({"GTENPO=1,URI_KOSU=3,URI_URKEI=300,URI_UNEBIK=0,URI_H_KOSU=-12,URI_H_URKEI=-1200,URI_H_UNEBIK=0," &
                      "URI_N_KOSU=0,URI_N_URKEI=15,URI_N_UNEBIK=15"},
                     Dialog.Rows(Dialog.Run({23, 24, 25}, {3}, {1, 4, 11})))
    End Sub

    <Fact>
    Public Sub TimeZoneSalesFallIntoTheCompanysZones()
        Dialog.Clear()
        ' Zones of company 1: 1 before noon, 2 after; company 2's zone 3 is not read.
        Put("SNAME", "KAISYA,MAIN,SUB,VALUE1,VALUE2", "1,5,1,0,115959", "1,5,2,120000,235959", "2,5,3,0,235959")
        ' Item 6 counts the distinct JANs of KUBN 1; KUBN 3 is no sale.
        Put("URTZM", "KAISYA,TENPO,DDATE,UTIME,JAN,KUBN,MKUBN,DELDATE,KOSU",
            "1,1," & D & ",90000,100,1,0,0,1", "1,1," & D & ",100000,100,1,0,0,2", "1,2," & D & ",110000,200,11,0,0,4",
            "1,1," & D & ",130000,100,1,0,0,8", "1,1," & D & ",140000,300,2,0,0,-16", "1,1," & D & ",150000,400,3,0,0,32")
        Assert.Equal({"GTZONE=1,URI_T_KOSU=7,URI_T_KSUU=1", "GTZONE=2,URI_T_KOSU=-8,URI_T_KSUU=1"},
                     Dialog.Rows(Dialog.Run({26}, {18}, {1, 6})))
    End Sub

    <Fact>
    Public Sub CustomerCountsCountReceiptsThatDifferOnlyInTheLastDigits()
        Dialog.Clear()
        ' Store 1: receipts 1 (two lines), 2 and 3 of KUBN 1, plus 4 (KUBN 12), less 5 (KUBN 11)
        ' and 6 (KUBN 2). The packed keys differ only in their last digit of 27.
        Put("URTZM", "KAISYA,TENPO,DDATE,REGNO,DENP,KUBN,MKUBN,DELDATE,KOSU",
            "1,1," & D & ",1,1,1,0,0,1", "1,1," & D & ",1,1,1,0,0,1", "1,1," & D & ",1,2,1,1,0,1",
            "1,1," & D & ",1,3,1,0,0,1", "1,1," & D & ",1,4,12,0,0,1", "1,1," & D & ",1,5,11,0,0,1",
            "1,1," & D & ",1,6,2,0,0,1", "1,1," & D & ",1,7,1,2,0,1", "1,1," & D & ",1,8,1,0,1,1",
            "1,2," & D & ",9999,99999999,1,0,0,1")
        Assert.Equal({"GTENPO=1,KYAKU_KSUU=2", "GTENPO=2,KYAKU_KSUU=1"}, Dialog.Rows(Dialog.Run({39}, {3}, {6})))
    End Sub

    <Fact>
    Public Sub ReservedSalesSumKubn1()
        Dialog.Clear()
        Put("TRTZM", "KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,KOSU,URKEI",
            "1,1," & D & ",1,0,0,1,100", "1,1," & D & ",1,1,0,2,200", "1,2," & D & ",1,0,0,4,400",
            "1,1," & D & ",2,0,0,8,800", "1,1," & D & ",1,2,0,16,1600", "1,1," & D & ",1,0,1,32,3200")
        Assert.Equal({"GTENPO=1,TORI_KOSU=3,TORI_URKEI=300", "GTENPO=2,TORI_KOSU=4,TORI_URKEI=400"},
                     Dialog.Rows(Dialog.Run({55}, {3}, {1, 4})))
    End Sub

    <Fact>
    Public Sub ExpensesSumKubn51()
        Dialog.Clear()
        Put("IDOTZ", "KAISYA,TENPO,DDATE,KUBN,MKUBN,DELDATE,UKEI",
            "1,1," & D & ",51,0,0,1", "1,1," & D & ",51,2,0,2", "1,2," & D & ",51,0,0,4",
            "1,1," & D & ",1,0,0,8", "1,1," & D & ",51,0,1,16", "2,1," & D & ",51,0,0,32")
        Assert.Equal({"GTENPO=1,KEIHI_UKEI=3", "GTENPO=2,KEIHI_UKEI=4"}, Dialog.Rows(Dialog.Run({57}, {3}, {3})))
    End Sub

    <Fact>
    Public Sub TanakanFlagsKeepTheStocktakeDepartmentsOrJans()
        Dialog.Clear()
        Put("TANAKAN", "KAISYA,TENPO,TNMTNO,TYOU,TTENPO,TBUMON,TJAN", "1,1,1,1,1,10,100", "1,1,1,0,1,20,200", "1,2,1,1,1,20,200")
        ' Department 10 takes lines 1 and 2 (receipts 1, 2); JAN 100 takes 1 and 4 (receipt 1).
        Line(1, 1, 10, 100, 1, 1) : Line(1, 1, 10, 200, 2, 2) : Line(1, 1, 20, 100, 1, 4)
        Line(1, 1, 20, 200, 3, 8) : Line(1, 2, 10, 100, 4, 16)
        Dim k() As Integer = {14, 17, 23, 26, 39, 55}
        Assert.Equal({"GTENPO=1,SIR_KOSU=3,IDO_O_KOSU=3,URI_KOSU=3,URI_T_KOSU=3,KYAKU_KSUU=2,TORI_KOSU=3"},
                     Pick(Dialog.Run(k, {3}, {1, 6}, Sub(f) f.gblnTanaFlag = True), {"GTENPO"}.Concat(Lines).ToArray()))
        Assert.Equal({"GTENPO=1,SIR_KOSU=5,IDO_O_KOSU=5,URI_KOSU=5,URI_T_KOSU=5,KYAKU_KSUU=1,TORI_KOSU=5"},
                     Pick(Dialog.Run(k, {3}, {1, 6}, Sub(f) f.gblnTanaJanFlag = True), {"GTENPO"}.Concat(Lines).ToArray()))
    End Sub

    <Fact>
    Public Sub CompanyRangeReadsEveryCompanyInIt()
        Dialog.Clear()
        Line(1, 1, 10, 100, 1, 1) : Line(2, 1, 10, 100, 1, 2) : Line(2, 1, 10, 100, 2, 4) : Line(3, 1, 10, 100, 1, 8)
        Assert.Equal({"GKAISYA=1,SIR_KOSU=1,IDO_O_KOSU=1,URI_KOSU=1,URI_T_KOSU=1,KYAKU_KSUU=1,TORI_KOSU=1,KEIHI_UKEI=1",
                      "GKAISYA=2,SIR_KOSU=6,IDO_O_KOSU=6,URI_KOSU=6,URI_T_KOSU=6,KYAKU_KSUU=2,TORI_KOSU=6,KEIHI_UKEI=6"},
                     Pick(Dialog.Run({14, 17, 23, 26, 39, 55, 57}, {46}, {1, 3, 6},
                                     Sub(f)
                                         f.gblnKaisya_FT = True : f.gintKaisya_S = 1 : f.gintKaisya_E = 2
                                     End Sub), {"GKAISYA"}.Concat(Lines).Concat({"KEIHI_UKEI"}).ToArray()))
    End Sub

    <Fact>
    Public Sub MasterGroupKeysJoinTheirMasters()
        Dialog.Clear()
        ' Department 10 is in group 5 of class group 7; department 99 and store 2 have no master.
        Put("BUMON", "KAISYA,CD,GRUP", "1,10,5")
        Put("BUNRI", "KAISYA,CD,GRUP", "1,5,7")
        Put("TENPO", "KAISYA,CD,GYOUTAICD", "1,1,8")
        Line(1, 1, 10, 100, 1, 1) : Line(1, 1, 10, 200, 2, 2) : Line(1, 2, 99, 100, 3, 4)
        Assert.Equal({"GDBNRI=0,SIR_KOSU=4,IDO_O_KOSU=4,URI_KOSU=4,URI_T_KOSU=4,KYAKU_KSUU=1,TORI_KOSU=4",
                      "GDBNRI=7,SIR_KOSU=3,IDO_O_KOSU=3,URI_KOSU=3,URI_T_KOSU=3,KYAKU_KSUU=2,TORI_KOSU=3"},
                     Pick(Dialog.Run({14, 17, 23, 26, 39, 55}, {4}, {1, 6}), {"GDBNRI"}.Concat(Lines).ToArray()))
        ' Key 35 reads the product (SYOHN by store and JAN) of line 1 only.
        Put("SYOHN", "KAISYA,TENPO,CD,SSDATE", "1,1,100,20260101")
        Assert.Equal({"GSSDATE=0,SIR_KOSU=6,IDO_O_KOSU=6,URI_KOSU=6,URI_T_KOSU=6,KYAKU_KSUU=2,TORI_KOSU=6",
                      "GSSDATE=20260101,SIR_KOSU=1,IDO_O_KOSU=1,URI_KOSU=1,URI_T_KOSU=1,KYAKU_KSUU=1,TORI_KOSU=1"},
                     Pick(Dialog.Run({14, 17, 23, 26, 39, 55}, {35}, {1, 6}), {"GSSDATE"}.Concat(Lines).ToArray()))
        ' A master key after the first one needs its separator in GROUP BY too.
        Assert.Equal({"GTENPO=1,GTENGYO=8,SIR_KOSU=3,IDO_O_KOSU=3,URI_KOSU=3,URI_T_KOSU=3,KYAKU_KSUU=2,TORI_KOSU=3,KEIHI_UKEI=3",
                      "GTENPO=2,GTENGYO=0,SIR_KOSU=4,IDO_O_KOSU=4,URI_KOSU=4,URI_T_KOSU=4,KYAKU_KSUU=1,TORI_KOSU=4,KEIHI_UKEI=4"},
                     Pick(Dialog.Run({14, 17, 23, 26, 39, 55, 57}, {3, 37}, {1, 3, 6}),
                          {"GTENPO", "GTENGYO"}.Concat(Lines).Concat({"KEIHI_UKEI"}).ToArray()))
    End Sub

End Class
