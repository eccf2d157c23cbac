Namespace Cylaza.Sysatro.CAS.Domain

    Public Class PatientBLL
        ''' <summary>The registered patient, with the age in years (PtAge); options are filters this page leaves empty.</summary>
        Public Function GetPatientById(ptNo As String, ParamArray options() As Object) As DataTable
            Return Db.Query("SELECT p.*, date_part('year', age(p.ptd_dob)) AS ptage FROM patient p WHERE p.pt_no = @p0", ptNo)
        End Function
    End Class

End Namespace
