Imports System.IO
Imports AutoprovLibs.Sandbox.MiaProvisioing

''' <summary>
''' The partner's side of handler_mia_autoprov.ashx: it posts the SIP account of its text boxes to
''' the handler with its own query string, and shows what was sent and what came back.
''' </summary>
Public Class sandbox_tests_partner_mia_provioning
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Shows each query-string pair HTML-encoded. btn_do_Click passes the same query string on
    ''' unchanged to the handler.
    ''' </summary>
    Private Sub sandbox_tests_partner_mia_provioning_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim sb As New Text.StringBuilder
        For Each key As String In Request.QueryString.AllKeys
            sb.AppendFormat("<div>{0} = {1}</div>", Server.HtmlEncode(key), Server.HtmlEncode(Request.QueryString(key)))
        Next
        div_qsParams.InnerHtml = sb.ToString()
    End Sub

    Private Sub btn_do_Click(sender As Object, e As EventArgs) Handles btn_do.Click
        Try
            Dim req As New HandlerRequest
            ' Only the SIP account is filled here, so License stays Nothing and serializes as
            ' null.
            req.SipAccount = New HandlerRequest.c_SipAccount With {
                .UniqueIDOfAccount = tbox_UniqueIDOfAccount.Text,
                .Registrar = tbox_Registrar.Text,
                .Realm = tbox_Realm.Text,
                .UserName = tbox_UserName.Text,
                .Password = tbox_Password.Text,
                .AuthUSer = tbox_AuthUSer.Text,
                .INTEGERUsername = tbox_INTEGERUsername.Text,
                .INTEGERPassword = tbox_INTEGERPassword.Text,
                .INTEGERArchiveURL = tbox_INTEGERArchiveURL.Text,
                .DisableVideo = tbox_DisableVideo.Text,
                .SocketType = tbox_SocketType.Text,
                .SIPPort = tbox_SIPPort.Text,
                .RegisterExpires = tbox_RegisterExpires.Text,
                .DNSServer = tbox_DNSServer.Text,
                .Anonymous = tbox_Anonymous.Text,
                .DTMFInbandOutband = tbox_DTMFInbandOutband.Text,
                .UseExternalIP = tbox_UseExternalIP.Text
            }
            ' JavaScriptSerializer writes public properties by name, so the JSON keys are License
            ' and SipAccount, with the member names of c_SipAccount inside.
            Dim json As String = New Script.Serialization.JavaScriptSerializer().Serialize(req)
            AddLog("sent", json)

            ' The handler URL-decodes the body as UTF-8.
            Dim body As Byte() = Text.Encoding.UTF8.GetBytes(HttpUtility.UrlEncode(json, Text.Encoding.UTF8))
            ' Request.Url.Query keeps its leading "?", so the handler receives the same
            ' schemeguid, phoneid and other parameters as this page.
            Dim webRequest As System.Net.WebRequest = System.Net.WebRequest.Create(dev_xmlAccountsImporter_sendAccounts.GetApplicationRootAbsolutePath() & "handler_mia_autoprov.ashx" & Request.Url.Query)
            webRequest.Method = "POST"
            webRequest.ContentType = "text/plain"
            ' The length is the byte count of the encoded body, and it is set before the request
            ' stream is opened.
            webRequest.ContentLength = body.Length
            Using newStream As Stream = webRequest.GetRequestStream()
                newStream.Write(body, 0, body.Length)
            End Using

            Dim xml As String
            ' GetResponse throws a WebException for an error status, which the Catch below shows
            ' like any other failure.
            Using webResponse As System.Net.WebResponse = webRequest.GetResponse(), reader As New StreamReader(webResponse.GetResponseStream())
                xml = reader.ReadToEnd()
            End Using
            AddLog("received", xml)
            ' URL-encoded as the handler's body is, so that the next postback passes request validation.
            hid_xml.Value = HttpUtility.UrlEncode(xml, Text.Encoding.UTF8)
        Catch ex As Exception
            ' The message is HTML-encoded before it goes into the markup.
            div_exception.InnerHtml = String.Format("<div></div><div><div><div>Exception</div><div>{0}</div></div></div>", Server.HtmlEncode(ex.Message))
        End Try
    End Sub

    Private Sub AddLog(caption As String, content As String)
        ' Only the content is HTML-encoded, so the XML shows as text. Entries appear in the order
        ' they were added, with sent before received.
        div_logs.Controls.Add(New LiteralControl(String.Format("<div><div>{0}</div><div>{1}</div></div>", caption, Server.HtmlEncode(content))))
    End Sub

End Class
