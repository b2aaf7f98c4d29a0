Imports System.Data.Common
Imports System.Net
Imports System.Text.RegularExpressions

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The running site over HTTP, and its database, for the tests.
''' </summary>
Public Module Site
    ''' <summary>
    ''' Two folders above the test binaries is the site's root, where web.config and App_Data are
    ''' found.
    ''' </summary>
    Public ReadOnly Root As String = FindRoot()
    Public Const BaseUrl As String = "http://127.0.0.1/"

    Private Function FindRoot() As String
        Dim dir As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", ".."))
        ' The site's classes, called in this process, open the same database.
        AppDomain.CurrentDomain.SetData("DataDirectory", Path.Combine(dir, "App_Data"))
        Return dir
    End Function

    Public Sub Exec(sql As String, ParamArray values As Object())
        Dim factory As DbProviderFactory = DbProviderFactories.GetFactory("Mono.Data.Sqlite")
        Using conn As DbConnection = factory.CreateConnection()
            conn.ConnectionString = "Data Source=" & Path.Combine(Root, "App_Data", "autoprov.db")
            conn.Open()
            Using cmd As DbCommand = conn.CreateCommand()
                cmd.CommandText = sql
                For i As Integer = 0 To values.Length - 1
                    Dim p As DbParameter = cmd.CreateParameter()
                    p.ParameterName = "@p" & i
                    p.Value = values(i)
                    cmd.Parameters.Add(p)
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' 32 hex digits without hyphens. Postback also uses one as a multipart boundary.
    ''' </summary>
    Public Function NewId() As String
        Return Guid.NewGuid().ToString("N")
    End Function

    Public Class Answer
        Public Status As Integer
        Public Headers As WebHeaderCollection
        Public Body As Byte()

        Public ReadOnly Property Text As String
            Get
                ' Always decodes as UTF-8, whatever charset the response declares.
                Return Encoding.UTF8.GetString(Body)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Sends a POST only when a body is given; otherwise the request stays a GET. The content type
    ''' applies only to a POST.
    ''' </summary>
    Public Function Send(address As String, Optional body As Byte() = Nothing, Optional contentType As String = "application/xml") As Answer
        Dim request As HttpWebRequest = WebRequest.Create(BaseUrl & address)
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = contentType
            Using stream As Stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
        End If
        Dim response As HttpWebResponse
        Try
            response = request.GetResponse()
        Catch ex As WebException When ex.Response IsNot Nothing
            response = ex.Response
        End Try
        Using ms As New MemoryStream
            response.GetResponseStream().CopyTo(ms)
            response.Close()
            ' Status and Headers are read after Close; both were taken when the response arrived.
            Return New Answer With {.Status = response.StatusCode, .Headers = response.Headers, .Body = ms.ToArray()}
        End Using
    End Function

    ''' <summary>
    ''' Gets the page, then posts its form back with the fields given and, where fileField is
    ''' given, a file upload.
    ''' </summary>
    Public Function Postback(address As String, fields As Dictionary(Of String, String), Optional fileField As String = Nothing, Optional file As Byte() = Nothing) As Answer
        ' The GET fetches __VIEWSTATE and __EVENTVALIDATION, which a WebForms postback must
        ' return. The regex needs name, id and value in exactly that order. Found values are
        ' written into the caller's dictionary, so a reused dictionary gets fresh ones on every
        ' call.
        Dim page As String = Send(address).Text
        For Each name As String In {"__VIEWSTATE", "__EVENTVALIDATION"}
            Dim m As Match = Regex.Match(page, String.Format("name=""{0}"" id=""{0}"" value=""([^""]*)""", name))
            If m.Success Then fields(name) = m.Groups(1).Value
        Next
        If fileField Is Nothing Then
            ' Only the values are escaped; keys are sent as given.
            Dim form As String = String.Join("&", fields.Select(Function(f) f.Key & "=" & Uri.EscapeDataString(f.Value)))
            Return Send(address, Encoding.UTF8.GetBytes(form), "application/x-www-form-urlencoded")
        End If
        Dim boundary As String = NewId()
        Dim body As New MemoryStream
        Dim write As Action(Of String) = Sub(s) body.Write(Encoding.UTF8.GetBytes(s), 0, Encoding.UTF8.GetByteCount(s))
        For Each f As KeyValuePair(Of String, String) In fields
            write(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""{1}{1}{3}{1}", boundary, vbCrLf, f.Key, f.Value))
        Next
        ' The file goes last, under the given field name, as upload.xml with content type
        ' text/xml.
        write(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""; filename=""upload.xml""{1}Content-Type: text/xml{1}{1}", boundary, vbCrLf, fileField))
        body.Write(file, 0, file.Length)
        ' The CRLF ends the file's content before the closing boundary.
        write(String.Format("{1}--{0}--{1}", boundary, vbCrLf))
        Return Send(address, body.ToArray(), "multipart/form-data; boundary=" & boundary)
    End Function
End Module
