Namespace Cylaza.Sysatro.CAS.Domain

    Public Class VitalsBLL
        ''' <summary>The newest vitals records of the visit, at most count of them.</summary>
        Public Function RetrieveByVisitDate(ptNo As String, count As Integer, visitDate As Date, visitSlNo As String, multiVitals As String) As DataTable
            Return Db.Query("SELECT * FROM vitals WHERE pt_no = @p0 AND visit_slno = @p1 ORDER BY ent_date DESC LIMIT @p2", ptNo, visitSlNo, count)
        End Function
    End Class

End Namespace
