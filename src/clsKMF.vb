Imports Oracle.DataAccess.Client

Namespace Global.clsKMF

    Public Structure udtKMF
        Public mlngCD As Long
    End Structure

    ''' <summary>Reads the customer master KMF.</summary>
    Public Class mclsKMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        ''' <summary>
        ''' A single slot, index 0, that fncGetByCCD fills.
        ''' </summary>
        Public mudtKMF(0) As udtKMF

        Public Sub sub顧客_Clear_All()
            ' ReDim replaces the array with one fresh element, so mlngCD goes back to 0.
            ReDim mudtKMF(0)
        End Sub

        ''' <summary>Reads the customer of mintKaisya whose card code is lngCCD into mudtKMF(0); True when found.</summary>
        Public Function fncGetByCCD(ByVal lngCCD As Long) As Boolean
            Dim cmd As New OracleCommand("SELECT A.CD FROM KMF A WHERE A.KAISYA = :KAISYA AND A.CCD = :CCD", mcnnMate)
            ' Parameters are added in the order their placeholders appear in the SQL.
            cmd.Parameters.Add("KAISYA", mintKaisya)
            cmd.Parameters.Add("CCD", lngCCD)
            Dim rdr As OracleDataReader = cmd.ExecuteReader()
            Try
                ' Only the first matching row is read; a miss leaves mlngCD unchanged, so clear
                ' first when a stale code matters.
                If Not rdr.Read() Then Return False
                mudtKMF(0).mlngCD = CLng(rdr.GetDecimal(0))
            Finally
                ' Runs on the not-found return too.
                rdr.Close()
            End Try
            Return True
        End Function
    End Class

End Namespace
