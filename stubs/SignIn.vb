' Stand-in for the site's sign-in, which is not in this repository. No password: it takes a user
' name, year (ROC) and month, sets the Session keys that the pages read and goes back to ReturnUrl.
Imports System.Web
Imports System.Web.SessionState

Public Class SignIn
    Implements IHttpHandler, IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim req As HttpRequest = context.Request
        Dim returnUrl As String = If(req("ReturnUrl"), "FrmCashRePayRpt.aspx")
        If req("UserName") & "" <> "" Then
            context.Session("Default_UserName") = req("UserName")
            context.Session("Login_UserName") = req("UserName")
            context.Session("Default_Year") = CInt(If(req("Year"), CStr(Date.Today.Year - 1911)))
            context.Session("Default_Month") = CInt(If(req("Month"), CStr(Date.Today.Month)))
            context.Response.Redirect(returnUrl)
        Else
            context.Response.ContentType = "text/html; charset=utf-8"
            context.Response.Write("<html><body><form method=""post"">" &
                "User <input name=""UserName""> Year <input name=""Year"" value=""" & (Date.Today.Year - 1911) & """>" &
                " Month <input name=""Month"" value=""" & Date.Today.Month & """>" &
                "<input type=""hidden"" name=""ReturnUrl"" value=""" & HttpUtility.HtmlAttributeEncode(returnUrl) & """>" &
                "<input type=""submit"" value=""Sign in""></form></body></html>")
        End If
    End Sub
End Class
