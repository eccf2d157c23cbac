Imports System
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.PdfGenerator
Imports System.Web.UI.HtmlControls
Imports System.IO
Imports System.Text
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Class Casualty_CADischargeSummaryView
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Session validation runs on every request, postbacks included, before any patient data is
    ''' read or written to the page.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim gnfun As New GenFunction
        gnfun.CheckSession()
        ' The summary is built only on the first request. A postback from the print button skips
        ' the rebuild, and btprint_ServerClick works from the markup already held in DivDischarge.
        If Not IsPostBack Then
            LoadDischargeSummary()
        End If
    End Sub


    ''' <summary>
    ''' Builds the discharge summary by loading an HTML template and filling its bracketed
    ''' placeholders one section at a time. The sections are hospital, patient, insurance, doctor,
    ''' dates, complaints, investigations, vitals, diagnosis, medication and signature.
    ''' String.Replace swaps every occurrence of a placeholder, so once a placeholder is filled, a
    ''' later Replace for the same token finds nothing. Any exception is logged and swallowed by the
    ''' outer Catch. DivDischarge is only assigned near the end, so a failure leaves the div without
    ''' this content.
    ''' </summary>
    Private Sub LoadDischargeSummary()
        Dim GenFn As New GenFunction
        Dim strBody As String = ""
        Dim dt As New DataTable
        Dim reminderText As String = ""
        Dim strFutureImg As String = ""

        Try
            Dim medicineSlNo As Integer = 0
            Dim Objprescription As New PrescriptionBLL
            Dim header As String = ""
            Dim tempStrPres As String = ""
            Dim sb As New StringBuilder()

            ' The template is read from the html folder under the application's physical root. If
            ' the file is missing, OpenText throws and the outer Catch logs it.
            Dim sFilePath = Server.MapPath("~") + "\html\"
            Dim fileinfo As New FileInfo(sFilePath & "CADischargeSummary.htm")
            Dim objstremread As StreamReader
            objstremread = fileinfo.OpenText()
            ' The whole template is HTML-decoded once, before any substitution. Placeholders are
            ' therefore matched against the decoded text, and the values inserted afterwards are
            ' not decoded.
            strBody = Server.HtmlDecode(objstremread.ReadToEnd())

            objstremread.Close()
            ' Hospital header fields are filled first. PatientDetails takes the body ByRef and
            ' fills patient and doctor placeholders. Because it runs before the doctor lookup
            ' further down, its doctor values (with salutation) take precedence whenever it found
            ' a doctor code.
            GenFn.HospitalInformation(strBody, "")
            PatientDetails(strBody)


            Dim objDoctorDto As New DoctorDto()
            Dim objDoctorBLL As New DoctorBLL()
            Dim criteria As New Criteria()
            Dim opDto As New OpConsultDto
            Dim opBll As New OpConsultBLL

            ' The consultation is looked up from the VisitNo, Pt_no and Docode query values. The
            ' returned opDto supplies the visit, patient, doctor, OpnKey, review date and
            ' free-text fields used by every later section.
            opDto = opBll.GetOpConsultation(Request("VisitNo"), Request("Pt_no"), Request("Docode"), "N")
            ' The insurance lookup happens only when the consultation carries an insurance serial.
            ' With no serial, the member ID placeholder is simply blanked.
            If (opDto.InsuranceSlNo.Length > 0) Then
                Dim objinsuranceBll As New InsuranceBLL
                Dim objinsuranceDto As New Cylaza.Sysatro.CAS.Core.InsuranceDto
                objinsuranceDto = objinsuranceBll.GetInsurancesByInsSlNo(opDto.InsuranceSlNo)

                ' A blank or whitespace-only member ID falls back to the policy number. For
                ' example, a member ID of "  " with policy "P77" prints "P77".
                If objinsuranceDto.InsuranceMemberID.Trim.Length = 0 Then
                    objinsuranceDto.InsuranceMemberID = objinsuranceDto.PolicyNumber
                End If

                ' This is checked after the fallback, so the placeholder is blanked only when both
                ' the member ID and the policy number are empty.
                If objinsuranceDto.InsuranceMemberID.Length > 0 Then
                    strBody = strBody.Replace("[MemberId]", objinsuranceDto.InsuranceMemberID.Trim)
                Else
                    strBody = strBody.Replace("[MemberId]", "")
                End If
            Else
                strBody = strBody.Replace("[MemberId]", "")
            End If

            Dim objSettingsBll As New SettingsBLL
            Dim sText As String = ""
            Dim drSettings As New DoctorSettingsDto
            ' Doctor settings are keyed by the DoCode query value, not by opDto.DoctorCode. The
            ' same settings object later controls the tooth column and the discharge-medicine tag.
            drSettings = objSettingsBll.GetDoctorSettings(Request.Item("DoCode"))
            ' Only the exact value "Y" hides the header. The placeholder receives "0", and a
            ' script queued for document ready hides #tblHospHeader on the client.
            If drSettings.HidePrescHospitalHead = "Y" Then
                strBody = strBody.Replace("[DispHospHead]", "0")
                RunScript("$('#tblHospHeader').hide();", True)
            Else
                strBody = strBody.Replace("[DispHospHead]", "")
            End If


            ' For a Date, Nothing is the default value, so this tests whether a review date was
            ' set. When one is set, the date is formatted dd/MM/yyyy and a token for that doctor,
            ' patient and date is fetched.
            If opDto.ReviewDate <> Nothing Then
                strBody = strBody.Replace("[ReviewDateHead]", "Review On")
                strBody = strBody.Replace("[ReviewDate]", GenFn.GetDateString(opDto.ReviewDate, "dd/MM/yyyy"))
                strBody = strBody.Replace("[Token]", "Token " & Objprescription.GetToken(Request.Item("DoCode"), Request.Item("PT_NO"), opDto.ReviewDate))
            Else
                strBody = strBody.Replace("[ReviewDateHead]", "")
                strBody = strBody.Replace("[ReviewDate]", "")
                strBody = strBody.Replace("[Token]", "")
            End If

            ' The doctor is looked up by the consultation's doctor code. If no doctor matches,
            ' ElementAtOrDefault yields Nothing and the property access below throws, which the
            ' outer Catch logs.
            criteria.Add("DoCode", "=", opDto.DoctorCode, "")
            objDoctorDto = objDoctorBLL.Retrieve(criteria).ElementAtOrDefault(0)
            ' These replacements only take effect on placeholders PatientDetails left untouched,
            ' which happens when neither a DoCode query value nor a patient or appointment doctor
            ' code was available.
            strBody = strBody.Replace("[DoctorName]", objDoctorDto.DocName.ToString)
            strBody = strBody.Replace("[DocQualification]", objDoctorDto.DocQualification.ToString)
            strBody = strBody.Replace("[Speciality]", objDoctorDto.Speciality.ToString)
            strBody = strBody.Replace("[Department]", objDoctorDto.DepartmentName.ToString)


            ' Consult type and OPD number both come from doctor settings. An empty setting blanks
            ' its placeholder rather than leaving the bracketed token visible.
            If drSettings.DrConsultType <> "" Then
                strBody = strBody.Replace("[ConsultType]", drSettings.DrConsultType)
            Else
                strBody = strBody.Replace("[ConsultType]", "")
            End If
            If drSettings.DirectOPDNumber <> "" Then
                strBody = strBody.Replace("[OPDNumber]", drSettings.DirectOPDNumber)
            Else
                strBody = strBody.Replace("[OPDNumber]", "")
            End If
            ' The registration number line is printed only when the query string carries REG=Y.
            If Request("REG") = "Y" Then
                strBody = strBody.Replace("[REGISTRATION]", "Reg No: " & objDoctorDto.DocRegNo.ToString)
            Else
                strBody = strBody.Replace("[REGISTRATION]", "")
            End If

            ' The admission field combines the visit date with the VisitTime query value. The time
            ' is HTML-encoded before it goes into the markup.
            strBody = strBody.Replace("[DOA]", GenFn.GetDateString(opDto.VisitDate, "dd/MM/yyyy") + " " + Server.HtmlEncode(Request("VisitTime")))

            Dim oEMRBLL As New CAObservationBLL
            Dim disDT As New DataTable
            ' Discharge data is fetched by patient, visit and doctor. Only the first row's
            ' ODC_DISDATE is used, formatted with a 12-hour clock and AM/PM marker.
            disDT = oEMRBLL.GetDischarge(opDto.PatientNo, opDto.VisitSlNo, opDto.DoctorCode)

            If disDT.Rows.Count > 0 Then
                strBody = strBody.Replace("[DOD]", GenFn.GetDateString(disDT.Rows(0)("ODC_DISDATE"), "dd/MM/yyyy hh:mm:ss tt"))
            Else
                strBody = strBody.Replace("[DOD]", "")
            End If
            ' The edntype value is spliced directly into a DataTable.Select IN list, so it must be
            ' a comma-separated list valid in that expression syntax, such as "3,7".
            Dim ednType As String = ""
            Dim icnSlno As String = ""
            If Len(Request("edntype")) > 0 Then
                ednType = Request("edntype")
            End If

            If Len(Request("EdnSlno")) > 0 Then
                icnSlno = Request("EdnSlno")
            End If

            ' DisInsEdnSlno selects the saved form instance rendered into the discharge
            ' instructions section. When it is absent, that section stays empty in dynamic-form
            ' mode.
            Dim disinsEdnSlno As String = ""
            If Len(Request("DisInsEdnSlno")) > 0 Then
                disinsEdnSlno = Request("DisInsEdnSlno")
            End If

            ' Two modes follow. With edntype present, complaints and discharge instructions are
            ' rendered from saved dynamic forms. Without it, complaints come from the structured
            ' complaint and exam items, and instructions come from the consultation's advice text.
            If ednType <> "" Then
                Dim objEMRIPDGDto As New EMRIPDynamicPageGenerationDto
                Dim objEMRIPDGBLL As New EMRIPDynamicPageGenerationBLL
                Dim objEMRDT As New DataTable
                ' The form action defaults to "NurseAssessment" unless pageAction overrides it.
                ' The same action decides which serial field is populated below.
                Dim sAction As String = "NurseAssessment"
                ''Loading Complaints
                If Len(Request("pageAction")) > 0 Then
                    sAction = Request("pageAction")
                End If

                ' Saved form data for this outpatient visit is fetched using the hospital code
                ' from session and the visit date. The result is then narrowed to the requested
                ' EDN types.
                objEMRDT = objEMRIPDGBLL.GetEdnTypeofSavedData(opDto.PatientNo, opDto.VisitSlNo, "", Session("HoCode"), "", sAction, opDto.VisitDate, "", "OP", "CASUALITY", "")
                Dim EMRFilteredDT As New DataTable
                If objEMRDT.Rows.Count > 0 Then
                    ' CopyToDataTable throws on an empty row set, so it is called only after the
                    ' Select is known to return rows. Otherwise EMRFilteredDT stays the empty
                    ' table created above.
                    If objEMRDT.Select("EDN_TYPE in (" & ednType & ") ").Length > 0 Then
                        EMRFilteredDT = objEMRDT.Select("EDN_TYPE in (" & ednType & ")").CopyToDataTable()
                    End If
                End If

                If Not EMRFilteredDT Is Nothing Then
                    If EMRFilteredDT.Rows.Count > 0 Then
                        ' One DTO is reused for every row, and every field is reassigned each pass
                        ' so no value carries over. Each matching form type is rendered to print
                        ' HTML and appended in row order.
                        For e As Integer = 0 To EMRFilteredDT.Rows.Count - 1
                            objEMRIPDGDto.EdnType = EMRFilteredDT.Rows(e)("EDN_TYPE").ToString
                            objEMRIPDGDto.IpNo = ""
                            objEMRIPDGDto.OPIP = "OP"
                            objEMRIPDGDto.VisitSlNo = opDto.VisitSlNo
                            objEMRIPDGDto.DoctorCode = IIf(Not IsDBNull(EMRFilteredDT.Rows(e)("DO_CODE")), EMRFilteredDT.Rows(e)("DO_CODE").ToString, "")
                            objEMRIPDGDto.PtNo = opDto.PatientNo
                            ' With the Consultation action, the serial goes into EdnSlno. Any
                            ' other action puts it into IcnSlno. For example,
                            ' pageAction=Consultation and EdnSlno=15 set EdnSlno "15" and IcnSlno
                            ' "".
                            If (sAction = "Consultation") Then
                                objEMRIPDGDto.IcnSlno = ""
                                objEMRIPDGDto.EdnSlno = icnSlno

                            Else
                                objEMRIPDGDto.IcnSlno = icnSlno
                                objEMRIPDGDto.EdnSlno = ""
                            End If
                            objEMRIPDGDto.DFC_SLNO = ""
                            objEMRIPDGDto.OpnKey = ""
                            objEMRIPDGDto.CModule = "CASUALITY"
                            objEMRIPDGDto.FormAction = sAction
                            Dim output As String = objEMRIPDGBLL.LoadHTMLForDynamicPagePrint(objEMRIPDGDto, Nothing, False, "")
                            sb.AppendLine(output)

                        Next
                    End If
                End If
                ' The builder and the filtered table are cleared right after use so the
                ' discharge-instructions pass starts with no complaint markup. Clear keeps the
                ' table's columns and drops its rows.
                strBody = strBody.Replace("[Complaints]", sb.ToString)
                EMRFilteredDT.Clear()
                sb.Clear()

                ' This second pass renders the same EDN types again, but targets the instance
                ' named by DisInsEdnSlno. If that value is empty, the builder stays empty and the
                ' placeholder below is blanked.
                If disinsEdnSlno <> "" Then
                    If objEMRDT.Rows.Count > 0 Then
                        If objEMRDT.Select("EDN_TYPE in (" & ednType & ") ").Length > 0 Then
                            EMRFilteredDT = objEMRDT.Select("EDN_TYPE in (" & ednType & ")").CopyToDataTable()
                        End If
                    End If

                    If Not EMRFilteredDT Is Nothing Then
                        If EMRFilteredDT.Rows.Count > 0 Then
                            For e As Integer = 0 To EMRFilteredDT.Rows.Count - 1
                                objEMRIPDGDto.EdnType = EMRFilteredDT.Rows(e)("EDN_TYPE").ToString
                                objEMRIPDGDto.IpNo = ""
                                objEMRIPDGDto.OPIP = "OP"
                                objEMRIPDGDto.VisitSlNo = opDto.VisitSlNo
                                objEMRIPDGDto.DoctorCode = IIf(Not IsDBNull(EMRFilteredDT.Rows(e)("DO_CODE")), EMRFilteredDT.Rows(e)("DO_CODE").ToString, "")
                                objEMRIPDGDto.PtNo = opDto.PatientNo
                                If (sAction = "Consultation") Then
                                    objEMRIPDGDto.IcnSlno = ""
                                    objEMRIPDGDto.EdnSlno = disinsEdnSlno

                                Else
                                    objEMRIPDGDto.IcnSlno = disinsEdnSlno
                                    objEMRIPDGDto.EdnSlno = ""
                                End If
                                objEMRIPDGDto.DFC_SLNO = ""
                                objEMRIPDGDto.OpnKey = ""
                                objEMRIPDGDto.CModule = "CASUALITY"
                                objEMRIPDGDto.FormAction = sAction
                                Dim output As String = objEMRIPDGBLL.LoadHTMLForDynamicPagePrint(objEMRIPDGDto, Nothing, False, "")
                                sb.AppendLine(output)

                            Next
                        End If
                    End If
                End If
                ' Whatever the second pass appended becomes the discharge instructions section. An
                ' empty builder removes the placeholder.
                strBody = strBody.Replace("[DischargeInstructions]", sb.ToString)
            Else
                ' In structured mode, instructions are the consultation advice text with each line
                ' feed turned into a break. The same text is reused later for the management
                ' section.
                strBody = strBody.Replace("[DischargeInstructions]", opDto.OtherPrescriptionAdvices.Trim.Replace(vbLf, "<br/>"))

                Dim oBLL As New EMRItemBLL
                Dim oFilteredDT As New DataTable, dtSaved As New DataTable
                Dim strComplExam As New System.Text.StringBuilder
                ' Complaint and exam items are loaded for the consultation's OpnKey. Rows with
                ' COMPEXAMTYPE 1 and rows with COMPEXAMTYPE 10 are written into the same builder,
                ' one group after the other.
                oFilteredDT = oBLL.LoadCompExam(opDto.OpnKey, Nothing, "", "", "", "", 0)
                Dim RepKey As String = ""
                ' CopyToDataTable runs only when the Select has matches. Otherwise dtSaved remains
                ' the empty table, and the free-text fallback below is used.
                If oFilteredDT.Select("COMPEXAMTYPE = 1").Length > 0 Then dtSaved = oFilteredDT.Select("COMPEXAMTYPE = 1").CopyToDataTable()
                If dtSaved.Rows.Count > 0 Then
                    RepKey = dtSaved.Rows(0).Item("EDC_REPKEY").ToString().ToUpper()
                    For Each drow As DataRow In dtSaved.Rows
                        ' CRLF is replaced before lone CR and lone LF, so a Windows line break
                        ' yields one break, not two. For example, "a\r\nb" becomes "a<br />b". The
                        ' period suffix appears only when Val(Period) is above zero, so a blank or
                        ' non-numeric period adds nothing.
                        strComplExam.AppendLine("<div class='divArticle'><b>" + drow("DESCRIPTION").ToString().Replace(vbCrLf, "<br />").Replace(vbCr, "<br />").Replace(vbLf, "<br />") + " " & IIf(Val(drow("Period")) > 0, "(" & drow("Period") & " " & opBll.GetPeriodType(CType(drow("PERIODTYPE"), EMRItemDto.PeriodTypes)) & ")", "") & "</b>")
                        ' The " : " separator is written only when remarks have visible text, so
                        ' an item without remarks shows just its bold description.
                        If drow("REMARKS").ToString.Trim.Length > 0 Then
                            strComplExam.Append(" : ")
                        End If
                        strComplExam.AppendLine(drow("REMARKS").ToString().Replace(vbCrLf, "<br />").Replace(vbCr, "<br />").Replace(vbLf, "<br />") + "</div>")

                    Next
                ElseIf opDto.Complaints.Length > 0 Then
                    ' When no structured complaints exist, the consultation's free-text complaints
                    ' are inserted as they stand.
                    strComplExam.AppendLine("<div class='divArticle'>" + opDto.Complaints + "</div>")
                End If
                dtSaved.Clear()

                ' Type-10 rows follow the complaints. Each row becomes a sub-heading from its
                ' description and an article from its remarks, with the same line-break
                ' conversion.
                If oFilteredDT.Select("COMPEXAMTYPE = 10").Length > 0 Then
                    dtSaved = oFilteredDT.Select("COMPEXAMTYPE = 10").CopyToDataTable()
                    If dtSaved.Rows.Count > 0 Then
                        RepKey = dtSaved.Rows(0).Item("EDC_REPKEY").ToString().ToUpper()
                        For Each drow As DataRow In dtSaved.Rows
                            strComplExam.AppendLine("<div class='SubTextSummary'>" + drow("DESCRIPTION").ToString().Replace(vbCrLf, "<br />").Replace(vbCr, "<br />").Replace(vbLf, "<br />") + "</div>")
                            strComplExam.AppendLine("<div class='divArticle'>" + drow("REMARKS").ToString().Replace(vbCrLf, "<br />").Replace(vbCr, "<br />").Replace(vbLf, "<br />") + "</div>")

                        Next
                    End If
                End If
                strBody = strBody.Replace("[Complaints]", strComplExam.ToString)
                dtSaved.Clear()
            End If
            ' This clear runs after either branch, so the investigations table always starts from
            ' an empty builder.
            sb.Clear()

            'Investigations
            Dim objinvBLL As New InvestigationBLL
            ' All investigation types for the consultation are loaded. With no rows, the
            ' placeholder is replaced by an empty string and no table is drawn.
            dt = objinvBLL.LoadInvestigations(Val(opDto.OpnKey), InvestigationDto.InvestigationType.All, opDto.DoctorCode, "")
            If dt.Rows.Count > 0 Then
                sb.AppendLine("<table class='TableData FS12 TableDataHover' cellspacing='0' cellpadding='5' style='width:100%;'>")
                sb.AppendLine("<tr>")
                sb.AppendLine("<td class='TableHead' style='width:5%;'>Sl#</td>")
                sb.AppendLine("<td class='TableHead' style='width:40%;'>Description</td>")
                sb.AppendLine("<td class='TableHead' style='width:10%;'>CPT Code</td>")
                sb.AppendLine("<td class='TableHead' style='text-align: center;width:10%;'>Quantity</td>")
                ' The tooth header and the tooth cell test the same setting, so the number of
                ' columns in each data row always matches the header.
                If drSettings.ToothNoInvgst = "Y" Then
                    sb.AppendLine("<td class='TableHead' style='width:5%;'>Tooth</td>")
                End If
                sb.AppendLine("<td class='TableHead' style='width:30%;'>Remarks</td>")
                sb.AppendLine("</tr>")

                Dim intCount As Integer = 0
                For Each drInvest As DataRow In dt.Rows
                    ' The serial number starts at 1 and increments per investigation row in the
                    ' order returned.
                    intCount = intCount + 1
                    sb.AppendLine("<tr>")
                    sb.AppendLine("<td class='TableData' >" & intCount & "</td>")
                    ' AndAlso short-circuits, so the flag is compared with "true" only when it
                    ' isn't DBNull. A future request without a FutureDate falls back to the plain
                    ' description cell.
                    If Not IsDBNull(drInvest.Item("IsFutureRequest")) AndAlso drInvest.Item("IsFutureRequest") = "true" AndAlso Not IsDBNull(drInvest.Item("FutureDate")) Then
                        sb.AppendLine("<td class='TableData'><div style='min-width: 156px;white-space:pre-wrap;'>" & drInvest.Item("Description") & "<span style='color:red;'> (Requested for " & drInvest.Item("FutureDate") & ")</span></div></td>")
                    Else
                        sb.AppendLine("<td class='TableData' >" & drInvest.Item("Description") & "</td>")
                    End If
                    sb.AppendLine("<td class='TableData'><div style='min-width: 156px;white-space:pre-wrap;'>" & drInvest.Item("CPT").ToString & "</div></td>")
                    sb.AppendLine("<td class='TableData' style='text-align: center;'>" & drInvest.Item("Qty").ToString & "</td>")
                    If drSettings.ToothNoInvgst = "Y" Then
                        sb.AppendLine("<td class='TableData' style='white-space:normal;word-break: break-word;'>" & drInvest.Item("Tooth").ToString & "</td>")
                    End If
                    sb.AppendLine("<td style='white-space: pre-wrap;' class='TableData'>" & drInvest.Item("Remarks").ToString & "</td>")
                    sb.AppendLine("</tr>")
                Next
                sb.AppendLine("</table>")
            End If
            strBody = strBody.Replace("[Investigation]", sb.ToString)
            sb.Clear()

            'Vitals
            Dim objVitalsBll As New VitalsBLL()
            ' Multi-vitals mode is off ("N") unless the query string supplies a non-empty
            ' MultiVitals value.
            Dim strMultiVitals As String = "N"
            If Len(Request("MultiVitals")) > 0 Then
                strMultiVitals = Request("MultiVitals")
            End If
            dt = objVitalsBll.RetrieveByVisitDate(opDto.PatientNo, 10, opDto.VisitDate, opDto.VisitSlNo, strMultiVitals)
            ''Retrieving Latest Vitals Record
            Dim drVit As DataRow = dt.Select("Temperature<>0 or Pulse<>0 or Respiration<>0 or SBP<>0 or WEIGHT<>0 or HEIGHT<>0 or BMI<>0 or BSA<>0 or HR<>0 or HEADC<>0 or BIRTHWEIGHT<>0 or WAISTC<>0 or HIPC<>0 or MIDARMC<>0 or HEADNECKC<>0 or SPO2<>0 or CRT<>0 or BGLEVEL<>0 or PAINSCORE<>0 or EWS<>0 ", "ENT_DATE desc").FirstOrDefault
            ' The vitals section is drawn only when a qualifying row exists. Otherwise the
            ' placeholder below is blanked.
            If dt.Rows.Count > 0 AndAlso Not drVit Is Nothing Then
                Dim blnVitals As Boolean = True
                Dim ListofVitals As String = String.Empty
                ' In multi mode every retrieved row is printed under its own timestamp header,
                ' all-zero rows included. In single mode only the latest qualifying row is
                ' printed.
                If strMultiVitals = "Y" Then
                    If Not drVit Is Nothing Then
                        sb.AppendLine("<table style='width:100%;' id='tblVitals' class='TableData FS12 TableDataHover' cellspacing='0' cellpadding='0'>")
                        For Each Vrow As Data.DataRow In dt.Rows
                            sb.AppendLine("<tr><th colspan='2' class='TableHead' style='text-align:left;font-weight: bold;'>" & GenFn.GetDateString(Vrow.Item("ENT_DATE"), "dd/MM/yyyy hh:mm:ss tt") & "</th></tr>")
                            ' Each row's measurements are turned into table rows by
                            ' EMRVitalswithPanicDataColorIndication, and its output is appended
                            ' unchanged.
                            Dim VitalswithpanicData As String = opBll.EMRVitalswithPanicDataColorIndication(Vrow, "")
                            sb.Append(VitalswithpanicData)
                        Next
                        sb.AppendLine("</table>")
                    End If
                Else
                    If Not drVit Is Nothing Then
                        sb.AppendLine("<table style='width:100%;' id='tblVitals' class='TableData FS12 TableDataHover' cellspacing='0' cellpadding='0'>")
                        sb.AppendLine("<tr><th colspan='2' class='TableHead' style='text-align:left;font-weight: bold;'>" & GenFn.GetDateString(drVit.Item("ENT_DATE"), "dd/MM/yyyy hh:mm:ss tt") & "</th></tr>")
                        Dim VitalswithpanicData As String = opBll.EMRVitalswithPanicDataColorIndication(drVit, "")
                        sb.Append(VitalswithpanicData)
                        sb.AppendLine("</table>")
                    End If
                End If
            End If

            strBody = strBody.Replace("[Vitals]", sb.ToString)
            sb.Clear()

            'Diagnosis
            Dim objDiag As New DiagnosisBLL
            Dim secdiag As Boolean = False
            Dim prindiag As Boolean = False
            dt = objDiag.LoadDiagnosis(opDto.PatientNo, opDto.OpnKey, "", "")
            Dim rowCount As Integer = 1
            ' An empty filter with ICD_LEVEL as the sort returns all rows in ascending level
            ' order. Each heading is written once, before the first row of its level. For example,
            ' levels 1,1,2 produce "Principal Diagnosis", two entries, "Secondary Diagnosis", then
            ' one entry. Rows at any other level get no heading.
            For Each drDiag As DataRow In dt.Select("", "ICD_LEVEL")
                If drDiag.Item("ICD_LEVEL") = 2 And Not secdiag Then
                    secdiag = True
                    sb.Append("<div class='SubTextSummary'> Secondary Diagnosis </div>")
                ElseIf drDiag.Item("ICD_LEVEL") = 1 And Not prindiag Then
                    prindiag = True
                    sb.Append("<div class='SubTextSummary'> Principal Diagnosis </div>")
                End If
                ' Rows with ICD_TYPE 1 are prefixed with "? " in a divArticle block. Every other
                ' type uses divArticleFinal.
                If drDiag.Item("ICD_TYPE") = 1 Then
                    sb.Append("<div class='divArticle'>")
                    sb.Append("? ")
                Else
                    sb.Append("<div class='divArticleFinal'>")
                End If
                ' The ICC_ORGICDCODE value is shown when present. Otherwise the entry falls back
                ' to ICD_CODE.
                If Not IsDBNull(drDiag.Item("ICC_ORGICDCODE")) Then
                    sb.Append(drDiag.Item("ICC_ORGICDCODE") & " - " & drDiag.Item("ICD_DESC") & " </div>")
                Else
                    sb.Append(drDiag.Item("ICD_CODE") & " - " & drDiag.Item("ICD_DESC") & " </div>")
                End If
                rowCount = rowCount + 1
            Next
            ' Free-text diagnosis is appended after the coded entries, with the same CRLF-first
            ' line-break conversion.
            If opDto.OtherDiagnosis.Trim.Length > 0 Then
                sb.Append("<div class='divArticle'  style='text-align:justify;white-space: normal;word-break: break-word;'>")
                sb.Append(opDto.OtherDiagnosis.Trim.Replace(vbCrLf, "<br />").Replace(vbCr, "<br />").Replace(vbLf, "<br />"))
                sb.Append("</div>")
            End If

            strBody = strBody.Replace("[Diagnosis]", sb.ToString)
            ' The management section receives the consultation advice text, converted exactly as
            ' the structured-mode discharge instructions are.
            strBody = strBody.Replace("[ManagementED]", opDto.OtherPrescriptionAdvices.Trim.Replace(vbLf, "<br/>"))
            sb.Clear()


            'Medication
            Dim dosage As Double = 0
            medicineSlNo = 0
            ' Prescriptions are loaded only when OpnKey is numeric and positive. Otherwise an
            ' empty table keeps the row loop below from running.
            If Val(opDto.OpnKey) > 0 Then
                dt = Objprescription.LoadPrescription(Val(opDto.OpnKey), "N", "", "", "")
            Else
                dt = New DataTable
            End If

            ' Multi-frequency dosage rows for the same OpnKey are loaded once. They are then
            ' filtered per medicine inside the loop.
            Dim dtMultiVSNO As DataTable = Objprescription.LoadMultiDosage(Val(opDto.OpnKey), "", "N", "")

            ' The block is entered when there are prescription rows, advice text or a review date.
            ' The table markup and its rows, however, are produced only from prescription rows.
            If dt.Rows.Count > 0 Or opDto.OtherPrescriptionAdvices.Trim.Length > 0 Or opDto.ReviewDate <> Nothing Then

                If dt.Rows.Count > 0 Then
                    sb.AppendLine("<table class='TableData FS12 TableDataHover' style='width:100%;' cellspacing='0' cellpadding='5'>")
                    sb.AppendLine("<tr>")
                    sb.AppendLine("<td class='TableHead' style='width:2%;'>Sl#</td>")
                    sb.AppendLine("<td class='TableHead' style='width:25%;'>Medicine</td>")
                    sb.AppendLine("<td class='TableHead EMRTSPrescStrength' style='width:9%;'>Strength</td>")
                    sb.AppendLine("<td class='TableHead' style='width:6%;'>Dosage</td>")
                    sb.AppendLine("<td class='TableHead' style='width:15%;'>Frequency</td>")
                    sb.AppendLine("<td class='TableHead' style='width:15%;'>Route</td>")
                    sb.AppendLine("<td class='TableHead' style='width:10%;'>Period</td>")
                    sb.AppendLine("<td class='TableHead' style='width:18%;'>Remarks</td>")
                    sb.AppendLine("</tr>")
                End If
                Dim objHospSettingsDto As New Cylaza.Sysatro.CAS.Core.HospitalSettingsDto
                Dim objHspSettingsBLL As New Cylaza.Sysatro.CAS.Domain.SettingsBLL
                ' Hospital settings are read once before the loop. They decide, for every row
                ' alike, whether the generic name, the brand name or both are displayed.
                objHospSettingsDto = objHspSettingsBLL.GetHospitalSettings()
                Dim strPresDiscMedicine As String = ""
                For Each drPresc As DataRow In dt.Rows

                    Dim multiFreqSbX As DataRow()
                    medicineSlNo = medicineSlNo + 1


                    ' A DBNull dosage is treated as 0. A zero dosage later produces an empty
                    ' dosage cell.
                    If Not IsDBNull(drPresc.Item("Dosage")) Then
                        dosage = Val(drPresc.Item("Dosage"))
                    Else
                        dosage = 0
                    End If

                    sb.AppendLine("<tr>")
                    ' External medicines get a red "E" after the serial number.
                    sb.AppendLine("<td class='TableData'>" & medicineSlNo & IIf(drPresc.Item("ExternalMedicine") = "Y", "<span style='color:red;text-align:right;font-weight:bold;'> E </span>", "") & "</td>")

                    ' The discharge-medicine tag is shown only when the doctor setting is on and
                    ' the row's DISCMEDICINE flag is "Y".
                    If drSettings.EnableDuplicatePrescription AndAlso drPresc.Item("DISCMEDICINE") = "Y" Then
                        strPresDiscMedicine = "<span style='color:red;'>(Discharge medicine)</span>"
                    Else
                        strPresDiscMedicine = ""
                    End If
                    '' Display the generic or the brand name as per the hospital settings
                    If objHospSettingsDto.chkGenericnameonly Then
                        sb.AppendLine("<td class='TableData EMRTSPrescMed' style='white-space:normal;align:left;'><label class='EMRPrescGeneric'>" + StrConv(drPresc.Item("GenericName"), VbStrConv.ProperCase) + "</label>" & strPresDiscMedicine & "</td>")
                    Else
                        If objHospSettingsDto.CheckMedGen Then
                            sb.AppendLine("<td class='TableData EMRTSPrescMed' style='white-space:normal;'><label class='EMRPrescGeneric'>" + StrConv(drPresc.Item("GenericName"), VbStrConv.ProperCase) + "</label><label class='EMRPrescBrand'> (" + StrConv(drPresc.Item("MedicineName"), VbStrConv.ProperCase) + ")</label>" & strPresDiscMedicine & "</td>")
                        Else
                            sb.AppendLine("<td class='TableData EMRTSPrescMed' style='white-space:normal;'><label class='EMRPrescBrand'>" + StrConv(drPresc.Item("MedicineName"), VbStrConv.ProperCase) + "</label><label class='EMRPrescGeneric'> (" + StrConv(drPresc.Item("GenericName"), VbStrConv.ProperCase) + ")</label>" & strPresDiscMedicine & "</td>")
                        End If
                    End If

                    sb.AppendLine("<td class='TableData EMRTSPrescStrength'>" & IIf(IsDBNull(drPresc.Item("Strength")), "", drPresc.Item("Strength")) & "</td>")

                    ' Multi-frequency rows take their dosage and frequency from the dosage table
                    ' instead of the prescription row. External medicines match on ExtMedCode.
                    ' Internal ones match on ItemCode together with VSNORDER equal to the
                    ' prescription Slno.
                    If Not IsDBNull(drPresc.Item("MultipleFreq")) AndAlso drPresc.Item("MultipleFreq") = "true" Then
                        If Not IsDBNull(drPresc.Item("ExternalMedicine")) AndAlso drPresc.Item("ExternalMedicine") = "Y" Then
                            multiFreqSbX = dtMultiVSNO.Select("ExtMedCode='" & drPresc.Item("ExternalMedicineCode") & "'", "")
                        Else
                            multiFreqSbX = dtMultiVSNO.Select("ItemCode='" & drPresc.Item("ItemCode") & "' AND VSNORDER='" & drPresc.Item("Slno") & "'", "")
                        End If
                        Dim dosagetmp As String = ""
                        Dim strdosage As String = ""
                        Dim blnMsg As Boolean = True
                        Dim blnFoundDosage As Boolean = False

                        ' DataTable.Select returns an empty array when nothing matches. The loop
                        ' then does not run, blnMsg stays True, and the dosage cell is written
                        ' empty.
                        If multiFreqSbX IsNot Nothing Then
                            Dim Count As Integer = 0
                            For Each MultiFrowsX As DataRow In multiFreqSbX
                                Dim sTime As String = ""
                                ' The period unit text in column 8 becomes a one-letter suffix.
                                ' Any other value leaves the suffix blank.
                                If MultiFrowsX(8) = "Days" Then
                                    sTime = "D"
                                ElseIf MultiFrowsX(8) = "Months" Then
                                    sTime = "M"
                                ElseIf MultiFrowsX(8) = "Hours" Then
                                    sTime = "H"
                                ElseIf MultiFrowsX(8) = "Weeks" Then
                                    sTime = "W"
                                End If
                                ' Each frequency entry is columns 7 and 4 plus the unit letter,
                                ' with column 12 in parentheses when it is not DBNull, followed by
                                ' a break. HTML collapses the differing run of spaces between the
                                ' first and later entries.
                                If Count = 0 Then
                                    dosagetmp = MultiFrowsX(7) & " " & MultiFrowsX(4) & "  " & sTime
                                    If Not IsDBNull(MultiFrowsX(12)) Then
                                        dosagetmp = dosagetmp & " (" & MultiFrowsX(12) & ")" & "<br />"
                                    Else
                                        dosagetmp = dosagetmp & "<br />"
                                    End If
                                Else
                                    dosagetmp = dosagetmp & MultiFrowsX(7) & "  " & MultiFrowsX(4) & "  " & sTime
                                    If Not IsDBNull(MultiFrowsX(12)) Then
                                        dosagetmp = dosagetmp & " (" & MultiFrowsX(12) & ")" & "<br />"
                                    Else
                                        dosagetmp = dosagetmp & "<br />"
                                    End If
                                End If
                                Count = Count + 1

                                ' Once any row has a positive dosage in column 3, blnMsg stays
                                ' True for the rest of the rows. After the loop it is therefore
                                ' False only when no row had a positive dosage. For example,
                                ' column 3 values 0,2 print "0 Mg<br />2 Mg<br />", while 0,0 fall
                                ' back to the single Dosage column.
                                If Val(MultiFrowsX(3)) > 0 Then
                                    blnFoundDosage = True
                                    blnMsg = True
                                Else
                                    If blnFoundDosage Then
                                        blnMsg = True
                                    Else
                                        blnMsg = False
                                    End If

                                End If
                                strdosage = strdosage & MultiFrowsX(3) & " " & StrConv(IIf(IsDBNull(drPresc.Item("UOM")), "", drPresc.Item("UOM")), VbStrConv.ProperCase)
                                strdosage = strdosage & "<br />"

                            Next
                        End If
                        If blnMsg Then
                            sb.AppendLine("<td class='TableData'>" & (strdosage) & "</td>")
                        Else
                            ' For a Double, comparing with Nothing is comparing with 0. A zero or
                            ' missing dosage leaves the cell empty instead of printing "0".
                            If dosage <> Nothing Then
                                sb.AppendLine("<td class='TableData'>" & dosage & " " & StrConv(IIf(IsDBNull(drPresc.Item("UOM")), "", drPresc.Item("UOM")), VbStrConv.ProperCase) & "</td>")
                            Else
                                sb.AppendLine("<td class='TableData'></td>")
                            End If
                        End If
                        ' In multi-frequency mode the frequency cell holds the accumulated
                        ' per-entry lines instead of the row's Frequency column.
                        sb.AppendLine("<td class='TableData'>" & dosagetmp & "</td>")
                    Else
                        If dosage <> Nothing Then
                            sb.AppendLine("<td class='TableData'>" & dosage & " " & StrConv(IIf(IsDBNull(drPresc.Item("UOM")), "", drPresc.Item("UOM")), VbStrConv.ProperCase) & "</td>")
                        Else
                            sb.AppendLine("<td class='TableData'></td>")
                        End If

                        sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(drPresc.Item("Frequency")), "", drPresc.Item("Frequency")) & "</td>")
                    End If
                    sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(drPresc.Item("Route")), "", drPresc.Item("Route")) & "</td>")
                    ' A "T" period type with a period of 0 shows only the period description.
                    ' Every other combination prints the period number followed by its
                    ' description.
                    If (Not IsDBNull(drPresc.Item("PeriodType")) AndAlso drPresc.Item("PeriodType") = "T" And Not IsDBNull(drPresc.Item("Period"))) AndAlso drPresc.Item("Period") = 0 Then
                        sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(drPresc.Item("PeriodTypeDesc")), "", drPresc.Item("PeriodTypeDesc")) & "</td>")
                    Else
                        sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(drPresc.Item("Period")), "", drPresc.Item("Period")) & " " & IIf(IsDBNull(drPresc.Item("PeriodTypeDesc")), "", drPresc.Item("PeriodTypeDesc")) & "</td>")
                    End If
                    sb.AppendLine("<td class='TableData'>" & IIf(IsDBNull(drPresc.Item("Remarks")), "", drPresc.Item("Remarks")) & "</td>")
                    sb.AppendLine("</tr>")
                Next
                If dt.Rows.Count > 0 Then
                    sb.AppendLine("</table>")
                End If
            End If

            strBody = strBody.Replace("[DischargeMedication]", sb.ToString)

            'Signatures

            strBody = strBody.Replace("[SignDoCode]", Server.HtmlEncode(Request.Item("DoCode")))


            Dim DrDoctor As New DoctorBLL
            Dim dtdoctor As New DataTable
            Dim DRImg As Byte()
            Dim sbSign As New StringBuilder

            ' The AndAlso chain checks, in order, that a row exists, that SIG isn't DBNull and
            ' that it has bytes. Each test guards the cast or index in the next.
            dtdoctor = DrDoctor.GetDoctorSignature(Request.Item("DoCode"))
            If dtdoctor.Rows.Count > 0 AndAlso IsDBNull(dtdoctor.Rows(0)("SIG")) = False AndAlso CType(dtdoctor.Rows(0)("SIG"), Byte()).Length > 0 Then
                DRImg = CType(dtdoctor.Rows(0)("SIG"), Byte())

                ' Bytes that System.Drawing cannot decode are skipped, so the signature
                ' placeholder ends up empty rather than holding a broken image.
                If (IsValidImage(DRImg)) Then
                    Dim ms As New MemoryStream(DRImg)
                    Dim _img As HtmlImage = New HtmlImage()
                    Dim base64String As String = ""
                    ' The signature is embedded inline as a base64 data URI, so the HTML, and any
                    ' PDF made from it, needs no separate image request.
                    base64String = "data:image/png;base64," + Convert.ToBase64String(ms.ToArray(), 0, ms.ToArray().Length)
                    _img.Src = base64String
                    sbSign.AppendLine("<img src='" & base64String & "'  alt='' />")

                End If
            End If
            strBody = strBody.Replace("[Signature]", sbSign.ToString)
            strBody = strBody.Replace("[PoweredBy]", "")
            ' The finished HTML is shown on the page before the optional PDF step. The print
            ' handler later reads this same markup back from the div.
            DivDischarge.InnerHtml = strBody

            Dim printStatus As String
            printStatus = "N"
            ' Only the exact value PrintPDF=Y triggers immediate PDF generation during this first
            ' load.
            If Request("PrintPDF") = "Y" Then
                printStatus = "Y"
            End If

            If printStatus = "Y" Then
                Dim gen As New PDFGenerator

                gen.SourceHtmlString = strBody
                ' The download name is "ERDischarge" followed by the pt_no query value. For
                ' example, pt_no 1001 gives "ERDischarge1001.pdf".
                Dim fileNameWithPath As String = "ERDischarge" + Request("pt_no") + ".pdf"
                gen.GenerateAndDownloadPdf(fileNameWithPath, False, False)

                Dim sretError As String = gen.ErrorString
                ' A non-blank generator error is logged and then thrown. The outer Catch logs it a
                ' second time, and the page still renders with DivDischarge already filled.
                If Trim(sretError).Length > 0 Then
                    GenFn.AddToLogFile("LoadDischargesummary:" & sretError, Nothing, "", "")
                    Throw New Exception(sretError)
                End If
            End If

        Catch ex As Exception
            ' The log entry records the method name, the message and the raw request URL. The
            ' exception is not rethrown, so the page still renders.
            GenFn.AddToLogFile("Method : " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Registers a script block, optionally wrapped in a jQuery document-ready handler. The key
    ''' joins a timestamp to the second with the next Rnd value, so two scripts registered in the
    ''' same second still get distinct keys and neither replaces the other.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If (addScriptTag) Then
            Script = "$(document).ready(function() {   " + Script + "});"
        End If
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + Rnd(1500).ToString(), Script, True)
    End Sub


    ''' <summary>
    ''' Fills patient and doctor placeholders in the caller's string through ByRef. A PT_NO query
    ''' value selects the registered-patient record. Without one, the patient comes from the
    ''' appointment named by AppSerial and AppLhCode. The doctor is then taken from DoCode, or else
    ''' from the doctor code found on the patient or appointment, or left blank with its label
    ''' hidden. The function always returns True.
    ''' </summary>
    Private Function PatientDetails(ByRef _FileData As String) As Boolean
        Dim bLL As New PatientBLL
        Dim dt As New DataTable
        Dim dtRef As New DataTable
        Dim doCode As String = ""
        Dim objCriteria As New Criteria
        Dim objDoctorDto As New DoctorDto
        Dim objDoctorBLL As New DoctorBLL
        Dim objApptBLL As New AppointmentBLL
        Dim GenFn As New GenFunction
        If Len(Request("PT_NO")) > 0 Then
            ' Only the first matching patient row is used. When no row comes back, the patient
            ' placeholders are left untouched.
            dt = bLL.GetPatientById(Request.Item("PT_NO"), "", "", "", "")
            If dt.Rows.Count > 0 Then
                _FileData = _FileData.Replace("[PatientID]", dt.Rows(0)("PT_NO"))
                _FileData = _FileData.Replace("[PatientName]", StrConv(dt.Rows(0)("PTC_PTNAME"), VbStrConv.ProperCase))
                ' The two address lines are joined with a comma only when both are non-null.
                ' DBNull.ToString is empty, so LOADD1 "12 Main St" with a null LOADD2 gives "12
                ' Main St".
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD1")) And Not IsDBNull(dt.Rows(0)("PTC_LOADD2")) Then
                    _FileData = _FileData.Replace("[Address1]", dt.Rows(0)("PTC_LOADD1").ToString & "," & dt.Rows(0)("PTC_LOADD2").ToString)
                Else
                    _FileData = _FileData.Replace("[Address1]", dt.Rows(0)("PTC_LOADD1").ToString & dt.Rows(0)("PTC_LOADD2").ToString)
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD3")) And Not IsDBNull(dt.Rows(0)("PTC_LOADD4")) Then
                    _FileData = _FileData.Replace("[Address2]", dt.Rows(0)("PTC_LOADD3").ToString & "," & dt.Rows(0)("PTC_LOADD4").ToString)
                Else
                    _FileData = _FileData.Replace("[Address2]", dt.Rows(0)("PTC_LOADD3").ToString & dt.Rows(0)("PTC_LOADD4").ToString)
                End If

                Dim strGender As String = ""

                strGender = GenFn.GetGender(dt.Rows(0)("PTC_SEX"))


                _FileData = _FileData.Replace("[Sex]", strGender)
                _FileData = _FileData.Replace("[Age]", dt.Rows(0)("PtAge").ToString)
                Dim dob As String
                If IsDBNull(dt.Rows(0)("PTD_DOB")) Then
                    dob = ""
                Else
                    ' DOB is formatted dd/MM/yyyy under the invariant culture, so the output does
                    ' not depend on the server's regional settings. A null DOB prints nothing.
                    dob = CDate(dt.Rows(0)("PTD_DOB")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                End If
                _FileData = _FileData.Replace("[DOB]", dob)
                _FileData = _FileData.Replace("[Home]", dt.Rows(0)("PTC_LOPHONE").ToString)
                _FileData = _FileData.Replace("[Work]", dt.Rows(0)("PT_NO"))
                _FileData = _FileData.Replace("[Email]", dt.Rows(0)("PTC_EMAIL").ToString)

                _FileData = _FileData.Replace("[Mobile]", dt.Rows(0)("PTC_MOBILE").ToString)

                _FileData = _FileData.Replace("[Occupation]", dt.Rows(0)("Occupation").ToString)
                _FileData = _FileData.Replace("[MStatus]", dt.Rows(0)("MarritalStatus").ToString)
                _FileData = _FileData.Replace("[Religion]", dt.Rows(0)("Religion").ToString)
                _FileData = _FileData.Replace("[Nationality]", dt.Rows(0)("PTC_Nationality").ToString)
                _FileData = _FileData.Replace("[NextKin]", dt.Rows(0)("NextOfKin").ToString)
                ' The relation gets a ", " prefix only when both the next of kin and the relation
                ' are non-empty. NextKin "X" with relation "Brother" reads "X, Brother".
                If Not dt.Rows(0)("NextOfKin").ToString = "" And Not dt.Rows(0)("KinRelation").ToString = "" Then
                    _FileData = _FileData.Replace("[Relation]", ", " & dt.Rows(0)("KinRelation").ToString)
                Else
                    _FileData = _FileData.Replace("[Relation]", dt.Rows(0)("KinRelation").ToString)

                End If

                ' Placeholders are matched literally, so this token must be spelled exactly as it
                ' appears in the template.
                _FileData = _FileData.Replace("[SourceOfInromation]", dt.Rows(0)("SourceOfInformation").ToString)

                ' A null registration date prints as empty. Otherwise it uses the same invariant
                ' dd/MM/yyyy format as DOB.
                _FileData = _FileData.Replace("[RegDate]", If(IsDBNull(dt.Rows(0)("PTD_DATE")), "", CDate(dt.Rows(0)("PTD_DATE")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)))
                _FileData = _FileData.Replace("[Age]", "")
                If IsDBNull(dt.Rows(0)("PTD_DOB")) Then
                    dob = ""
                Else
                    dob = CDate(dt.Rows(0)("PTD_DOB")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                End If
                ' The print timestamp is the server's current time. The user name comes from
                ' session and is converted to proper case.
                _FileData = _FileData.Replace("[PrintDate]", DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                _FileData = _FileData.Replace("[UserName]", StrConv(Session.Item("UserName"), VbStrConv.ProperCase))

                _FileData = _FileData.Replace("[PrintDate]", DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                _FileData = _FileData.Replace("[UserName]", StrConv(Session.Item("UserName"), VbStrConv.ProperCase))

                ' The patient's own doctor code is remembered here. It is used for the doctor
                ' placeholders only when the query string has no DoCode.
                doCode = IIf(IsDBNull(dt.Rows(0)("DO_CODE")), "", dt.Rows(0)("DO_CODE"))
                ' A null referring doctor or referring hospital is replaced by a single space
                ' rather than left as a bracketed token.
                _FileData = _FileData.Replace("[refdoctor]", If(IsDBNull(dt.Rows(0)("RefDoctor")), " ", dt.Rows(0)("RefDoctor")))
                _FileData = _FileData.Replace("[refhospital]", If(IsDBNull(dt.Rows(0)("RefFrom")), " ", dt.Rows(0)("RefFrom")))
            End If

        Else
            ' The appointment lookup matches on serial and local hospital code joined by "And".
            ' Its result supplies the source-of-information text further down.
            objCriteria.Clear()
            objCriteria.Add("ApBk_SLNO", "=", Request.Item("AppSerial"), "And")
            objCriteria.Add("ApBk_LocalHospitalCode", "=", Request.Item("AppLhCode"), "")

            Dim objDT As New DataTable
            objDT = objApptBLL.RetrieveAsDt(objCriteria)
            objCriteria.Clear()
            Dim apptDT As New DataTable
            ' AppSerial is converted with CLng. A missing or non-numeric value throws here, and
            ' the exception reaches LoadDischargeSummary's Catch.
            apptDT = objApptBLL.GetAppointmentInfo(CLng(Request.Item("AppSerial")), Request.Item("AppLhCode"), Request("Schedule"), "S")

            Dim dtPatientInfo As New DataTable

            ' A non-empty result means the appointment already maps to a registered patient. Sex,
            ' age, DOB and registration date then come from that record instead of the
            ' appointment.
            dtPatientInfo = objApptBLL.GetPatientInfoFromVisit(Request("AppSerial"), Request("AppLhCode"))

            ' Every appointment-based replacement depends on this row. When the appointment isn't
            ' found, the patient placeholders stay as they are in the template.
            If apptDT.Rows.Count > 0 Then
                _FileData = _FileData.Replace("[PatientID]", " ")
                _FileData = _FileData.Replace("[PatientName]", StrConv(apptDT.Rows(0)("ApBk_PtName"), VbStrConv.ProperCase))

                If Not IsDBNull(apptDT.Rows(0)("ApBk_PtAddress")) Then
                    _FileData = _FileData.Replace("[Address1]", apptDT.Rows(0)("ApBk_PtAddress").ToString)
                    _FileData = _FileData.Replace("[Address2]", "")
                Else
                    _FileData = _FileData.Replace("[Address1]", "")
                    _FileData = _FileData.Replace("[Address2]", "")
                End If

                If Not IsNothing(dtPatientInfo) Then
                    If dtPatientInfo.Rows.Count > 0 Then
                        ' Patient existing, bring patientinfo
                        Me.ViewState("PatientNo") = dtPatientInfo.Rows(0)("PT_NO")

                        _FileData = _FileData.Replace("[Sex]", GenFn.GetGender(dtPatientInfo.Rows(0)("PTC_SEX")))
                        _FileData = _FileData.Replace("[Age]", If(Not IsDBNull(dtPatientInfo.Rows(0)("AGE")), dtPatientInfo.Rows(0)("AGE"), " "))
                        Dim dob As String
                        If IsDBNull(dtPatientInfo.Rows(0)("PTD_DOB")) Then
                            dob = ""
                        Else
                            dob = CDate(dtPatientInfo.Rows(0)("PTD_DOB")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                        End If

                        _FileData = _FileData.Replace("[DOB]", dob)
                        ' This branch expects PTD_DATE to be non-null for an existing patient. A
                        ' DBNull would make CDate throw.
                        _FileData = _FileData.Replace("[RegDate]", New GenFunction().GetDateString(CDate(dtPatientInfo.Rows(0)("PTD_DATE")), "dd/MM/yyyy"))
                    Else
                        ' patient does not exists
                        _FileData = _FileData.Replace("[Sex]", GenFn.GetGender(apptDT.Rows(0)("Sex")))
                        _FileData = _FileData.Replace("[Age]", "")

                        Dim dob As String
                        If IsDBNull(apptDT.Rows(0)("Dob")) Then
                            dob = ""
                        Else
                            dob = CDate(apptDT.Rows(0)("Dob")).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
                        End If

                        _FileData = _FileData.Replace("[DOB]", dob)
                        _FileData = _FileData.Replace("[RegDate]", " ")
                    End If
                End If

                _FileData = _FileData.Replace("[Home]", apptDT.Rows(0)("ApBk_PtPhone").ToString)
                _FileData = _FileData.Replace("[Work]", "")
                _FileData = _FileData.Replace("[Email]", If(IsDBNull(apptDT.Rows(0)("ApBk_PtEmail")), "", apptDT.Rows(0)("ApBk_PtEmail").ToString))

                _FileData = _FileData.Replace("[Mobile]", If(IsDBNull(apptDT.Rows(0)("ApBk_PtMobile")), "", apptDT.Rows(0)("ApBk_PtMobile")))


                _FileData = _FileData.Replace("[Occupation]", "")
                _FileData = _FileData.Replace("[MStatus]", "")
                _FileData = _FileData.Replace("[Religion]", "")
                _FileData = _FileData.Replace("[Nationality]", "")

                _FileData = _FileData.Replace("[NextKin]", "")
                _FileData = _FileData.Replace("[Relation]", " ")
                ' The source-of-information text comes from IS_DESC on the appointment row. A null
                ' value, an empty result or a missing table all give a single space.
                If Not IsNothing(objDT) Then
                    If objDT.Rows.Count > 0 Then
                        If Not IsDBNull(objDT.Rows(0)("IS_DESC")) Then
                            _FileData = _FileData.Replace("[SourceOfInromation]", objDT.Rows(0)("IS_DESC"))
                        Else
                            _FileData = _FileData.Replace("[SourceOfInromation]", " ")
                        End If
                    Else
                        _FileData = _FileData.Replace("[SourceOfInromation]", " ")
                    End If
                Else
                    _FileData = _FileData.Replace("[SourceOfInromation]", " ")
                End If


                _FileData = _FileData.Replace("[PrintDate]", DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                _FileData = _FileData.Replace("[UserName]", StrConv(Session.Item("UserName"), VbStrConv.ProperCase))
                ' The appointment's doctor code is the fallback doctor when DoCode is absent from
                ' the query string.
                doCode = IIf(IsDBNull(apptDT.Rows(0)("ApBk_DoctorCode")), "", apptDT.Rows(0)("ApBk_DoctorCode"))
                ' The hospital name is taken from the appointment's LocalHosiptal column, and the
                ' hospital address placeholder is blanked.
                _FileData = _FileData.Replace("[Hospital Name]", apptDT.Rows(0)("LocalHosiptal"))
                _FileData = _FileData.Replace("[HospitalAddress]", "")
                _FileData = _FileData.Replace("[refdoctor]", "")
                _FileData = _FileData.Replace("[refhospital]", "")
            End If
        End If

        ' The DoCode query value wins over the patient or appointment doctor. The criteria object
        ' holds only this condition, because the appointment path cleared it earlier.
        If Len(Request("DoCode")) > 0 Then
            objCriteria.Add("DoCode", "=", Request.Item("DoCode"), "")
            objDoctorDto = objDoctorBLL.Retrieve(objCriteria).ElementAtOrDefault(0)
            ' Dots in the salutation are stripped and exactly one is appended. "Dr." with DocName
            ' "Name" becomes "Dr.Name". A missing doctor row makes these property accesses throw.
            _FileData = _FileData.Replace("[DoctorName]", objDoctorDto.Salutation.Replace(".", "") + "." + objDoctorDto.DocName.ToString)
            _FileData = _FileData.Replace("[DocQualification]", objDoctorDto.DocQualification.ToString)
            _FileData = _FileData.Replace("[Speciality]", objDoctorDto.Speciality.ToString)
            _FileData = _FileData.Replace("[Department]", "Department of " + StrConv(objDoctorDto.DepartmentName.ToString, VbStrConv.ProperCase))
            ' The [DoCode] placeholder is filled only in this branch. On the fallback-doctor path
            ' it stays as written in the template.
            _FileData = _FileData.Replace("[DoCode]", Server.HtmlEncode(Request.Item("DoCode")))
        ElseIf Len(doCode) > 0 Then
            objCriteria.Add("DoCode", "=", doCode, "")
            objDoctorDto = objDoctorBLL.Retrieve(objCriteria).ElementAtOrDefault(0)
            _FileData = _FileData.Replace("[DoctorName]", objDoctorDto.Salutation.Replace(".", "") + "." + objDoctorDto.DocName.ToString)
            _FileData = _FileData.Replace("[DocQualification]", objDoctorDto.DocQualification.ToString)
            _FileData = _FileData.Replace("[Speciality]", objDoctorDto.Speciality.ToString)
            _FileData = _FileData.Replace("[Department]", "Department of " + StrConv(objDoctorDto.DepartmentName.ToString, VbStrConv.ProperCase))
        Else
            ' With no doctor code from any source, the doctor label element is hidden on the
            ' client and every doctor field is blanked.
            GenFn.RunScript(Me, "$('#hideAbleDRLbl').hide()", True)

            _FileData = _FileData.Replace("[DoctorName]", "")
            _FileData = _FileData.Replace("[DocQualification]", "")
            _FileData = _FileData.Replace("[Speciality]", "")
            _FileData = _FileData.Replace("[Department]", "")

        End If

        Return True
    End Function


    ''' <summary>
    ''' Checks image bytes by decoding them with System.Drawing and disposing the result
    ''' immediately. An ArgumentException is logged and reported as False; this includes null input,
    ''' since MemoryStream raises ArgumentNullException, a subclass. Any other exception type
    ''' propagates to the caller.
    ''' </summary>
    Public Shared Function IsValidImage(bytes() As Byte) As Boolean

        Dim gFn As New GenFunction

        Try
            Using ms = New MemoryStream(bytes)
                System.Drawing.Image.FromStream(ms).Dispose()
            End Using
        Catch ex As ArgumentException
            gFn.AddToLogFile("Method Name : " & Reflection.MethodBase.GetCurrentMethod.Name & " , Exception Name: " & ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Prints the summary already rendered in DivDischarge without rebuilding it. With PrintPDF=Y
    ''' the current markup is turned into a downloaded PDF. Otherwise a client script opens the
    ''' browser's print dialog.
    ''' </summary>
    Protected Sub btprint_ServerClick(sender As Object, e As EventArgs) Handles btprint.ServerClick

        Dim gFn As New GenFunction

        Try
            Dim printStatus As String
            printStatus = "N"
            If Request("PrintPDF") = "Y" Then
                printStatus = "Y"
            End If

            If printStatus = "Y" Then
                Dim gen As New PDFGenerator

                ' The PDF source is the div's current markup, so it matches what the first load
                ' displayed, including the embedded signature image.
                gen.SourceHtmlString = DivDischarge.InnerHtml
                Dim fileNameWithPath As String = "ERDischarge" + Request("pt_no") + ".pdf"
                gen.GenerateAndDownloadPdf(fileNameWithPath, False, False)

                Dim sretError As String = gen.ErrorString
                ' A generator error is logged and then rethrown as a plain Exception. The
                ' ArgumentException handler below does not catch it, so it reaches the page's
                ' normal error handling.
                If Trim(sretError).Length > 0 Then
                    gFn.AddToLogFile("LoadDischargesummary:" & sretError, Nothing, "", "")
                    Throw New Exception(sretError)
                End If
            Else
                ' RunScript wraps this in document ready. The print dialog then opens only after
                ' the window load event, once images have loaded.
                RunScript(" $(window).load(function () { window.print(); });", True)
            End If

        Catch ex As ArgumentException
            gFn.AddToLogFile("Method Name : " & Reflection.MethodBase.GetCurrentMethod.Name & " , Exception Name: " & ex.Message & " Exception Source : " & ex.Source, Nothing, "", "")
        End Try

    End Sub
End Class
