Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    ''' <summary>
    ''' Page class built from the markup. It only assembles the control tree; every event handler
    ''' lives in the code-behind base class it inherits.
    ''' </summary>
    Public Class sendaccounts_aspx
        Inherits Global.dev_xmlAccountsImporter_sendAccounts
        Implements System.Web.SessionState.IRequiresSessionState

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/sendAccounts.aspx"
            ' ScriptTimeout is in seconds. The large value keeps the synchronous service call made
            ' by SendRequest from being cut off by the execution timeout.
            Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                ' False turns off Page_ name auto-wiring, so only the Handles clauses in the
                ' code-behind attach the Init and Click handlers.
                Return False
            End Get
        End Property

        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree()
            ' Runs after the tree is built. From here on, reading form, query-string or cookie
            ' values that hold markup-like content raises HttpRequestValidationException, and that
            ' includes the "do" value the Init handler reads.
            Request.ValidateInput()
        End Sub

        Private Sub BuildControlTree()
            ' The culture is set before any control is created, so every parsed control sees it.
            InitializeCulture()
            Dim parser As IParserAccessor = Me
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim headParser As IParserAccessor = head
            ' An empty HtmlTitle still renders a title element in the head.
            headParser.AddParsedSubObject(New HtmlTitle())
            headParser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <script src=""jquery/jquery.js""></script>" & vbCrLf & "    <script src=""jquery/jquery.snippet.js""></script>" & vbCrLf & "    "))
            Dim link As New HtmlLink()
            link.Href = "jquery/jquery.snippet.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            headParser.AddParsedSubObject(link)
            Return head
        End Function

        Private Function BuildForm() As HtmlForm
            Dim form As New HtmlForm()
            ' Each control is stored in its base-class field before it is configured. That is how
            ' the Handles btn_send.Click clause and the writes to lit_xml in the code-behind reach
            ' these instances.
            form1 = form
            form.ID = "form1"
            Dim formParser As IParserAccessor = form

            formParser.AddParsedSubObject(New LiteralControl(vbCrLf & "        <div>" & vbCrLf & "            "))

            Dim upload As New FileUpload()
            file_upload = upload
            ' The skin is applied before the ID is set, in the same order the page parser uses.
            upload.ApplyStyleSheetSkin(Me)
            upload.ID = "file_upload"
            formParser.AddParsedSubObject(upload)

            formParser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))

            Dim button As New Button()
            btn_send = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_send"
            button.Text = "Send"
            formParser.AddParsedSubObject(button)

            formParser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "        <pre>" & vbCrLf & "            "))

            Dim xmlLiteral As New Literal()
            ' SendRequest puts already HTML-encoded XML here, so the XML renders as visible text
            ' inside the pre.
            lit_xml = xmlLiteral
            xmlLiteral.ID = "lit_xml"
            formParser.AddParsedSubObject(xmlLiteral)

            ' After the page loads, the snippet plugin highlights the pre's contents as XML. It
            ' depends on the jQuery scripts and stylesheet that BuildHead adds.
            formParser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </pre>" & vbCrLf & "        <script type=""text/javascript"">" & vbCrLf & "            $(function(){" & vbCrLf & "                $('pre').snippet('xml', { style: 'acid' })" & vbCrLf & "            });" & vbCrLf & "        </script>" & vbCrLf & "    "))

            Return form
        End Function

    End Class
End Namespace
