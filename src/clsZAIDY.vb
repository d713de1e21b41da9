Imports Oracle.DataAccess.Client

Namespace Global.clsZAIDY

    ''' <summary>
    ''' Keeps, per company, store and terminal, the stock snapshot that the since-snapshot kinds
    ''' start from: one ZAIDY row per store (TTENPO) with the date (STDATE) of its latest ZAITZ
    ''' snapshot on or before the period's start. Those kinds read the snapshot of that date and
    ''' add the transactions after it up to the period's start.
    ''' </summary>
    Public Class mclsZAIDY
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintTENPO As Integer
        Public mintTNMTNO As Integer
        Public mintSDate As Integer
        Public mintEDate As Integer

        Public Function FncZAIDY_SET_Main() As Boolean
            Try
                Dim cmd As New OracleCommand("DELETE FROM ZAIDY WHERE KAISYA = :KAISYA AND TENPO = :TENPO AND TNMTNO = :TNMTNO", mcnnMate)
                cmd.Parameters.Add("KAISYA", mintKAISYA)
                cmd.Parameters.Add("TENPO", mintTENPO)
                cmd.Parameters.Add("TNMTNO", mintTNMTNO)
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO ZAIDY ( KAISYA , TENPO , TNMTNO , TTENPO , STDATE ) " &
                                  " SELECT :KAISYA , :TENPO , :TNMTNO , A.TENPO , MAX(A.S_DATE) FROM ZAITZ A " &
                                  "  WHERE A.KAISYA = :KAISYA AND A.DELDATE = 0 AND A.S_DATE <= :SDATE GROUP BY A.TENPO "
                cmd.Parameters.Add("SDATE", mintSDate)
                cmd.ExecuteNonQuery()
            Catch ex As Exception
                mobjcommDB.psbログ出力ERR("FncZAIDY_SET_Main", "ZAIDY", ex)
                Return False
            End Try
            Return True
        End Function
    End Class

End Namespace
