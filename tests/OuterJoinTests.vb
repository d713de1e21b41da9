''' <summary>
''' Oracle's outer joins and functions on the database: a kind whose query joins masters with (+),
''' and uses NVL, DECODE and TO_NUMBER.
''' </summary>
Public Class OuterJoinTests

    <Fact>
    Public Sub SalesRowsWithoutMasterRowsStayUnderGroupZero()
        Dialog.Clear()
        Dialog.Exec("INSERT INTO BUMON (KAISYA, CD, GRUP) VALUES (1, 10, 7)",
                    "INSERT INTO KMF (KAISYA, CD, CCD, ZIPCD) VALUES (1, 5, 100, '123-4567')",
                    "INSERT INTO URTZM (KAISYA, TENPO, DDATE, KUBN, MKUBN, DELDATE, BUMON, CCD, TOKUBAI, KOSU) VALUES " &
                    "(1, 1, 20260105, 1, 0, 0, 10, 100, 0, 5), (1, 1, 20260105, 1, 0, 0, 20, 200, 1, 3), (1, 1, 20260105, 1, 0, 0, 10, 100, 1, 2)")

        ' Kind 23: department group (key 5, BUMON joined with (+)).
        Assert.Equal({"GBUNRI=0,URI_KOSU=3", "GBUNRI=7,URI_KOSU=7"}, Dialog.Rows(Dialog.Run({23}, {5}, {1})))

        ' Kind 52: DECODE splits the sale rows (TOKUBAI) into two items, the postal code is made a
        ' number with TO_NUMBER through KMF joined with (+).
        Assert.Equal({"GBUNRI=0,GZIP=0,URIALL_S_KOSU=0,URIALL_S_KOSU_S=3", "GBUNRI=7,GZIP=1234567,URIALL_S_KOSU=5,URIALL_S_KOSU_S=2"},
                     Dialog.Rows(Dialog.Run({52}, {5, 25}, {1, 13})))
    End Sub

End Class
