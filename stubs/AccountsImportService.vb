' Stand-in for the accounts-import web service, which belongs to another program (the server that
' owns the accounts) and isn't rebuilt here. Served at services.aspx: a posted XML document gets an
' XmlAccountsImporter_Response with no exception; a body that isn't XML gets an HTTP error with the
' parser's message.
Public Class AccountsImportService
    Implements IHttpHandler

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Try
            Dim doc As New XmlDocument
            doc.Load(context.Request.InputStream)
        Catch ex As XmlException
            context.Response.StatusCode = 400
            context.Response.ContentType = "text/plain"
            context.Response.Write(ex.Message)
            Return
        End Try
        Dim rsp As New AutoprovLibs.v2.Structures.XmlAccountsImporter_Response With {.Exceptions = New List(Of AutoprovLibs.v2.Structures.XmlAccountsImporter_Response.Exception)}
        context.Response.ContentType = "text/xml"
        context.Response.Write(HelpersObnorelPublic.Data.GenericToXML(rsp, "").OuterXml)
    End Sub

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property
End Class
