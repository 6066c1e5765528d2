Imports System.Web

' The program's shared page functions.
Public Class GenFunction
    ' Sends a request whose session holds no signed-in user to the sign-in page, with the address to
    ' come back to, and ends the request there.
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If context.Session("UserName") Is Nothing Then
            context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl), True)
        End If
    End Sub
End Class
