Namespace Cylaza.Sysatro.CAS.Domain

    Public Class InvestigationBLL
        Public Function LoadInvestigations(opnKey As Long, type As InvestigationDto.InvestigationType, doCode As String, ParamArray options() As Object) As DataTable
            ' The server formats futuredate as day/month/year, e.g. 20/12/2026, so the caller gets
            ' text; a NULL date stays NULL.
            Return Db.Query("SELECT description, cpt, qty, tooth, remarks, isfuturerequest, to_char(futuredate, 'DD/MM/YYYY') AS futuredate " &
                            "FROM investigation WHERE opn_key = @p0 ORDER BY sort_order", opnKey)
        End Function
    End Class

End Namespace
