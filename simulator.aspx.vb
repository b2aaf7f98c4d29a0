Imports System.Web
Imports System.Web.Services
Imports System.IO
Imports System.Web.HttpContext
Imports System.IO.Compression

Public Class simulator
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Same local-only diagnostic as in sendAccounts. It writes ahead of the page output.
    ''' </summary>
    Private Sub simulator_Init(sender As Object, e As EventArgs) Handles Me.Init
        If Request.QueryString("do") = "get_serv_vars" AndAlso Request.IsLocal Then

            Response.Write(HelpersObnorelPublic.HTTP.GetServerVariables(HelpersObnorelPublic.HTTP.ServerVariablesOutputFormat.Html))
        End If


    End Sub

    ''' <summary>
    ''' Passes each non-empty uploaded file to RequestSoftphone, one request per file.
    ''' </summary>
    Protected Sub btn_request_Click(sender As Object, e As EventArgs) Handles btn_request.Click

        Dim uploadFileCollection As HttpFileCollection = Me.Request.Files

        For Each uploadedFile As String In uploadFileCollection.AllKeys

            If uploadFileCollection(uploadedFile).ContentLength > 0 Then     'esta posteando realmente un archivo
                Dim fileLength As Integer = uploadFileCollection(uploadedFile).ContentLength

                Dim uploadStream As Stream = uploadFileCollection(uploadedFile).InputStream
                Dim xmlBytes As Byte() = HelpersObnorelPublic.InOut.StreamToByteArray(uploadStream, fileLength)
                RequestSoftphone(xmlBytes)
            End If
        Next
    End Sub

    Public Function AcceptAllCertifications(ByVal sender As Object, ByVal certification As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        ' Accepts a certificate only when default validation found no policy errors.
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Rejects null or empty input and posts the bytes as XML to software.aspx in the same
    ''' directory. A non-empty binary reply replaces this page's output as a file download.
    ''' </summary>
    Private Sub RequestSoftphone(ByVal xmlBytes As Byte())

        If xmlBytes Is Nothing Then
            Response.Write("XML is null")
            Exit Sub
        End If

        If xmlBytes.Length = 0 Then
            Response.Write("XML is empty")
            Exit Sub
        End If

        Dim sbServiceURI As New System.Text.StringBuilder
        With Request.ServerVariables
            sbServiceURI.Append(IIf(.Item("HTTPS") = "on", "https://", "http://"))
            sbServiceURI.Append(IIf(.Item("LOCAL_ADDR") = "::1", "localhost", .Item("LOCAL_ADDR")))
            sbServiceURI.Append(.Item("PATH_INFO"))

            Dim serviceURI As String = sbServiceURI.ToString()
            ' For example, ".../app/simulator.aspx" becomes ".../app/software.aspx". Unlike
            ' SendRequest, no directory rename follows.
            serviceURI = serviceURI.Substring(0, serviceURI.LastIndexOf("/")) & "/software.aspx"


            ' This overwrites the application-wide callback that sendAccounts also sets.
            System.Net.ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf AcceptAllCertifications)
            Dim webRequest As System.Net.WebRequest = System.Net.WebRequest.Create(serviceURI)
            webRequest.Method = "POST"
            webRequest.ContentType = "application/xml"
            webRequest.ContentLength = xmlBytes.Length

            Dim newStream As Stream = webRequest.GetRequestStream()
            newStream.Write(xmlBytes, 0, xmlBytes.Length)
            newStream.Flush()
            newStream.Close()


            Dim webResponse As System.Net.WebResponse = Nothing
            Try
                webResponse = webRequest.GetResponse()
            Catch ex As System.Net.WebException
                ' After a WebException only its message is written. webResponse stays Nothing, so
                ' the next line exits.
                Response.Write(ex.Message)
            End Try

            If webResponse Is Nothing Then Exit Sub
            Dim newStreamResponse As Stream = webResponse.GetResponseStream()
            Dim reader As BinaryReader = New BinaryReader(newStreamResponse)
            Try
                Dim fileLength As Integer = Convert.ToInt32(webResponse.ContentLength)
                Dim content As Byte() = reader.ReadBytes(fileLength)

                ' Default download name, used when the reply carries no usable content-disposition
                ' filename.
                Dim filename As String = "NinjaEnt.exe"
                Dim headers As System.Net.WebHeaderCollection = webResponse.Headers
                If headers IsNot Nothing Then
                    Dim contentDisposition As String = headers.Get("content-disposition")
                    If contentDisposition IsNot Nothing AndAlso contentDisposition.Length > 0 Then
                        ' Takes the text after the first "filename=". For example,
                        ' "attachment;filename=setup.exe" yields "setup.exe"; any quotes around
                        ' the name are kept.
                        Dim splitContentDisposition As String() = contentDisposition.Split(New String() {"filename="}, StringSplitOptions.None)
                        If splitContentDisposition.Length > 1 Then
                            filename = splitContentDisposition(1)
                        End If
                    End If
                End If

                ' With an empty body nothing is written here, and the page renders normally.
                If content.Length > 0 Then

                    With Response
                        ' Clear discards page output buffered so far, including any diagnostic
                        ' text, so only the file bytes are sent.
                        .Clear()
                        .ClearHeaders()
                        .Charset = "utf-8"
                        .Expires = 0
                        .ContentType = webResponse.ContentType
                        .BinaryWrite(content)

                        ' Headers can still be added after BinaryWrite as long as nothing has been
                        ' flushed; Flush then sends headers and body together.
                        .AddHeader("content-length", Convert.ToString(webResponse.ContentLength))
                        .AddHeader("content-disposition", "attachment;filename=" + filename)
                        .AddHeader("content-description", "File Transfer")
                        .AddHeader("content-transfer-encoding", "binary")
                        .AddHeader("expires", "0")
                        .Flush()
                        ' Close ends the connection, so no page markup follows the file.
                        .Close()
                    End With
                End If
            Finally
                ' The reader, stream and response are closed even if reading or writing throws.
                reader.Close()
                newStreamResponse.Close()
                webResponse.Close()
            End Try

        End With


    End Sub

End Class
