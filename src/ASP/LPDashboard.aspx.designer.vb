Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    Public Class lp_lpdashboard_aspx
        Inherits Global.LP_LPDashboard

        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/LP/LPDashboard.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies As String() = New String(7) {}
                dependencies(0) = "~/LP/LPDashboard.aspx"
                dependencies(1) = "~/LP/LPDashboard.aspx.vb"
                dependencies(2) = "~/LP/LabPortal.master"
                dependencies(3) = "~/LP/LabPortal.master.vb"
                dependencies(4) = "~/UIComponents/Alerts.ascx"
                dependencies(5) = "~/UIComponents/Alerts.ascx.vb"
                dependencies(6) = "~/UIComponents/ToolBar.ascx"
                dependencies(7) = "~/UIComponents/ToolBar.ascx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 336, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlDivGraph2() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            DivGraph2 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DivGraph2"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGShadow AddDivLP MR30 DivDisplay")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(336, 764, True))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlDivGraph3() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            DivGraph3 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DivGraph3"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGShadow AddDivLP MR30 DivDisplay")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1100, 756, True))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlDivGraph4() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            DivGraph4 = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DivGraph4"
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "LGShadow AddDivLP MR30 DivDisplay")
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1856, 693, True))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlDivSummary() As HtmlGenericControl
            Dim ctrl As HtmlGenericControl = New HtmlGenericControl("div")
            DivSummary = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "DivSummary"
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "                            <div class='SummaryMain'>                                         " & vbCrLf & "                        " & vbTab & " " & vbCrLf & "                            </div>            " & vbCrLf & "                     "))
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlhidSelectedDate() As HtmlInputHidden
            Dim ctrl As HtmlInputHidden = New HtmlInputHidden()
            hidSelectedDate = ctrl
            ctrl.TemplateControl = Me
            ctrl.ID = "hidSelectedDate"
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlTempButton() As Button
            Dim ctrl As Button = New Button()
            TempButton = ctrl
            ctrl.TemplateControl = Me
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "TempButton"
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "display:none;")
            AddHandler ctrl.Click, AddressOf Me.TempButton_Click
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control2(ByVal __ctrl As Control)
            Dim graph2 As HtmlGenericControl = __BuildControlDivGraph2()
            Dim graph3, graph4, summary As HtmlGenericControl
            Dim selectedDate As HtmlInputHidden
            Dim tempBtn As Button
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(graph2)
            graph3 = __BuildControlDivGraph3()
            parser.AddParsedSubObject(graph3)
            graph4 = __BuildControlDivGraph4()
            parser.AddParsedSubObject(graph4)
            summary = __BuildControlDivSummary()
            parser.AddParsedSubObject(summary)
            selectedDate = __BuildControlhidSelectedDate()
            parser.AddParsedSubObject(selectedDate)
            tempBtn = __BuildControlTempButton()
            parser.AddParsedSubObject(tempBtn)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __Render__control2))
        End Sub

        Private Sub __Render__control2(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            Me.WriteUTF8ResourceString(__w, 2549, 1030, True)
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf & vbCrLf & "                        ")
            parameterContainer.Controls(1).RenderControl(__w)
            __w.Write(vbCrLf & vbCrLf & "                        ")
            parameterContainer.Controls(2).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 3579, 1176, True)
            __w.Write(DateTime.Today.ToString("dd/MM/yyyy"))
            Me.WriteUTF8ResourceString(__w, 4755, 300, True)
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write(vbCrLf & "               </div>" & vbCrLf & "                     " & vbCrLf & vbCrLf & "                ")
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write(vbCrLf & "                ")
            parameterContainer.Controls(5).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 5055, 2438, True)
            __w.Write(DateTime.Today.ToString("dd MMM yyyy"))
            __w.Write("');" & vbCrLf & vbCrLf & "            $('#txtSelectedDate').val('")
            __w.Write(DateTime.Today.ToString("dd-MM-yyyy"))
            Me.WriteUTF8ResourceString(__w, 7493, 12371, True)
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlBody() As UpdatePanel
            Dim ctrl As UpdatePanel = New UpdatePanel()
            Body = ctrl
            ctrl.TemplateControl = Me
            ctrl.ContentTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control2))
            ctrl.ID = "Body"
            Return ctrl
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlContent2(ByVal __ctrl As Control)
            Dim bodyPanel As UpdatePanel
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            bodyPanel = __BuildControlBody()
            parser.AddParsedSubObject(bodyPanel)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As lp_lpdashboard_aspx)
            __ctrl.MasterPageFile = "~/LP/LabPortal.master"
            InitializeCulture()
            AddContentTemplate("head", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1578692305
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
