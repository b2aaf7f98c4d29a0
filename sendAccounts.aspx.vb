Imports System.Web
Imports System.Web.Services
Imports System.IO
Imports System.Web.HttpContext
Imports System.IO.Compression

Public Class dev_xmlAccountsImporter_sendAccounts
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Diagnostics that answer only local requests (Request.IsLocal). Both checks are independent,
    ''' and they write straight to the response before rendering, so their output comes ahead of the
    ''' page HTML.
    ''' </summary>
    Private Sub dev_xmlAccountsImporter_sendAccounts_Init(sender As Object, e As EventArgs) Handles Me.Init
        If Request.QueryString("do") = "get_serv_vars" AndAlso Request.IsLocal Then

            Response.Write(HelpersObnorelPublic.HTTP.GetServerVariables(HelpersObnorelPublic.HTTP.ServerVariablesOutputFormat.Html))
        End If

        ' Echoes each stage of the same URI derivation SendRequest performs, so the target address
        ' can be checked without sending anything.
        If Request.QueryString("do") = "get_path" AndAlso Request.IsLocal Then

            Dim sbServiceURI As New System.Text.StringBuilder
            With Request.ServerVariables
                sbServiceURI.Append(IIf(.Item("HTTPS") = "on", "https://", "http://"))
                ' A bare "::1" cannot sit in a URL host without brackets, so the IPv6 loopback is
                ' written as localhost.
                sbServiceURI.Append(IIf(.Item("LOCAL_ADDR") = "::1", "localhost", .Item("LOCAL_ADDR")))
                sbServiceURI.Append(.Item("PATH_INFO"))
                Response.Write("serviceURI: " & sbServiceURI.ToString() & "<br>")

                Dim serviceURI As String = sbServiceURI.ToString()
                serviceURI = serviceURI.Substring(0, serviceURI.LastIndexOf("/")) & "/services.aspx?import_crm_accounts"
                Response.Write("serviceURI: " & serviceURI & "<br>")

                'el webservice está en un directorio con nombre dev_ninjaautoprovwebservice
                serviceURI = Replace(serviceURI, "ninjaautoprovwebservice", "ninjaautoprov", Compare:=CompareMethod.Text)
                Response.Write("serviceURI: " & serviceURI & "<br>")

            End With
        End If

    End Sub

    Public Shared Function GetApplicationRootAbsolutePath() As String
        Return HttpContext.Current.Request.Url.GetLeftPart(UriPartial.Authority) + System.Web.VirtualPathUtility.ToAbsolute("~/")
    End Function

    ''' <summary>
    ''' Sends each uploaded file as its own request. Zero-length entries, such as an empty file
    ''' input, are skipped. Each call overwrites lit_xml, so only the last file's result stays on
    ''' the page.
    ''' </summary>
    Private Sub btn_send_Click(sender As Object, e As EventArgs) Handles btn_send.Click
        Dim uploadFileCollection As HttpFileCollection = Me.Request.Files

        For Each uploadedFile As String In uploadFileCollection.AllKeys

            If uploadFileCollection(uploadedFile).ContentLength > 0 Then     'esta posteando realmente un archivo
                Dim fileLength As Integer = uploadFileCollection(uploadedFile).ContentLength

                Dim uploadStream As Stream = uploadFileCollection(uploadedFile).InputStream
                Dim bytesFile As Byte() = HelpersObnorelPublic.InOut.StreamToByteArray(uploadStream, fileLength)
                SendRequest(bytesFile)
            End If
        Next
    End Sub

    Public Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        ' Returns True only when there are no SSL policy errors, so the callback accepts exactly
        ' the certificates that default validation accepts.
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Forwards the raw bytes as an application/xml POST to the service page. The XML reply, or a
    ''' locally built error response, is then indented, HTML-encoded and shown in lit_xml.
    ''' </summary>
    Private Sub SendRequest(ByVal xmlBytes As Byte())

        Dim sbServiceURI As New System.Text.StringBuilder
        With Request.ServerVariables
            sbServiceURI.Append(IIf(.Item("HTTPS") = "on", "https://", "http://"))
            sbServiceURI.Append(IIf(.Item("LOCAL_ADDR") = "::1", "localhost", .Item("LOCAL_ADDR")))
            sbServiceURI.Append(.Item("PATH_INFO"))

            Dim serviceURI As String = sbServiceURI.ToString()
            serviceURI = serviceURI.Substring(0, serviceURI.LastIndexOf("/")) & "/services.aspx?import_crm_accounts"


            'el webservice está en un directorio con nombre dev_ninjaautoprovwebservice
            serviceURI = Replace(serviceURI, "ninjaautoprovwebservice", "ninjaautoprov", Compare:=CompareMethod.Text)

            ' ServicePointManager holds this callback for the whole application domain. The
            ' assignment replaces any earlier one, including the one simulator sets.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)
            Dim webRequest As System.Net.WebRequest = System.Net.WebRequest.Create(serviceURI)
            webRequest.Method = "POST"
            webRequest.ContentType = "application/xml"
            ' ContentLength must be set before GetRequestStream, because the declared length has
            ' to match the bytes written.
            webRequest.ContentLength = xmlBytes.Length

            Dim newStream As Stream = webRequest.GetRequestStream()
            newStream.Write(xmlBytes, 0, xmlBytes.Length)
            newStream.Flush()
            newStream.Close()

            Dim xDoc As New Xml.XmlDocument
            Dim webResponse As System.Net.WebResponse = Nothing
            Try
                webResponse = webRequest.GetResponse()
            Catch ex As System.Net.WebException
                Dim err_msg = ""
                Dim webex As Exception = ex
                ' Walks the InnerException chain and keeps the last message seen. For a
                ' WebException that wraps a socket error, the socket error's message is what gets
                ' shown.
                While webex IsNot Nothing
                    err_msg = webex.Message
                    webex = webex.InnerException
                End While

                ' Wraps the message in a response object holding one generic exception. It is
                ' serialized to XML so that a failure goes through the same indent-and-encode
                ' display path as a normal reply.
                Dim rsp As New AutoprovLibs.v2.Structures.XmlAccountsImporter_Response
                rsp.Exceptions = New List(Of AutoprovLibs.v2.Structures.XmlAccountsImporter_Response.Exception)
                rsp.Exceptions.Add(New AutoprovLibs.v2.Structures.XmlAccountsImporter_Response.Exception With {.ExceptionType = AutoprovLibs.v2.Structures.XmlAccountsImporter_Response.ExType.Genric, .ExceptionMessage = err_msg})
                Dim xdoc_error As Xml.XmlDocument = HelpersObnorelPublic.Data.GenericToXML(Of AutoprovLibs.v2.Structures.XmlAccountsImporter_Response)(rsp, "")
                xDoc.LoadXml(xdoc_error.OuterXml)

                lit_xml.Text = Server.HtmlEncode(HelpersObnorelPublic.XML.Converts.IndentXML(xDoc))
                Return
            End Try

            ' GetResponse either returns or throws, and the throw path already returned, so this
            ' guards only a Nothing result.
            If webResponse Is Nothing Then
                Exit Sub
            End If

            Dim newStreamResponse As Stream = webResponse.GetResponseStream()
            Dim reader As BinaryReader = New BinaryReader(newStreamResponse)
            ' Reads exactly the number of bytes declared in the response's Content-Length header.
            Dim fileLength As Integer = Convert.ToInt32(webResponse.ContentLength)
            Dim data As Byte() = reader.ReadBytes(fileLength)
            reader.Close()
            newStreamResponse.Close()
            webResponse.Close()

            Dim sOutput As String = HelpersObnorelPublic.InOut.ByteArrayToString(data)

            ' A reply that is not well-formed XML raises XmlException here.
            xDoc.LoadXml(sOutput)
            ' HtmlEncode makes the tags display as text inside the pre instead of being parsed as
            ' markup.
            lit_xml.Text = Server.HtmlEncode(HelpersObnorelPublic.XML.Converts.IndentXML(xDoc))


        End With


    End Sub


End Class
