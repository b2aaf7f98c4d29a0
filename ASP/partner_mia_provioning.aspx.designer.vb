Option Strict On
Option Explicit On

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class sandbox_tests_partner_mia_provioning_aspx
        Inherits Global.sandbox_tests_partner_mia_provioning
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object
        Private Shared __PageInspector_SetTraceDataMethod As System.Reflection.MethodInfo = __PageInspector_LoadHelper("SetTraceData")

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/sandbox/tests/partner_mia_provioning.aspx"
            If Not __initialized Then
                Dim dependencies As String() = New String(1) {}
                dependencies(0) = "~/sandbox/tests/partner_mia_provioning.aspx"
                dependencies(1) = "~/sandbox/tests/partner_mia_provioning.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Shared Function __PageInspector_LoadHelper(helperName As String) As System.Reflection.MethodInfo
            Dim helperType As System.Type = System.Type.GetType("Microsoft.WebTools.BrowserLink.Runtime.WebForms.TraceHelpers, Microsoft.WebTools.BrowserLink.Tracing, Version=16.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
            If helperType IsNot Nothing Then
                Return helperType.GetMethod(helperName)
            Else
                Return Nothing
            End If
        End Function

        Private Sub __PageInspector_SetTraceData(parameters As Object())
            If __PageInspector_SetTraceDataMethod IsNot Nothing Then
                __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
            End If
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 139, 68, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As System.Web.UI.HtmlControls.HtmlTitle
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlTitle()
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 234, 15, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf &
                "    <style>" & vbCrLf &
                "        body, table { font:12px tahoma; }" & vbCrLf &
                "        .div_blocks, .div_logs { display:inline-block; vertical-align:top; margin:10px; }" & vbCrLf &
                "        .div_logs > div { display:table-row; }" & vbCrLf &
                "        .div_logs > div > div { display:table-cell; padding:0 5px; }" & vbCrLf &
                "        .properties_block { display:table; border:solid 1px silver; border-radius:5px; padding:5px; margin:5px; }" & vbCrLf &
                "        .properties_block > div { display:table-row; }" & vbCrLf &
                "        .properties_block > div > div { display:table-cell; }" & vbCrLf &
                "        #btn_do { padding:10px; background:dodgerblue; color:white; border:solid 1px darkblue; margin: 5px; width: calc(100% - 10px); cursor:pointer; }" & vbCrLf &
                vbCrLf &
                "        .div_exception > div:first-child { position:fixed; top:0; left:0; width:100%; height:100%; background:black; opacity:.3; z-index:100 }" & vbCrLf &
                "        .div_exception > div:last-child { position:absolute; top:50%; left:50%; transform:translate(-50%, -50%); border:solid 1px firebrick; background-color:moccasin; padding:30px; z-index:101; border-radius:7px; }" & vbCrLf &
                "        .div_exception > div:last-child > div > div { display:table-cell; padding:3px; }" & vbCrLf &
                "        .div_exception > div:last-child > div > div:first-child { color:firebrick; }" & vbCrLf &
                "    </style>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 249, 1207, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As System.Web.UI.HtmlControls.HtmlHead
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlHead("head")
            Dim title As System.Web.UI.HtmlControls.HtmlTitle = __BuildControl__control4()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(title)
            parser.AddParsedSubObject(__BuildControl__control5())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 207, 1256, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1463, 14, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1509, 10, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhid_xml() As System.Web.UI.WebControls.HiddenField
            Dim ctrl As New System.Web.UI.WebControls.HiddenField()
            hid_xml = ctrl
            ctrl.ID = "hid_xml"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1519, 47, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1566, 10, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_exception() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            div_exception = ctrl
            ctrl.ID = "div_exception"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_exception")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1576, 67, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control9() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf &
                "        <div class=""div_blocks"">" & vbCrLf &
                "            <div class=""div_sipAccount properties_block"">" & vbCrLf &
                "                <div><div>UniqueIDOfAccount</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1643, 149, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_UniqueIDOfAccount() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_UniqueIDOfAccount = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_UniqueIDOfAccount"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1792, 58, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control10() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>Registrar</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1850, 60, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_Registrar() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_Registrar = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_Registrar"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1910, 50, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>Realm</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1960, 56, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_Realm() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_Realm = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_Realm"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2016, 46, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control12() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>UserName</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2062, 59, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_UserName() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_UserName = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_UserName"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2121, 49, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control13() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>Password</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2170, 59, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_Password() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_Password = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_Password"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2229, 49, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control14() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>AuthUSer</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2278, 59, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_AuthUSer() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_AuthUSer = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_AuthUSer"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2337, 49, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control15() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>INTEGERUsername</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2386, 66, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_INTEGERUsername() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_INTEGERUsername = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_INTEGERUsername"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2452, 56, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control16() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>INTEGERPassword</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2508, 66, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_INTEGERPassword() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_INTEGERPassword = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_INTEGERPassword"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2574, 56, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control17() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>INTEGERArchiveURL</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2630, 68, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_INTEGERArchiveURL() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_INTEGERArchiveURL = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_INTEGERArchiveURL"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2698, 58, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control18() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>DisableVideo</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2756, 63, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_DisableVideo() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_DisableVideo = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_DisableVideo"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2819, 53, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control19() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>SocketType</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2872, 61, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_SocketType() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_SocketType = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_SocketType"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2933, 51, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control20() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>SIPPort</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 2984, 58, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_SIPPort() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_SIPPort = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_SIPPort"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3042, 48, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control21() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>RegisterExpires</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3090, 66, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_RegisterExpires() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_RegisterExpires = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_RegisterExpires"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3156, 56, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control22() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>DNSServer</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3212, 60, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_DNSServer() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_DNSServer = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_DNSServer"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3272, 50, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control23() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>Anonymous</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3322, 60, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_Anonymous() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_Anonymous = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_Anonymous"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3382, 50, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control24() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>DTMFInbandOutband</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3432, 68, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_DTMFInbandOutband() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_DTMFInbandOutband = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_DTMFInbandOutband"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3500, 58, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control25() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf & "                <div><div>UseExternalIP</div><div>")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3558, 64, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControltbox_UseExternalIP() As System.Web.UI.WebControls.TextBox
            Dim ctrl As New System.Web.UI.WebControls.TextBox()
            tbox_UseExternalIP = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "tbox_UseExternalIP"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3622, 54, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control26() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl("</div></div>" & vbCrLf &
                "            </div>" & vbCrLf &
                "            <div>" & vbCrLf &
                "                ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3676, 69, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtn_do() As System.Web.UI.WebControls.Button
            Dim ctrl As New System.Web.UI.WebControls.Button()
            btn_do = ctrl
            ctrl.ApplyStyleSheetSkin(Me)
            ctrl.ID = "btn_do"
            ctrl.Text = "Send configuration to Mia SDK"
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3745, 78, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control27() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "            </div>" & vbCrLf & "            ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3823, 34, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_qsParams() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            div_qsParams = ctrl
            ctrl.ID = "div_qsParams"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_qsParams")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3857, 65, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control28() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3922, 26, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControldiv_logs() As System.Web.UI.HtmlControls.HtmlGenericControl
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlGenericControl("div")
            div_logs = ctrl
            ctrl.ID = "div_logs"
            CType(ctrl, System.Web.UI.IAttributeAccessor).SetAttribute("class", "div_logs")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 3948, 57, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control29() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "    ")
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4005, 6, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As System.Web.UI.HtmlControls.HtmlForm
            Dim ctrl As New System.Web.UI.HtmlControls.HtmlForm()
            form1 = ctrl
            ctrl.ID = "form1"
            Dim firstLiteral As System.Web.UI.LiteralControl = __BuildControl__control7()
            Dim parser As System.Web.UI.IParserAccessor = ctrl
            parser.AddParsedSubObject(firstLiteral)
            parser.AddParsedSubObject(__BuildControlhid_xml())
            parser.AddParsedSubObject(__BuildControl__control8())
            parser.AddParsedSubObject(__BuildControldiv_exception())
            parser.AddParsedSubObject(__BuildControl__control9())
            parser.AddParsedSubObject(__BuildControltbox_UniqueIDOfAccount())
            parser.AddParsedSubObject(__BuildControl__control10())
            parser.AddParsedSubObject(__BuildControltbox_Registrar())
            parser.AddParsedSubObject(__BuildControl__control11())
            parser.AddParsedSubObject(__BuildControltbox_Realm())
            parser.AddParsedSubObject(__BuildControl__control12())
            parser.AddParsedSubObject(__BuildControltbox_UserName())
            parser.AddParsedSubObject(__BuildControl__control13())
            parser.AddParsedSubObject(__BuildControltbox_Password())
            parser.AddParsedSubObject(__BuildControl__control14())
            parser.AddParsedSubObject(__BuildControltbox_AuthUSer())
            parser.AddParsedSubObject(__BuildControl__control15())
            parser.AddParsedSubObject(__BuildControltbox_INTEGERUsername())
            parser.AddParsedSubObject(__BuildControl__control16())
            parser.AddParsedSubObject(__BuildControltbox_INTEGERPassword())
            parser.AddParsedSubObject(__BuildControl__control17())
            parser.AddParsedSubObject(__BuildControltbox_INTEGERArchiveURL())
            parser.AddParsedSubObject(__BuildControl__control18())
            parser.AddParsedSubObject(__BuildControltbox_DisableVideo())
            parser.AddParsedSubObject(__BuildControl__control19())
            parser.AddParsedSubObject(__BuildControltbox_SocketType())
            parser.AddParsedSubObject(__BuildControl__control20())
            parser.AddParsedSubObject(__BuildControltbox_SIPPort())
            parser.AddParsedSubObject(__BuildControl__control21())
            parser.AddParsedSubObject(__BuildControltbox_RegisterExpires())
            parser.AddParsedSubObject(__BuildControl__control22())
            parser.AddParsedSubObject(__BuildControltbox_DNSServer())
            parser.AddParsedSubObject(__BuildControl__control23())
            parser.AddParsedSubObject(__BuildControltbox_Anonymous())
            parser.AddParsedSubObject(__BuildControl__control24())
            parser.AddParsedSubObject(__BuildControltbox_DTMFInbandOutband())
            parser.AddParsedSubObject(__BuildControl__control25())
            parser.AddParsedSubObject(__BuildControltbox_UseExternalIP())
            parser.AddParsedSubObject(__BuildControl__control26())
            parser.AddParsedSubObject(__BuildControlbtn_do())
            parser.AddParsedSubObject(__BuildControl__control27())
            parser.AddParsedSubObject(__BuildControldiv_qsParams())
            parser.AddParsedSubObject(__BuildControl__control28())
            parser.AddParsedSubObject(__BuildControldiv_logs())
            parser.AddParsedSubObject(__BuildControl__control29())
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 1477, 2541, False})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control30() As System.Web.UI.LiteralControl
            Dim ctrl As New System.Web.UI.LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
            Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 4018, 20, True})
            Return ctrl
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(__ctrl As sandbox_tests_partner_mia_provioning_aspx)
            InitializeCulture()
            Dim firstLiteral As System.Web.UI.LiteralControl = __BuildControl__control2()
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(firstLiteral)
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControlform1())
            parser.AddParsedSubObject(__BuildControl__control30())
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            AddWrappedFileDependencies(__fileDependencies)
            Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1299208747
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
