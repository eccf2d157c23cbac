Namespace Cylaza.Sysatro.CAS.Domain

    Public Class DoctorBLL
        Public Function Retrieve(criteria As Criteria) As List(Of DoctorDto)
            Dim values As New List(Of Object)
            Dim doctors As New List(Of DoctorDto)
            ' The WHERE clause has to be built before values.ToArray() runs; left-to-right
            ' evaluation of the arguments ensures that, and swapping them would send no
            ' parameters.
            For Each row As DataRow In Db.Query("SELECT * FROM doctor" & criteria.ToWhereClause(values), values.ToArray()).Rows
                doctors.Add(New DoctorDto With {.Salutation = row("salutation").ToString(), .DocName = row("docname").ToString(),
                    .DocQualification = row("docqualification").ToString(), .Speciality = row("speciality").ToString(),
                    .DepartmentName = row("departmentname").ToString(), .DocRegNo = row("docregno").ToString()})
            Next
            Return doctors
        End Function

        Public Function GetDoctorSignature(doCode As String) As DataTable
            ' Returns the raw sig column; an unknown code gives an empty table, so callers must
            ' check the row count.
            Return Db.Query("SELECT sig FROM doctor WHERE docode = @p0", doCode)
        End Function
    End Class

End Namespace
