' Sends the App_Data file temp_params2.xml to the client as a download named data.xml, reading it
' again on every request.
Imports System.Web
Imports System.Web.Services
Imports System.Web.SessionState
Imports HelpersObnorelPublic.InOut
Imports HelpersObnorelPublic.HTTP

Public Class datasource
    Implements System.Web.IHttpHandler, IRequiresSessionState

    Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim filePath As String = System.IO.Path.Combine(context.Request.PhysicalApplicationPath, "App_Data\temp_params2.xml")
        Dim fileBytes() As Byte
        Dim errorMsg As String = ""
        fileBytes = FileToByteArray(errorMsg, filePath)
        ' The read reports failure through errorMsg, so any non-empty message becomes an HTTP 500
        ' before anything is written.
        If errorMsg > "" Then Throw New HttpException(500, errorMsg)

        ResponseBYTE(fileBytes, "data.xml", ResponseType.FileAttachment, System.Text.Encoding.UTF8)


    End Sub


    ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            ' False makes ASP.NET create a new handler instance for each request.
            Return False
        End Get
    End Property

End Class
