Namespace Cylaza.Sysatro.CAS.Domain

    Public Class InsuranceBLL
        Public Function GetInsurancesByInsSlNo(insSlNo As String) As InsuranceDto
            Dim insurance As New InsuranceDto
            ' No match leaves both fields "", and with several matching rows the last one read
            ' wins, since each row overwrites the same DTO.
            For Each row As DataRow In Db.Query("SELECT * FROM insurance WHERE ins_slno = @p0", insSlNo).Rows
                insurance.InsuranceMemberID = row("insurancememberid").ToString()
                insurance.PolicyNumber = row("policynumber").ToString()
            Next
            Return insurance
        End Function
    End Class

End Namespace
