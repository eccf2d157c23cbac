''' <summary>What the page does, through the page as served, on the sample data (db/sample.sql).</summary>
Public Class DischargeSummaryTests
    ''' <summary>
    ''' Patient P1001's casualty visit CA1 with doctor D01 in the sample data; most tests add query
    ''' options to it.
    ''' </summary>
    Private Const Visit1 As String = "PT_NO=P1001&VisitNo=CA1&DoCode=D01"

    <Fact>
    Public Sub SignInIsRequiredAndTheSummaryShowsTheUser()
        ' Nothing skips sign-in, and redirects are not followed so the 302 itself can be checked.
        Dim anonymous = New Browser(Nothing, followRedirects:=False).Open(Visit1)
        Assert.Equal(HttpStatusCode.Redirect, anonymous.StatusCode)
        Assert.StartsWith("/Login.aspx?ReturnUrl=", anonymous.Headers.Location.OriginalString)

        Dim html = New Browser("H01").Text(Visit1)
        ' The user name signed in through Browser appears capitalised in the printed-by line.
        Assert.Contains("Printed by Nurse Joy", html)
    End Sub

    <Fact>
    Public Sub RegisteredPatientSummaryFillsEverySection()
        ' VisitTime=09:30 is what appears after the visit date, as in "14/12/2026 09:30".
        Dim html = New Browser("H01").Text(Visit1 & "&REG=Y&VisitTime=09:30")
        ' head scripts from the string resource
        Assert.Contains("<script src=""../node_modules/jquery/dist/jquery.min.js""", html)
        Assert.Contains("function PrintDSpdf()", html)
        For Each part In {"City General Hospital", "<td>Maria Fernandes</td>", "Female / 36", "15/03/1990", "MEM-778812",
                          "Dr.Anita Rao (D01), MBBS, MD", "Department of Emergency Medicine Reg No: REG-4521", "Casualty Consultation OPD-7",
                          "<b>Review On</b> 21/12/2026 Token 14", "14/12/2026 09:30", "14/12/2026 06:45:00 PM",
                          "<b>Fever (3 Days)</b>", "Conscious, oriented", "Plenty of oral fluids.<br/>Return if the fever persists.",
                          "Chest X-Ray<span style='color:red;'> (Requested for 20/12/2026)</span>", ">Tooth</td>", "word-break: break-word;'>36</td>",
                          "'divArticleFinal'>A90 - Dengue fever", "'divArticle'>? R50.9 - Fever, unspecified", "Secondary Diagnosis",
                          "<label class='EMRPrescGeneric'>Paracetamol</label><label class='EMRPrescBrand'> (Crocin)</label>",
                          "Twice daily 1  D (before food)<br />Once daily  2  D<br />", "3<span style='color:red;text-align:right;font-weight:bold;'> E </span>",
                          "<img src='data:image/png;base64,iVBOR"}
            Assert.Contains(part, html)
        Next
        ' only the latest vitals
        Assert.Contains("14/12/2026 05:00:00 PM</th>", html)
        ' Without MultiVitals the older 09:40 record must be absent.
        Assert.DoesNotContain("09:40:00 AM", html)
        ' a visit saved with a zero consultation key has no medicines and keeps its diagnosis
        Assert.Contains("R51 - Headache", New Browser("H01").Text("PT_NO=P1001&VisitNo=CA0&DoCode=D01"))
    End Sub

    <Fact>
    Public Sub MultiVitalsShowsEveryRecordWithPanicValuesMarked()
        Dim html = New Browser("H01").Text(Visit1 & "&MultiVitals=Y")
        Assert.Contains("14/12/2026 05:00:00 PM</th>", html)
        Assert.Contains("14/12/2026 09:40:00 AM</th>", html)
        ' 40.1 °C lies outside its panic range and is drawn red; 37.2 is not.
        Assert.Contains("style='color:red;font-weight:bold;'>40.1 °C", html)
        Assert.DoesNotContain("color:red;font-weight:bold;'>37.2", html)
    End Sub

    <Fact>
    Public Sub DoctorAndHospitalSettingsChangeTheSummary()
        ' D02 hides the hospital header and the tooth column; the insurance has only a policy number
        Dim html = New Browser("H01").Text("PT_NO=P1001&VisitNo=CA2&DoCode=D02")
        ' When D02's settings hide the header, it is both made invisible by style and hidden by
        ' script.
        Assert.Contains("id=""tblHospHeader"" class=""HospHeader"" style=""opacity:0;""", html)
        Assert.Contains("$('#tblHospHeader').hide();", html)
        Assert.Contains("X-Ray Left Ankle", html)
        Assert.DoesNotContain(">Tooth</td>", html)
        Assert.Contains("<td>POL-55501</td>", html)
        ' H02 shows generic names only
        html = New Browser("H02").Text(Visit1)
        Assert.Contains("Harbour Clinic", html)
        ' With generic names only, the generic label is followed straight by a span, with no brand
        ' label.
        Assert.Contains("<label class='EMRPrescGeneric'>Paracetamol</label><span", html)
        Assert.DoesNotContain("(Crocin)", html)
    End Sub

    <Fact>
    Public Sub PatientKnownOnlyByAppointment()
        ' There is no PT_NO: the patient is found from the appointment serial 502 at hospital H01.
        Dim html = New Browser("H01").Text("VisitNo=CA3&DoCode=D01&AppSerial=502&AppLhCode=H01&Schedule=1")
        For Each part In {"<td>Ravi Kumar</td>", "Male / ", "02/07/1985", "7 Mill Lane, Riverside", "<td>Walk-in</td>", "Cut on the right palm"}
            Assert.Contains(part, html)
        Next
    End Sub

    <Fact>
    Public Sub SavedDynamicFormsReplaceComplaintsAndInstructions()
        ' one form type, or a list of them
        For Each types In {"5", "5,6"}
            ' EdnSlno 11 is the form shown under complaints, and DisInsEdnSlno 12 the one under
            ' discharge instructions.
            Dim html = New Browser("H01").Text(Visit1 & $"&edntype={types}&EdnSlno=11&DisInsEdnSlno=12&pageAction=Consultation")
            Dim complaints = html.IndexOf("<td class='TableData'>Triage Category</td><td class='TableData'>Yellow</td>")
            Dim instructions = html.IndexOf("<td class='TableData'>Discharge Advice</td>")
            ' The form must sit between the Complaints and Examination heading and the Vitals
            ' heading.
            Assert.InRange(complaints, html.IndexOf("Complaints and Examination"), html.IndexOf(">Vitals<"))
            Assert.True(instructions > html.IndexOf("Discharge Instructions"))
            ' A saved form takes the place of the typed complaints.
            Assert.DoesNotContain("Fever (3 Days)", html)
        Next
    End Sub

    <Fact>
    Public Sub PrintPdfOnOpeningDownloadsTheSummary()
        AssertIsSummaryPdf(New Browser("H01").Open(Visit1 & "&PrintPDF=Y"))
    End Sub

    <Fact>
    Public Sub PrintButtonPostsBackForThePdfOrTheBrowsersPrint()
        Dim browser = New Browser("H01")
        ' A postback without PrintPDF returns the page with a script that opens the browser's
        ' print dialog on load.
        Dim page = browser.PrintPostBack(Visit1).Content.ReadAsStringAsync().Result
        Assert.Contains("$(window).load(function () { window.print(); });", page)
        Assert.Contains("<td>Maria Fernandes</td>", page)
        ' With PrintPDF=Y in the form, the same postback returns the PDF instead.
        AssertIsSummaryPdf(browser.PrintPostBack(Visit1, "PrintPDF", "Y"))
    End Sub

    <Fact>
    Public Sub ErrorsAreLoggedAndThePageStillAnswers()
        Dim browser = New Browser("H01")
        Dim unknown = browser.Open("PT_NO=P1001&VisitNo=NO-SUCH-VISIT&DoCode=D01")
        ' An unknown visit still gets a 200 answer, and the error log names it.
        Assert.Equal(HttpStatusCode.OK, unknown.StatusCode)
        Assert.Contains("NO-SUCH-VISIT", Browser.ErrorLog())
        ' D02's signature is no image
        Dim logged = Browser.ErrorLog().Length
        Assert.DoesNotContain("<img src='data:", browser.Text("PT_NO=P1001&VisitNo=CA2&DoCode=D02"))
        Assert.Contains("IsValidImage", Browser.ErrorLog().Substring(logged))
    End Sub

    Private Sub AssertIsSummaryPdf(response As HttpResponseMessage)
        Assert.Equal("application/pdf", response.Content.Headers.ContentType.MediaType)
        ' The file name is ERDischarge followed by the patient number.
        Assert.Equal("ERDischargeP1001.pdf", response.Content.Headers.ContentDisposition.FileName)
        ' A PDF file begins with the bytes "%PDF".
        Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(response.Content.ReadAsByteArrayAsync().Result, 0, 4))
    End Sub
End Class
