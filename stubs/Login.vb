' Stand-in for the larger program's sign-in page (~/Login.aspx), which is not in these files: it asks
' only for a user name, keeps it in the session where GenFunction.CheckSession looks, and returns to
' ReturnUrl. No passwords, no user list.
Public Class Login
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        If Request.Form("UserName") <> "" Then
            Session("UserName") = Request.Form("UserName")
            Response.Redirect(Request.QueryString("ReturnUrl"))
        End If
        Response.Write("<html><body><form method=""post"">User name <input name=""UserName"" /> <input type=""submit"" value=""Sign in"" /></form></body></html>")
    End Sub
End Class
