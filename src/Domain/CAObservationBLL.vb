Namespace Cylaza.Sysatro.CAS.Domain

    Public Class CAObservationBLL
        Public Function GetDischarge(ptNo As String, visitSlNo As String, doCode As String) As DataTable
            ' Empty when no observation matches the patient, visit and doctor; a matching row may
            ' still hold a NULL discharge date.
            Return Db.Query("SELECT odc_disdate FROM ca_observation WHERE pt_no = @p0 AND visit_slno = @p1 AND do_code = @p2", ptNo, visitSlNo, doCode)
        End Function
    End Class

End Namespace
