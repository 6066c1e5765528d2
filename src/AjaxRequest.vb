Imports System.Data
Imports System.Globalization
Imports System.Text
Imports System.Web
Imports Cylaza.Mediware.CAS.Domain

' AjaxRequest.aspx: the HTML lists that the Investigation Reports page loads into its divs, by ReqType.
Public Class AjaxRequest
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Each request yields a single bordered table; a ReqType matching neither case leaves it as
    ''' just the opening and closing table tags.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim objDB As New GenFunction
        ' The session check comes before any query, so a caller with no signed-in user is sent to
        ' Login.aspx and the request ends without reading the database.
        objDB.CheckSession()
        Dim html As New StringBuilder("<table border=""1"">")
        Select Case Request("ReqType")
            Case "EMR_GetPendingInvestigation"
                html.Append("<tr><th>Test</th><th>Ordered on</th><th>Status</th></tr>")
                ' Comparing ordered_on::date makes both end days whole. With Fdate 02/12 and Tdate
                ' 03/12, an order at 03/12 23:30 is listed, while orders at 01/12 23:59 and 04/12
                ' 00:00 are not. A missing date falls back to Date.MinValue or Date.MaxValue,
                ' which leaves that side open.
                For Each dr As DataRow In LabResultBLL.GetTable("SELECT * FROM investigation WHERE pt_no = @p0 AND status = @p1 " &
                        "AND ordered_on::date BETWEEN @p2 AND @p3 ORDER BY ordered_on", Request("ptno"), CInt(Request("Status")),
                        DateParam("Fdate", Date.MinValue), DateParam("Tdate", Date.MaxValue)).Rows
                    ' The test name is HTML-encoded, but the status is written as stored.
                    html.Append("<tr><td>" & HttpUtility.HtmlEncode(dr("pd_desc")) & "</td><td>" & Format(dr("ordered_on"), "dd/MM/yyyy HH:mm") &
                                "</td><td>" & dr("status") & "</td></tr>")
                Next
            Case "EMR_GetLabResults"
                ' The dates, or the admission from AdmitDate, or all results of one test.
                html.Append("<tr><th onclick=""SortResults('G')"">Test</th><th onclick=""SortResults('D')"">Collected on</th><th>Result</th><th>Normal range</th></tr>")
                ' Fdate wins over AdmitDate, which applies only when Fdate is absent. Appending ""
                ' turns a missing PdCode or IpNo into '', which switches that filter off. The left
                ' join on the doctor's favourites leaves do_code null for tests that are not
                ' favourites. SortMode "D" orders rows by collection time; any other value orders
                ' them by test name and then time.
                For Each dr As DataRow In LabResultBLL.GetTable("SELECT r.*, f.do_code FROM lab_result r LEFT JOIN favourite_test f " &
                        "ON f.pd_code = r.pd_code AND f.do_code = @p1 WHERE r.pt_no = @p0 AND (@p2 = '' OR r.pd_code = @p2) " &
                        "AND (@p3 = '' OR r.ip_no = @p3) AND r.bmd_coll::date BETWEEN @p4 AND @p5 ORDER BY " &
                        If(Request("SortMode") = "D", "r.bmd_coll", "r.pd_desc, r.bmd_coll"), Request("ptno"), Request("DoCode") & "",
                        Request("PdCode") & "", Request("IpNo") & "", DateParam("Fdate", DateParam("AdmitDate", Date.MinValue)),
                        DateParam("Tdate", Date.MaxValue)).Rows
                    Dim test As String = HttpUtility.HtmlEncode(dr("pd_desc"))
                    ' Only the doctor's favourite tests get a chart link.
                    If Not IsDBNull(dr("do_code")) Then
                        ' The code and name are escaped for a JavaScript string first, then for
                        ' the double-quoted onclick attribute. A quote therefore ends up as &#39;,
                        ' as in ShowChart(&#39;HB&#39;.
                        Dim chart As String = "ShowChart('" & HttpUtility.JavaScriptStringEncode(dr("pd_code")) & "', '" &
                                              HttpUtility.JavaScriptStringEncode(dr("pd_desc")) & "'); return false;"
                        test = "<a href=""#"" onclick=""" & HttpUtility.HtmlAttributeEncode(chart) & """>" & test & "</a>"
                    End If
                    html.Append("<tr><td>" & test & "</td><td>" & Format(dr("bmd_coll"), "dd/MM/yyyy HH:mm") & "</td><td>" & dr("result") &
                                "</td><td>" & dr("tsn_from_norm") & " - " & dr("tsn_to_norm") & "</td></tr>")
                Next
        End Select
        ' Both cases share this closing tag.
        Response.Write(html.Append("</table>").ToString())
    End Sub

    ' A dd/MM/yyyy date of the query string, or the fallback when it gives none.
    Private Function DateParam(ByVal name As String, ByVal fallback As Date) As Date
        Dim value As Date
        ' Only an exact dd/MM/yyyy value parses: "02/12/2026" gives 2 December. A missing value or
        ' one like "2026-12-02" returns the fallback.
        Return If(Date.TryParseExact(Request(name), "dd/MM/yyyy", CultureInfo.InvariantCulture, DateTimeStyles.None, value), value, fallback)
    End Function
End Class
