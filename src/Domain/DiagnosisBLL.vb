Namespace Cylaza.Sysatro.CAS.Domain

    Public Class DiagnosisBLL
        Public Function LoadDiagnosis(ptNo As String, opnKey As String, ParamArray options() As Object) As DataTable
            ' opnKey is passed as text, so a key of "0" still finds the diagnoses saved under it.
            Return Db.Query("SELECT * FROM diagnosis WHERE pt_no = @p0 AND opn_key = @p1", ptNo, opnKey)
        End Function
    End Class

End Namespace
