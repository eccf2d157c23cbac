''' <summary>
''' STAND-IN for the hospital system's sign-in page, which is a sign-in service and not part of this project.
''' Served by the same application as the page (Login.aspx), it signs anyone in: it stores the user name and the
''' hospital code in the session (UserName, HoCode) and returns to ReturnUrl. It checks no password.
''' </summary>
Public Class SignInStandIn
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim returnUrl = context.Request("ReturnUrl")
        context.Response.ContentType = "text/html"
        If context.Request.HttpMethod = "POST" Then
            context.Session("UserName") = context.Request.Form("UserName")
            context.Session("HoCode") = context.Request.Form("HoCode")
            If returnUrl <> "" Then context.Response.Redirect(returnUrl, False) Else context.Response.Write("Signed in.")
            Return
        End If
        context.Response.Write("<!DOCTYPE html><html><body><h3>Sign-in stand-in</h3><form method='post'>" &
            "User name <input name='UserName' /> Hospital code <input name='HoCode' value='H01' />" &
            $"<input type='hidden' name='ReturnUrl' value='{HttpUtility.HtmlAttributeEncode(returnUrl)}' /><input type='submit' value='Sign in' /></form></body></html>")
    End Sub
End Class
