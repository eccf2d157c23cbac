''' <summary>The helpers that the EMR's pages share.</summary>
Public Class GenFunction

    ''' <summary>Sends a request whose session has no signed-in user to the sign-in page, which returns to this one.</summary>
    Public Sub CheckSession()
        Dim context = HttpContext.Current
        If context.Session("UserName") Is Nothing Then
            context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
        End If
    End Sub

    ''' <summary>Fills the hospital header of body from the hospital of the code, or of the session's HoCode when the code is "".</summary>
    Public Sub HospitalInformation(ByRef body As String, hoCode As String)
        If hoCode = "" Then hoCode = HttpContext.Current.Session("HoCode")
        For Each row As DataRow In Cylaza.Sysatro.CAS.Domain.Db.Query("SELECT ho_name, ho_address FROM hospital WHERE ho_code = @p0", hoCode).Rows
            body = body.Replace("[Hospital Name]", row("ho_name").ToString()).Replace("[HospitalAddress]", row("ho_address").ToString())
        Next
    End Sub

    Public Function GetGender(value As Object) As String
        Select Case value.ToString().ToUpper()
            Case "M" : Return "Male"
            Case "F" : Return "Female"
            Case Else : Return value.ToString()
        End Select
    End Function

    ''' <summary>The date in the format; "" for DBNull or Nothing.</summary>
    Public Function GetDateString(value As Object, format As String) As String
        If value Is Nothing OrElse IsDBNull(value) OrElse CDate(value) = Nothing Then Return ""
        Return CDate(value).ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Registers a client script on the page, inside jQuery's ready function when addReady is set.</summary>
    Public Sub RunScript(page As UI.Page, script As String, addReady As Boolean)
        If addReady Then script = "$(document).ready(function() {   " + script + "});"
        UI.ScriptManager.RegisterClientScriptBlock(page, page.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + Rnd(1500).ToString(), script, True)
    End Sub

    ''' <summary>Appends a dated line with the message and the exception to Log/ErrorLog.txt under the site.</summary>
    Public Sub AddToLogFile(message As String, ex As Exception, pageName As String, userName As String)
        Dim folder = Path.Combine(HttpRuntime.AppDomainAppPath, "Log")
        Directory.CreateDirectory(folder)
        File.AppendAllText(Path.Combine(folder, "ErrorLog.txt"),
            $"{DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)} {pageName} {userName} {message} {ex}{Environment.NewLine}")
    End Sub

End Class
