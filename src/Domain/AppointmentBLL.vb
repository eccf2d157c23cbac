Namespace Cylaza.Sysatro.CAS.Domain

    Public Class AppointmentBLL
        Public Function RetrieveAsDt(criteria As Criteria) As DataTable
            Dim values As New List(Of Object)
            Return Db.Query("SELECT * FROM appointment" & criteria.ToWhereClause(values), values.ToArray())
        End Function

        ''' <summary>The booking with the name of its hospital (LocalHosiptal).</summary>
        Public Function GetAppointmentInfo(slno As Long, localHospitalCode As String, ParamArray options() As Object) As DataTable
            Return Db.Query("SELECT a.*, h.ho_name AS localhosiptal FROM appointment a JOIN hospital h ON h.ho_code = a.apbk_localhospitalcode " &
                            "WHERE a.apbk_slno = @p0 AND a.apbk_localhospitalcode = @p1", slno, localHospitalCode)
        End Function

        ''' <summary>The registered patient of the booking; no rows when the booking has none.</summary>
        Public Function GetPatientInfoFromVisit(slno As String, localHospitalCode As String) As DataTable
            ' The age is whole years from the date of birth to today, not to the visit: born
            ' 15/03/1990 and read on 14/12/2026 gives 36.
            Return Db.Query("SELECT p.pt_no, p.ptc_sex, date_part('year', age(p.ptd_dob)) AS age, p.ptd_dob, p.ptd_date FROM appointment a " &
                            "JOIN patient p ON p.pt_no = a.apbk_ptno WHERE a.apbk_slno = @p0 AND a.apbk_localhospitalcode = @p1", slno, localHospitalCode)
        End Function
    End Class

End Namespace
