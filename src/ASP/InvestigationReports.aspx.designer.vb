Option Strict On
Option Explicit On


Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class emr_investigationreports_aspx
        Inherits Global.EMR_InvestigationReports

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/EMR/InvestigationReports.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/EMR/InvestigationReports.aspx"
                dependencies(1) = "~/EMR/InvestigationReports.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlTxtFromDate() As Global.System.Web.UI.HtmlControls.HtmlInputText
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputText()
            Me.TxtFromDate = ctrl
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "TxtFromDate"
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 80px")
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "Mandatory")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlTxttoDate() As Global.System.Web.UI.HtmlControls.HtmlInputText
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputText()
            Me.TxttoDate = ctrl
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "text")
            ctrl.ID = "TxttoDate"
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "width: 80px")
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("class", "Mandatory")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhidFdte() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hidFdte = ctrl
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidFdte"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhidTdte() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hidTdte = ctrl
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidTdte"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhidSortMode() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hidSortMode = ctrl
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidSortMode"
            ctrl.Value = "G"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtSort() As Global.System.Web.UI.HtmlControls.HtmlInputButton
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputButton()
            Me.btSort = ctrl
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "button")
            ctrl.ID = "btSort"
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("style", "display: none")
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhidLabRights() As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim ctrl As New Global.System.Web.UI.HtmlControls.HtmlInputHidden()
            Me.hidLabRights = ctrl
            CType(ctrl, Global.System.Web.UI.IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidLabRights"
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As emr_investigationreports_aspx)
            Me.InitializeCulture()
            Dim fromDate As Global.System.Web.UI.HtmlControls.HtmlInputText = Me.__BuildControlTxtFromDate()
            Dim toDate As Global.System.Web.UI.HtmlControls.HtmlInputText
            Dim fromHidden, toHidden, sortHidden As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim sortButton As Global.System.Web.UI.HtmlControls.HtmlInputButton
            Dim rightsHidden As Global.System.Web.UI.HtmlControls.HtmlInputHidden
            Dim parser As Global.System.Web.UI.IParserAccessor = CType(__ctrl, Global.System.Web.UI.IParserAccessor)
            parser.AddParsedSubObject(fromDate)
            toDate = Me.__BuildControlTxttoDate()
            parser.AddParsedSubObject(toDate)
            fromHidden = Me.__BuildControlhidFdte()
            parser.AddParsedSubObject(fromHidden)
            toHidden = Me.__BuildControlhidTdte()
            parser.AddParsedSubObject(toHidden)
            sortHidden = Me.__BuildControlhidSortMode()
            parser.AddParsedSubObject(sortHidden)
            sortButton = Me.__BuildControlbtSort()
            parser.AddParsedSubObject(sortButton)
            rightsHidden = Me.__BuildControlhidLabRights()
            parser.AddParsedSubObject(rightsHidden)
            __ctrl.SetRenderMethodDelegate(New Global.System.Web.UI.RenderMethod(AddressOf Me.__Render__control1))
        End Sub

        Private Sub __Render__control1(ByVal __w As Global.System.Web.UI.HtmlTextWriter, ByVal parameterContainer As Global.System.Web.UI.Control)
            Me.WriteUTF8ResourceString(__w, 0, 507, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            __w.Write("' + ""&Fdate="" + '")
            __w.Write(Format(Date.Today, "dd/MM/yyyy"))
            __w.Write("' + ""&Tdate="" + '")
            __w.Write(Format(Date.Today, "dd/MM/yyyy"))
            __w.Write("' + ""&OPIP=IP"";" & vbCrLf & "                $(""#divLabResultReports"").load(RequestUrl, function (data, status, Error) {" & vbCrLf & "                }).show();" & vbCrLf & "                RequestUrl = ""../AjaxRequest.aspx?ReqType=EMR_GetPendingInvestigation&ptno="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            __w.Write("' + ""&Fdate="" + '")
            __w.Write(Format(Date.Today, "dd/MM/yyyy"))
            __w.Write("' + ""&Tdate="" + '")
            __w.Write(Format(Date.Today, "dd/MM/yyyy"))
            __w.Write("' + ""&OPIP=IP&CallFrom=REPORTS&Status=2"";" & vbCrLf & "                $(""#DivEvent"").load(RequestUrl, function (data, status, Error) {" & vbCrLf & "                }).show();" & vbCrLf & "                RequestUrl = ""../AjaxRequest.aspx?ReqType=EMR_GetPendingInvestigation&ptno="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            __w.Write("' + ""&Fdate="" + '")
            __w.Write(Format(Date.Today, "dd/MM/yyyy"))
            __w.Write("' + ""&Tdate="" + '")
            __w.Write(Format(Date.Today, "dd/MM/yyyy"))
            Me.WriteUTF8ResourceString(__w, 507, 488, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            Me.WriteUTF8ResourceString(__w, 995, 283, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            Me.WriteUTF8ResourceString(__w, 1278, 262, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            Me.WriteUTF8ResourceString(__w, 1540, 372, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&IpNo="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("IpNo")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            __w.Write("' + ""&AdmitDate="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("AdmitDate")))
            Me.WriteUTF8ResourceString(__w, 1912, 438, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            Me.WriteUTF8ResourceString(__w, 2350, 392, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            __w.Write("';" & vbCrLf & "                paramData.pt_no = '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            Me.WriteUTF8ResourceString(__w, 2742, 731, True)
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("pt_no")))
            __w.Write("' + ""&DoCode="" + '")
            __w.Write(Global.System.Web.HttpUtility.JavaScriptStringEncode(Request("DoCode")))
            Me.WriteUTF8ResourceString(__w, 3473, 356, True)
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf & "                    </td>" & vbCrLf & "                    <td>" & vbCrLf & "                        To Date" & vbCrLf & "                    </td>" & vbCrLf & "                    <td>" & vbCrLf & "                        ")
            parameterContainer.Controls(1).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 3829, 535, True)
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(5).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(6).RenderControl(__w)
            __w.Write(vbCrLf & "    </div>" & vbCrLf & "    </form>" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 658276576
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As Global.System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
