Imports System.Globalization
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports Npgsql
Imports Xunit

' The page's jobs, run against the site that test.sh starts (SITE_URL). Each test keeps its rows apart
' under a patient number of its own, which is also its doctor's code.
Public Class SiteTests
    ''' <summary>
    ''' The base address of the running site, shared by every test.
    ''' </summary>
    Private Shared ReadOnly Site As String = Environment.GetEnvironmentVariable("SITE_URL")
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own 20-character id. That
    ''' id serves as both patient number and doctor code, which lets its favourite_test rows join
    ''' its lab_result rows.
    ''' </summary>
    Private ReadOnly Patient As String = Guid.NewGuid().ToString("N").Substring(0, 20)
    ''' <summary>
    ''' The cookie container keeps the session cookie, so a SignIn carries over to later calls on
    ''' the same client.
    ''' </summary>
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})

    Private Shared Sub Sql(ByVal text As String, ByVal ParamArray values() As Object)
        ' The site's own connection string; the runner works in tests/bin/Debug/net48.
        Using cn As New NpgsqlConnection(XDocument.Load("../../../../site/web.config")...<add>.@connectionString), cmd As New NpgsqlCommand(text, cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            ' ExecuteNonQuery needs an open connection, unlike a data adapter's Fill.
            cn.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function GetPage(ByVal path As String) As String
        ' Blocks on the task; a non-success status makes GetStringAsync throw.
        Return Client.GetStringAsync(Site & path).Result
    End Function

    Private Function SignIn(ByVal returnUrl As String, ByVal name As String) As String
        Dim form As New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"UserName", name}})
        ' The client follows the redirect, so with a non-empty name the returned body is the page
        ' at returnUrl. With an empty name it is the sign-in form again.
        Return Client.PostAsync(Site & "/Login.aspx?ReturnUrl=" & Uri.EscapeDataString(returnUrl), form).Result.Content.ReadAsStringAsync().Result
    End Function

    Private Function Chart(ByVal pdCode As String) As String
        Dim json As New JavaScriptSerializer()
        Dim body As String = json.Serialize(New With {.paramData = New Dictionary(Of String, String) From {
            {"doCode", Patient}, {"pt_no", Patient}, {"PdCode", pdCode}, {"Desc", "Test"}}})
        ' Posts to the page method as JSON, with the test's id as both doctor code and patient
        ' number.
        Dim answer As HttpResponseMessage = Client.PostAsync(Site & "/EMR/InvestigationReports.aspx/LabResultChart",
                                                             New StringContent(body, Text.Encoding.UTF8, "application/json")).Result
        ' After redirects, RequestUri is the final address, so ending on Login.aspx means the
        ' session had no user.
        If answer.RequestMessage.RequestUri.AbsolutePath = "/Login.aspx" Then Return Nothing
        ' The page method's answer comes wrapped in a JSON object under "d".
        Return json.Deserialize(Of Dictionary(Of String, String))(answer.Content.ReadAsStringAsync().Result)("d")
    End Function

    <Fact>
    Public Sub SignInGuardsThePage()
        Dim page As String = "/EMR/InvestigationReports.aspx?pt_no=" & Patient & "&DoCode=D1"
        ' Not yet signed in, the page request ends on the sign-in page and shows none of the
        ' page's fields.
        Dim answer As HttpResponseMessage = Client.GetAsync(Site & page).Result
        Assert.Equal("/Login.aspx", answer.RequestMessage.RequestUri.AbsolutePath)
        Assert.DoesNotContain("TxtFromDate", answer.Content.ReadAsStringAsync().Result)
        ' An empty name leaves the session without a user, so the page still redirects afterwards.
        Assert.Contains("name=""UserName""", SignIn(page, ""))
        Assert.DoesNotContain("TxtFromDate", GetPage(page))
        ' The chart and the lists answer the signed-in user alone.
        Sql("INSERT INTO favourite_test VALUES (@p0, 'HB')", Patient)
        Sql("INSERT INTO lab_result VALUES (@p0, '', 'HB', 'Haemoglobin', '2026-12-10 08:00', 12.5, 0, 0, 0, 0)", Patient)
        Dim list As String = "/AjaxRequest.aspx?ReqType=EMR_GetLabResults&ptno=" & Patient & "&DoCode=" & Patient
        Assert.Null(Chart("HB"))
        ' The list request lands on the sign-in page, which holds no result rows.
        Assert.DoesNotContain("Haemoglobin", GetPage(list))
        ' Signing in as any name opens the page, the chart and the list on the same client.
        Assert.Contains("TxtFromDate", SignIn(page, "doctor"))
        Assert.Contains("<set value='12.5' />", Chart("HB"))
        Assert.Contains("Haemoglobin", GetPage(list))
    End Sub

    <Fact>
    Public Sub PageShowsTheDatesAndJoinsTheAddressValuesIntoItsScript()
        Dim page As String = SignIn("/EMR/InvestigationReports.aspx?pt_no=" & Patient & "&DoCode=D'1&IpNo=I1&AdmitDate=01/12/2026", "doctor")
        Assert.Matches("id=""TxtFromDate""[^>]*value=""" & Date.Today.AddDays(-7).ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & """", page)
        Assert.Matches("id=""TxttoDate""[^>]*value=""" & Date.Today.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture) & """", page)
        Assert.Matches("id=""hidSortMode""[^>]*value=""G""", page)
        Assert.Contains("ptno="" + '" & Patient & "' + ""&IpNo="" + 'I1' + ""&DoCode="" + 'D\u00271' + ""&AdmitDate="" + '01/12/2026' + ""&OPIP=IP"";", page)
        Assert.Contains("paramData.doCode = 'D\u00271';" & vbCrLf & "                paramData.pt_no = '" & Patient & "';", page)
        ' Every part of the script joins where the designer's writes leave it: node finds no syntax error.
        Dim script As String = IO.Path.Combine(IO.Path.GetTempPath(), Patient & ".js")
        ' The lazy match takes the first text/javascript block, and Singleline lets the dot cross
        ' line breaks.
        IO.File.WriteAllText(script, Regex.Match(page, "<script type=""text/javascript"">(.*?)</script>", RegexOptions.Singleline).Groups(1).Value)
        ' node --check parses the script without running it, and exit code 0 means it found no
        ' syntax error.
        Dim check As Process = Process.Start(New ProcessStartInfo("node", "--check " & script) With {.UseShellExecute = False})
        check.WaitForExit()
        Assert.Equal(0, check.ExitCode)
    End Sub

    <Fact>
    Public Sub ChartShowsFavouriteResultsInTimeOrderWithTheirLimits()
        SignIn("/Login.aspx", "doctor")
        Sql("INSERT INTO favourite_test VALUES (@p0, 'HB')", Patient)
        ' The rows are inserted out of time order. Of the four numbers after the result, the first
        ' two form the green band and the last two the red lines.
        Sql("INSERT INTO lab_result VALUES (@p0, '', 'HB', 'Haemoglobin', '2026-12-10 08:00', 12.5, 12, 16, 7, 20), " &
            "(@p0, '', 'HB', 'Haemoglobin', '2026-12-08 08:00', 11.2, 12, 16, 7, 20), (@p0, '', 'HB', 'Haemoglobin', '2026-12-12 20:00', 13.1, 12, 16, 7, 20)", Patient)
        Dim answer As String = Chart("HB")
        ' The chart is expected to list 08/12, 10/12 and 12/12 in time order. The 20:00 row is
        ' matched as 08:00:00 followed by other characters.
        Assert.Matches("<categories><category Label='08/12/2026 08:00:00[^']*'/><category Label='10/12/2026 08:00:00[^']*'/>" &
                       "<category Label='12/12/2026 08:00:00[^']*'/></categories>", answer)
        Assert.Contains("<set value='11.2' /> <set value='12.5' /> <set value='13.1' /> </dataset>", answer)
        Assert.Contains("<line startValue='12' endValue='16' color='33CC99' displayValue='NR'  isTrendZone='1' />", answer)
        Assert.Contains("<line startValue='7'  color='CC0000' displayValue='  PR(Min)'", answer)
        Assert.Contains("<line startValue='20'  color='CC0000' displayValue='  PR(Max)'", answer)
    End Sub

    <Fact>
    Public Sub ChartLeavesOutUnsetLimitsAndIsEmptyForOtherTests()
        SignIn("/Login.aspx", "doctor")
        Sql("INSERT INTO favourite_test VALUES (@p0, 'NA')", Patient)
        Sql("INSERT INTO lab_result VALUES (@p0, '', 'NA', 'Sodium', '2026-12-08 08:00', 140, 0, 0, 0, 0), " &
            "(@p0, '', 'NA', 'Sodium', '2026-12-09 08:00', 138, 0, 0, 0, 0), (@p0, '', 'K', 'Potassium', '2026-12-09 08:00', 4.1, 3.5, 5, 2, 7)", Patient)
        Dim answer As String = Chart("NA")
        ' Limits of zero add no trend lines. Potassium is not a favourite, and XX has no rows, so
        ' both give an empty answer.
        Assert.Contains("<set value='140' /> <set value='138' />", answer)
        Assert.DoesNotContain("<trendlines>", answer)
        Assert.Equal("", Chart("K"))
        Assert.Equal("", Chart("XX"))
    End Sub

    <Fact>
    Public Sub PendingListHoldsTheGivenStatusInsideTheDays()
        SignIn("/Login.aspx", "doctor")
        Sql("INSERT INTO investigation VALUES (@p0, 'X-Ray', '2026-12-02 00:00', 2), (@p0, 'CT', '2026-12-03 23:30', 2), " &
            "(@p0, 'MRI', '2026-12-02 10:00', 1), (@p0, 'ECG', '2026-12-01 23:59', 2), (@p0, 'Echo', '2026-12-04 00:00', 2)", Patient)
        Dim list As String = GetPage("/AjaxRequest.aspx?ReqType=EMR_GetPendingInvestigation&ptno=" & Patient &
                                     "&DoCode=D1&Fdate=02/12/2026&Tdate=03/12/2026&OPIP=IP&CallFrom=REPORTS&Status=2")
        ' X-Ray at 02/12 00:00 and CT at 03/12 23:30 are listed. MRI has status 1, ECG falls on
        ' 01/12, and Echo falls on 04/12, so none of those three appear.
        Assert.Matches("X-Ray.*CT", list)
        Assert.DoesNotMatch("MRI|ECG|Echo", list)
    End Sub

    <Fact>
    Public Sub ResultsListFollowsDatesSortModeAdmissionAndTest()
        SignIn("/Login.aspx", "doctor")
        Sql("INSERT INTO favourite_test VALUES (@p0, 'HB')", Patient)
        Sql("INSERT INTO lab_result VALUES (@p0, 'I1', 'HB', 'Haemoglobin', '2026-11-30 08:00', 10, 12, 16, 0, 0), " &
            "(@p0, 'I1', 'HB', 'Haemoglobin', '2026-12-02 08:00', 11, 12, 16, 0, 0), (@p0, 'I2', 'NA', 'Sodium', '2026-12-03 08:00', 140, 135, 145, 0, 0), " &
            "(@p0, 'I2', 'HB', 'Haemoglobin', '2026-12-04 20:00', 13, 12, 16, 0, 0), (@p0, 'I2', 'NA', 'Sodium', '2026-11-29 08:00', 139, 135, 145, 0, 0)", Patient)
        Dim list As String = "/AjaxRequest.aspx?ReqType=EMR_GetLabResults&ptno=" & Patient & "&DoCode=" & Patient
        ' Sort mode G lists Haemoglobin on 02/12 and 04/12 before Sodium on 03/12. The 30/11 and
        ' 29/11 rows fall before Fdate.
        Assert.Matches("02/12/2026.*04/12/2026.*03/12/2026", GetPage(list & "&Fdate=01/12/2026&Tdate=04/12/2026&OPIP=IP&SortMode=G"))
        Dim byDate As String = GetPage(list & "&Fdate=01/12/2026&Tdate=04/12/2026&OPIP=IP&SortMode=D")
        Assert.Matches("02/12/2026.*03/12/2026.*04/12/2026", byDate)
        Assert.DoesNotMatch("30/11|29/11", byDate)
        ' Only the favourite test opens the chart.
        Assert.Equal(2, Regex.Matches(byDate, "ShowChart\(&#39;HB&#39;").Count)
        Assert.Contains("<td>Sodium</td>", byDate)
        ' The admission from its date; one test of any date.
        Dim admission As String = GetPage(list & "&IpNo=I2&AdmitDate=03/12/2026&OPIP=IP")
        Assert.Matches("04/12/2026.*03/12/2026", admission)
        Assert.DoesNotMatch("02/12|29/11|30/11", admission)
        ' Without any dates, both Sodium rows appear across both admissions, the older one first.
        Dim oneTest As String = GetPage(list & "&PdCode=NA&OPIP=IP")
        Assert.Matches("29/11/2026.*03/12/2026", oneTest)
        Assert.DoesNotContain("Haemoglobin", oneTest)
    End Sub
End Class
