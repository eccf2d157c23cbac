Namespace Cylaza.Sysatro.CAS.Domain

    Public Class EMRIPDynamicPageGenerationBLL
        ''' <summary>The dynamic forms saved in the visit for the form action: EDN_TYPE and DO_CODE.</summary>
        Public Function GetEdnTypeofSavedData(ptNo As String, visitSlNo As String, ipNo As String, hoCode As String, ednSlno As String, formAction As String,
                                              visitDate As Date, dfcSlno As String, opip As String, cModule As String, opnKey As String) As DataTable
            ' DISTINCT gives one row per form type and doctor however many fields were saved;
            ' patient, visit and form action are what narrow the search.
            Return Db.Query("SELECT DISTINCT edn_type, do_code FROM emr_dynamic_saved WHERE pt_no = @p0 AND visit_slno = @p1 AND form_action = @p2",
                            ptNo, visitSlNo, formAction)
        End Function

        ''' <summary>The saved form (EdnSlno, else IcnSlno, else every one of its type in the visit) as HTML; "" when nothing is saved.</summary>
        Public Function LoadHTMLForDynamicPagePrint(form As EMRIPDynamicPageGenerationDto, ParamArray options() As Object) As String
            ' EdnSlno wins over IcnSlno; when both are "", slno is "" and the "@p4 = ''" test lets
            ' every saved form of the type through, while EdnSlno "" and IcnSlno "11" prints only
            ' form 11.
            Dim slno = If(form.EdnSlno <> "", form.EdnSlno, form.IcnSlno)
            ' edn_slno is cast to text so it can match the text parameter; ordering by edn_slno
            ' first keeps each saved form's fields together, each form in its own sort order.
            Dim fields = Db.Query("SELECT f.edn_name, s.field_label, s.field_value FROM emr_dynamic_saved s JOIN emr_dynamic_form f ON f.edn_type = s.edn_type " &
                                  "WHERE s.pt_no = @p0 AND s.visit_slno = @p1 AND s.edn_type = @p2 AND s.form_action = @p3 AND (@p4 = '' OR s.edn_slno::text = @p4) " &
                                  "ORDER BY s.edn_slno, s.sort_order", form.PtNo, form.VisitSlNo, form.EdnType, form.FormAction, slno)
            ' Returning "" instead of an empty table's markup lets the caller tell that nothing
            ' was saved.
            If fields.Rows.Count = 0 Then Return ""
            ' All rows share one edn_type, so the first row's form name heads the table; every
            ' stored name, label and value is HTML-encoded before it enters the markup.
            Dim html As New StringBuilder($"<div class='SubTextSummary'>{HttpUtility.HtmlEncode(fields.Rows(0)("edn_name"))}</div><table class='TableData FS12' cellspacing='0' cellpadding='5'>")
            For Each field As DataRow In fields.Rows
                html.Append($"<tr><td class='TableData'>{HttpUtility.HtmlEncode(field("field_label"))}</td><td class='TableData'>{HttpUtility.HtmlEncode(field("field_value"))}</td></tr>")
            Next
            Return html.Append("</table>").ToString()
        End Function
    End Class

End Namespace
