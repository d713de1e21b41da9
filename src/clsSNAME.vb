Imports Oracle.DataAccess.Client

Namespace Global.clsSNAME

    Public Structure udtSNAME
        Public mintKAISYA As Integer
        Public mintMAIN As Integer
        Public mlngSUB As Long
        Public mdecVALUE1 As Decimal
    End Structure

    ''' <summary>Reads the names and values table SNAME by company, MAIN and SUB.</summary>
    Public Class mclsSNAME
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>
        ''' Element 0 carries both the key the caller sets (company, MAIN, SUB) and the VALUE1
        ''' result.
        ''' </summary>
        Public mudtSNAME(0) As udtSNAME

        ''' <summary>Reads VALUE1 of the row that mudtSNAME(0) names; True when found.</summary>
        Public Function fncその他名_get() As Boolean
            ' NVL turns a null VALUE1 into 0, so GetDecimal gets a number and only a missing row
            ' returns False.
            Dim cmd As New OracleCommand("SELECT NVL(A.VALUE1,0) FROM SNAME A WHERE A.KAISYA = :KAISYA AND A.MAIN = :MAIN AND A.SUB = :SUB", mcnnMate)
            cmd.Parameters.Add("KAISYA", mudtSNAME(0).mintKAISYA)
            cmd.Parameters.Add("MAIN", mudtSNAME(0).mintMAIN)
            cmd.Parameters.Add("SUB", mudtSNAME(0).mlngSUB)
            Dim rdr As OracleDataReader = cmd.ExecuteReader()
            Try
                ' A miss leaves mdecVALUE1 as it was; only the first matching row is used.
                If Not rdr.Read() Then Return False
                mudtSNAME(0).mdecVALUE1 = rdr.GetDecimal(0)
            Finally
                ' Closes the reader on both return paths.
                rdr.Close()
            End Try
            Return True
        End Function
    End Class

End Namespace
