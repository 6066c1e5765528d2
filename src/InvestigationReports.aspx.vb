Imports System.Web.Script.Serialization
Imports System
Imports System.Web.Services
Imports System.Web.Script.Services
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports Cylaza.Mediware.CAS.Domain
Imports System.Text
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
''' <summary>
''' Serves an investigation-reports page and a session-enabled web method that turns one procedure's
''' lab results for a patient into chart XML. On first load the page fills its date boxes with the
''' last seven days. Client script calls LabResultChart with a parameter dictionary. The method
''' fetches the doctor's and patient's results, keeps the rows for the requested procedure, and
''' emits one category and one data point per row. It then adds trend lines for the normal range and
''' the panic limits. RunScript lets server code queue client script blocks with keys that do not
''' repeat.
''' </summary>
Public Class EMR_InvestigationReports
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected WithEvents TxtFromDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents TxttoDate As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents hidFdte As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidTdte As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidSortMode As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btSort As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents hidLabRights As System.Web.UI.HtmlControls.HtmlInputHidden

    ''' <summary>
    ''' Returns the request's profile cast to the default profile type, so an invalid cast is thrown
    ''' if another profile class is configured.
    ''' </summary>
    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs only on the first GET, so dates the user edits are not reset on postback.
        If Not IsPostBack Then
            Dim objDB As New GenFunction
            objDB.CheckSession()
            ' The range starts seven days before today. Both dates use dd/MM/yyyy with the
            ' invariant culture, so the separators do not depend on the server's locale.
            TxtFromDate.Value = DateTime.Today.AddDays(-7).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            TxttoDate.Value = DateTime.Today.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        End If
    End Sub

    Private Sub RunScript(Script As String, Optional addScriptTag As Boolean = False)
        If addScriptTag = True Then
            ' Wrapping in jQuery's ready handler delays the script until the DOM is built, so it
            ' can reach page elements.
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' A timestamp plus a random number keeps keys from repeating within a request;
        ' ScriptManager skips a block registered again under the same type and key.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), Date.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
    End Sub

    <WebMethod(EnableSession:=True)>
    Public Shared Function LabResultChart(ByVal paramData As Dictionary(Of String, String)) As String
        Dim objLabResultBLL As New LabResultBLL()
        Dim dtLabResult As New DataTable()
        Dim dtTemp As DataTable
        Dim strBuilder As New StringBuilder()
        Dim objDB As New GenFunction()
        Dim DsPath As String = ""
        Dim drExp As Data.DataRow
        Dim drN As Data.DataRow
        Dim drAbn As Data.DataRow
        Dim DNormalStart As String = ""
        Dim DAbnormalStart As String = ""
        Dim DNormalEnd As String = ""
        Dim DAbnormalEnd As String = ""
        Dim FilterExpression As String = ""
        objDB.CheckSession()
        dtLabResult = objLabResultBLL.FavouriteProcResult(paramData("doCode"), paramData("pt_no"))
        ' Quotes are doubled so the code stays a literal in the DataTable filter; for example, A'B
        ' becomes 'A''B'.
        FilterExpression = "pd_code = '" & Replace(paramData("PdCode"), "'", "''") & "'"
        If dtLabResult.Select(FilterExpression).Count > 0 Then
            ' CopyToDataTable throws on an empty row set, which the count check above prevents.
            dtTemp = dtLabResult.Select(FilterExpression).CopyToDataTable
            If dtTemp.Select("").Length > 0 Then
                ' Desc is escaped so quotes or angle brackets cannot break the XML attribute.
                strBuilder.Append("<chart palette='2'  caption='" & System.Security.SecurityElement.Escape(paramData("Desc")) & "' hovercapbg='FFCCFF' toolTipBorder='FFFF99' divLineColor='FFFFFF' divLineAlpha='80' bgcolor='FFFFFF' showShadow='2' showValues='0' canvasBgColor='FFFFFF' canvasBorderColor='FFFFFF' canvasBorderThickness='1' canvasBaseColor='FFFFFF' zeroPlaneColor='FFFFFF' canvasBaseAlpha='50' divLineIsDashed='0' divLineDashLen='0' divLineDashGap='0' numberPrefix='' numberSuffix='' chartTopMargin='30' chartBottomMargin='40'  chartLeftMargin='40'  chartRightMargin='40' useRoundEdges='2' legendBorderAlpha='1' >")
                ' The dataset is built in DsPath in the same loop as the categories, so the nth
                ' value lines up with the nth collection time.
                DsPath = "<dataset seriesName='" & System.Security.SecurityElement.Escape(paramData("Desc")) & "' color='66FF33'>"
                strBuilder.Append("<categories>")
                For Each dr As DataRow In dtTemp.Rows
                    ' hh with tt gives a 12-hour clock with an AM/PM marker.
                    strBuilder.Append("<category Label='" & Format(dr("Bmd_Coll"), "dd/MM/yyyy hh:mm:ss tt") & "'/>")
                    DsPath = DsPath & "<set value='" & dr("Result") & "' /> "
                Next
                strBuilder.Append("</categories>")
                DsPath = DsPath & "</dataset>"

                ' A zero bound counts as absent. The first row with a non-zero value wins, and a
                ' bound that is not found stays empty in the line attributes.
                drN = dtTemp.Select("tsn_from_norm<>0", "").FirstOrDefault
                If Not IsNothing(drN) Then
                    DNormalStart = drN("tsn_from_norm").ToString
                End If

                drN = dtTemp.Select("tsn_to_norm<>0", "").FirstOrDefault
                If Not IsNothing(drN) Then
                    DNormalEnd = drN("tsn_to_norm").ToString
                End If

                If (DNormalStart <> "") Or (DNormalEnd <> "") Then
                    DsPath = DsPath & "<trendlines>"
                    ' isTrendZone shades the band between the two normal bounds and labels it NR.
                    DsPath = DsPath & "<line startValue='" & DNormalStart & "' endValue='" & DNormalEnd & "' color='33CC99' displayValue='NR'  isTrendZone='1' />" & vbNewLine
                    DsPath = DsPath & "</trendlines>"
                End If
                drExp = dtTemp.Select("panic_from<>0", "").FirstOrDefault
                If Not IsNothing(drExp) Then
                    DAbnormalStart = drExp("panic_from").ToString
                End If

                drAbn = dtTemp.Select("panic_To<>0", "").FirstOrDefault
                If Not IsNothing(drAbn) Then
                    DAbnormalEnd = drAbn("panic_To").ToString
                End If

                ' Each panic limit is drawn as its own dashed line in a separate trendlines
                ' element.
                If DAbnormalStart <> "" Then
                    DsPath = DsPath & "<trendlines>"
                    DsPath = DsPath & "<line startValue='" & DAbnormalStart & "'  color='CC0000' displayValue='  PR(Min)'   valueOnRight ='1' dashed='1' />"
                    DsPath = DsPath & "</trendlines>"
                End If
                If DAbnormalEnd <> "" Then
                    DsPath = DsPath & "<trendlines>"
                    DsPath = DsPath & "<line startValue='" & DAbnormalEnd & "'  color='CC0000' displayValue='  PR(Max)'   valueOnRight ='1' dashed='1' />"
                    DsPath = DsPath & "</trendlines>"
                End If

                ' Dataset and trend lines follow the closed categories, then the chart element is
                ' closed.
                strBuilder.Append(DsPath & "</chart>")
            End If
        End If
        Return strBuilder.ToString()
    End Function
End Class
