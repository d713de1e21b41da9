''' <summary>
''' Shows the dialog with output slot 3 and no kind chosen, and expects no cancel, a new empty table
''' in that slot, and zero rows.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub NoKindClosesAndHandsBackAnEmptyTableInTheSlot()
        Dim dtbBefore As DataTable = Nothing
        Dim frm As mFrm集計明細会社DD = Dialog.Show(
            Sub(f)
                f.gintDataTableNo = 3
                dtbBefore = f.gudtOutTable_3
            End Sub)
        Assert.False(frm.gblnCancel)
        Assert.NotSame(dtbBefore, frm.gudtOutTable_3)
        Assert.Equal(0, frm.gudtOutTable_3.Rows.Count)
        Assert.Equal(0, frm.gintRowCo)
    End Sub

End Class
