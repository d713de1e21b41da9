''' <summary>The sales filters of subURIAGE_Where, by the basic item indexes they select on.</summary>
Public Class SalesFilterTests

    ''' <summary>The total quantity of sales (kind 23) that a filter keeps.</summary>
    Private Function Kept(ByVal setup As Action(Of mFrm集計明細会社DD)) As Decimal
        Return Dialog.Run({23}, {3}, {1}, setup).Rows.Cast(Of DataRow).Sum(Function(r) CDec(r("URI_KOSU")))
    End Function

    <Fact>
    Public Sub SalesFiltersKeepOnlyMatchingRowsForRangesAndSingleValues()
        Dialog.Clear()
        ' Quantities 1, 2, 4 and 8 tell which rows a filter kept.
        Dialog.Exec("INSERT INTO URTZM (KAISYA, TENPO, BUMON, SIIRE, DDATE, UTIME, HINBAN, KUBN, MKUBN, DELDATE, KOSU) VALUES " &
                    "(1, 1, 10, 100, 20260105,  90000, 'A1', 1, 0, 0, 1), (1, 2, 20, 200, 20260105, 100000, 'B1', 1, 0, 0, 2), " &
                    "(1, 3, 30, 300, 20260105, 110000, 'C1', 1, 0, 0, 4), (1, 4, 40, 400, 20260105, 120000, 'D1', 1, 0, 0, 8)")
        ' Store (C_TENPO)
        Assert.Equal(2D, Kept(Sub(f) Dialog.Where(f, 3, 2, 2)))
        Assert.Equal(6D, Kept(Sub(f) Dialog.Where(f, 3, 2, 3)))
        ' Department (C_SIKIRI1)
        Assert.Equal(4D, Kept(Sub(f) Dialog.Where(f, 6, 30, 30)))
        Assert.Equal(6D, Kept(Sub(f) Dialog.Where(f, 6, 20, 30)))
        ' Supplier (C_SIIRE)
        Assert.Equal(8D, Kept(Sub(f) Dialog.Where(f, 7, 400, 400)))
        Assert.Equal(3D, Kept(Sub(f) Dialog.Where(f, 7, 100, 200)))
        ' Time of day (C_時間帯), within the date range.
        Assert.Equal(8D, Kept(Sub(f)
                                  Dialog.Where(f, 1, 20260105, 20260105)
                                  Dialog.Where(f, 18, 120000, 120000)
                              End Sub))
        Assert.Equal(6D, Kept(Sub(f)
                                  Dialog.Where(f, 1, 20260105, 20260105)
                                  Dialog.Where(f, 18, 100000, 110000)
                              End Sub))
        ' Item number (C_HINBAN), from gstrHINBANFrom to gstrHINBANTo.
        Assert.Equal(4D, Kept(Sub(f)
                                  Dialog.Where(f, 26, 0, 0)
                                  f.gstrHINBANFrom = "C1" : f.gstrHINBANTo = "C1"
                              End Sub))
        Assert.Equal(3D, Kept(Sub(f)
                                  Dialog.Where(f, 26, 0, 0)
                                  f.gstrHINBANFrom = "A1" : f.gstrHINBANTo = "B9"
                              End Sub))
    End Sub

End Class
