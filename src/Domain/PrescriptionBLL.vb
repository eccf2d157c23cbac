Namespace Cylaza.Sysatro.CAS.Domain

    Public Class PrescriptionBLL
        ''' <summary>The token of the patient's appointment with the doctor on the review date; "" when there is none.</summary>
        Public Function GetToken(doCode As String, ptNo As String, reviewDate As Date) As String
            Dim table = Db.Query("SELECT apbk_token FROM appointment WHERE apbk_doctorcode = @p0 AND apbk_ptno = @p1 AND apbk_date = @p2::date", doCode, ptNo, reviewDate)
            Return If(table.Rows.Count > 0, table.Rows(0)(0).ToString(), "")
        End Function

        Public Function LoadPrescription(opnKey As Long, ParamArray options() As Object) As DataTable
            Return Db.Query("SELECT * FROM prescription WHERE opn_key = @p0 ORDER BY slno", opnKey)
        End Function

        ''' <summary>The parts of the medicines with multiple frequencies; read by position: 3 dosage, 4 period,
        ''' 7 frequency, 8 period type (Days, Weeks, Months, Hours), 12 note.</summary>
        Public Function LoadMultiDosage(opnKey As Long, ParamArray options() As Object) As DataTable
            Return Db.Query("SELECT md_slno, opn_key, itemcode, dosage, period, extmedcode, vsnorder, frequency, periodtype, seqno, uom, enteredon, note " &
                            "FROM multi_dosage WHERE opn_key = @p0 ORDER BY seqno", opnKey)
        End Function
    End Class

End Namespace
