Namespace Cylaza.Sysatro.CAS.Domain

    Public Class OpConsultBLL
        ''' <summary>
        ''' Loaded on the first call to EMRVitalswithPanicDataColorIndication and kept for the life
        ''' of this instance, so one instance reads vital_item once however many vitals records it
        ''' renders.
        ''' </summary>
        Private vitalItems As DataTable

        ''' <summary>The consultation of the visit; an empty one when there is none.</summary>
        Public Function GetOpConsultation(visitSlNo As String, ptNo As String, doCode As String, ParamArray options() As Object) As OpConsultDto
            Dim consult As New OpConsultDto
            Dim table = Db.Query("SELECT * FROM op_consultation WHERE visit_slno = @p0 AND pt_no = @p1 AND do_code = @p2", visitSlNo, ptNo, doCode)
            ' No match returns the new DTO, so callers get "" strings and unset dates rather than
            ' Nothing; with several matches only the first row is read.
            If table.Rows.Count = 0 Then Return consult
            Dim row = table.Rows(0)
            consult.OpnKey = row("opn_key").ToString()
            consult.PatientNo = row("pt_no").ToString()
            consult.VisitSlNo = row("visit_slno").ToString()
            consult.DoctorCode = row("do_code").ToString()
            ' CDate on DBNull throws, hence the check; a NULL date leaves the property at
            ' Date.MinValue.
            If Not IsDBNull(row("visit_date")) Then consult.VisitDate = CDate(row("visit_date"))
            If Not IsDBNull(row("review_date")) Then consult.ReviewDate = CDate(row("review_date"))
            consult.InsuranceSlNo = row("insurance_slno").ToString()
            consult.OtherPrescriptionAdvices = row("other_prescription_advices").ToString()
            consult.Complaints = row("complaints").ToString()
            consult.OtherDiagnosis = row("other_diagnosis").ToString()
            Return consult
        End Function

        Public Function GetPeriodType(periodType As EMRItemDto.PeriodTypes) As String
            ' Returns the member's name, e.g. PeriodTypes.Weeks gives "Weeks".
            Return periodType.ToString()
        End Function

        ''' <summary>A table row (name, value and unit) for each vital that has a value in the record; a value outside its panic range in red.</summary>
        Public Function EMRVitalswithPanicDataColorIndication(vitals As DataRow, ParamArray options() As Object) As String
            Dim rows As New StringBuilder
            If vitalItems Is Nothing Then vitalItems = Db.Query("SELECT * FROM vital_item ORDER BY sort_order")
            For Each item As DataRow In vitalItems.Rows
                ' Each vital_item row names a column of the vitals record; a name the record lacks
                ' makes the indexer throw.
                Dim value = vitals(item("column_name").ToString())
                ' A zero is treated like a missing value, so that vital gets no row at all.
                If IsDBNull(value) OrElse value = 0 Then Continue For
                ' A NULL bound means no limit on that side; a temperature of 40.1 is marked when
                ' it exceeds the item's panic_high, while 37.2 inside the range is not.
                Dim panic = (Not IsDBNull(item("panic_low")) AndAlso value < item("panic_low")) OrElse
                            (Not IsDBNull(item("panic_high")) AndAlso value > item("panic_high"))
                rows.AppendLine($"<tr><td class='TableData'>{item("vital_name")}</td><td class='TableData'{If(panic, " style='color:red;font-weight:bold;'", "")}>{value} {item("unit")}</td></tr>")
            Next
            Return rows.ToString()
        End Function
    End Class

End Namespace
