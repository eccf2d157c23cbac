''' <summary>One browser, with its own session, on the site that `bash site.sh test` starts at http://127.0.0.1:8080.</summary>
Public Class Browser
    Public Const Site As String = "http://127.0.0.1:8080/"
    Public Const Page As String = Site & "Casualty/CADischargeSummaryView.aspx?"
    Private ReadOnly client As HttpClient

    ''' <summary>Signs in to the hospital through the sign-in stand-in, unless hospital is Nothing.</summary>
    Public Sub New(hospital As String, Optional followRedirects As Boolean = True)
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer, .AllowAutoRedirect = followRedirects})
        If hospital IsNot Nothing Then Post(Site & "Login.aspx", "UserName", "nurse joy", "HoCode", hospital).EnsureSuccessStatusCode()
    End Sub

    Public Function Open(query As String) As HttpResponseMessage
        Return client.GetAsync(Page & query).Result
    End Function

    Public Function Text(query As String) As String
        Return Open(query).Content.ReadAsStringAsync().Result
    End Function

    Public Function Post(url As String, ParamArray fields() As String) As HttpResponseMessage
        Dim form As New List(Of KeyValuePair(Of String, String))
        For i = 0 To fields.Length - 1 Step 2
            form.Add(New KeyValuePair(Of String, String)(fields(i), fields(i + 1)))
        Next
        Return client.PostAsync(url, New FormUrlEncodedContent(form)).Result
    End Function

    ''' <summary>Opens the page, then posts it back through btprint with its view state, as PrintDSpdf() does.</summary>
    Public Function PrintPostBack(query As String, ParamArray fields() As String) As HttpResponseMessage
        Dim html = Text(query)
        Dim hidden = Function(name As String) Regex.Match(html, $"id=""{name}"" value=""([^""]*)""").Groups(1).Value
        Return Post(Page & query, {"__EVENTTARGET", "btprint", "__EVENTARGUMENT", "", "__VIEWSTATE", hidden("__VIEWSTATE"),
                                   "__EVENTVALIDATION", hidden("__EVENTVALIDATION")}.Concat(fields).ToArray())
    End Function

    ''' <summary>The site's error log (src/Log/ErrorLog.txt), "" when there is none.</summary>
    Public Shared Function ErrorLog() As String
        Dim file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "Log", "ErrorLog.txt")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function
End Class
