' Stand-in for the maker's helper library HelpersObnorelPublic, which can't be had: only the
' members that the site calls, written from their callers. SQL2 hands on to the ADO.NET provider
' that web.config's connection strings name (SQLite here).
Imports System.Data.Common
Imports System.IO

Namespace HelpersObnorelPublic

    Public Class SQL2
        Public Enum OrderBY
            ASCENDING
            DESCENDING
        End Enum

        Public Class DB_Connection
            Public Index As Integer
            Public ServerID As String
        End Class

        ''' <summary>
        ''' The connection at Session("SessDbConnectionIndex"), or the first one where the request
        ''' has no session.
        ''' </summary>
        Private Shared Function Query(sql As String, parameters As Object()) As DataTable
            Dim index As Integer = 0
            Dim context As HttpContext = HttpContext.Current
            If context IsNot Nothing AndAlso context.Session IsNot Nothing AndAlso context.Session("SessDbConnectionIndex") IsNot Nothing Then
                index = CInt(context.Session("SessDbConnectionIndex"))
            End If
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(index)
            Dim factory As DbProviderFactory = DbProviderFactories.GetFactory(settings.ProviderName)
            Using conn As DbConnection = factory.CreateConnection()
                conn.ConnectionString = settings.ConnectionString
                Using cmd As DbCommand = conn.CreateCommand()
                    cmd.CommandText = sql
                    For i As Integer = 0 To parameters.Length - 1
                        Dim p As DbParameter = cmd.CreateParameter()
                        p.ParameterName = "@p" & i
                        p.Value = parameters(i)
                        cmd.Parameters.Add(p)
                    Next
                    Dim adapter As DbDataAdapter = factory.CreateDataAdapter()
                    adapter.SelectCommand = cmd
                    Dim ret As New DataTable
                    adapter.Fill(ret)
                    Return ret
                End Using
            End Using
        End Function

        Public Shared Function SELECT_ROW_FROM_TABLE(dbTable As String, filter As String, firstRow As Boolean) As DataRow
            Dim dt As DataTable = Query(String.Format("SELECT * FROM {0} WHERE {1} LIMIT 1", dbTable, filter), New Object() {})
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        Public Shared Function SELECT_SCALAR_FROM_TABLE(dbTable As String, field As String, filter As String, type As Type) As Object
            Dim dt As DataTable = Query(String.Format("SELECT {0} FROM {1} WHERE {2} LIMIT 1", field, dbTable, filter), New Object() {})
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return Nothing
            Return Convert.ChangeType(dt.Rows(0)(0), type)
        End Function

        Public Shared Function SELECT_FROM_TABLE(dbTable As String, fields As String, orderByField As String, order As OrderBY, filter As String, top As Integer) As DataTable
            Dim sql As String = String.Format("SELECT {0} FROM {1} WHERE {2}", fields, dbTable, filter)
            If orderByField > "" Then sql &= String.Format(" ORDER BY {0} {1}", orderByField, If(order = OrderBY.ASCENDING, "ASC", "DESC"))
            If top > 0 Then sql &= " LIMIT " & top
            Return Query(sql, New Object() {})
        End Function

        ''' <summary>
        ''' Values for the filter go in as parameters @p0, @p1, ... in their order.
        ''' </summary>
        Public Shared Function SELECT_FROM_TABLE(dbTable As String, filter As String, orderByField As String, ParamArray parameters As Object()) As DataTable
            Dim sql As String = String.Format("SELECT * FROM {0} WHERE {1}", dbTable, filter)
            If orderByField > "" Then sql &= " ORDER BY " & orderByField
            Return Query(sql, parameters)
        End Function
    End Class

    Public Class InOut
        Public Shared Function FileToByteArray(ByRef errorMessage As String, filePath As String) As Byte()
            Try
                Return File.ReadAllBytes(filePath)
            Catch ex As Exception
                errorMessage = ex.Message
                Return Nothing
            End Try
        End Function

        Public Shared Function StreamToByteArray(stream As Stream, length As Integer) As Byte()
            Dim ret(length - 1) As Byte
            Dim read As Integer = 0
            While read < length
                Dim n As Integer = stream.Read(ret, read, length - read)
                If n = 0 Then Exit While
                read += n
            End While
            Return ret
        End Function

        Public Shared Function ByteArrayToString(bytes As Byte()) As String
            Return Text.Encoding.UTF8.GetString(bytes)
        End Function
    End Class

    Public Class HTTP
        Public Enum ResponseType
            FileAttachment
            Binary
            XML
        End Enum

        Public Enum ServerVariablesOutputFormat
            Html
        End Enum

        ''' <summary>
        ''' Writes the bytes as the whole response and ends the request, without throwing, so that
        ''' the callers' own Try blocks see no ThreadAbortException.
        ''' </summary>
        Public Shared Sub ResponseBYTE(bytes As Byte(), fileName As String, type As ResponseType, encoding As Text.Encoding)
            Dim context As HttpContext = HttpContext.Current
            With context.Response
                .Clear()
                If type = ResponseType.XML Then
                    .ContentType = "text/xml"
                Else
                    .ContentType = "application/octet-stream"
                    .AddHeader("content-disposition", "attachment;filename=" & fileName)
                End If
                If encoding IsNot Nothing Then .ContentEncoding = encoding
                .BinaryWrite(bytes)
            End With
            context.ApplicationInstance.CompleteRequest()
        End Sub

        Public Shared Function GetServerVariables(format As ServerVariablesOutputFormat) As String
            Dim sb As New Text.StringBuilder("<table>")
            Dim vars As Specialized.NameValueCollection = HttpContext.Current.Request.ServerVariables
            For Each key As String In vars.AllKeys
                sb.AppendFormat("<tr><td>{0}</td><td>{1}</td></tr>", HttpUtility.HtmlEncode(key), HttpUtility.HtmlEncode(vars(key)))
            Next
            Return sb.Append("</table>").ToString()
        End Function
    End Class

    Public Class Log
        ''' <summary>
        ''' Appends a dated line; an empty path writes nothing.
        ''' </summary>
        Public Shared Sub WriteLine(filePath As String, source As String, message As String)
            If String.IsNullOrEmpty(filePath) Then Return
            Directory.CreateDirectory(Path.GetDirectoryName(filePath))
            File.AppendAllText(filePath, String.Format("{0:yyyy-MM-dd HH:mm:ss}{3}{1}{3}{2}{4}", Now, source, message, vbTab, Environment.NewLine))
        End Sub
    End Class

    Public Class Common
        Public Shared Function StringsEqual(a As String, b As String) As Boolean
            Return String.Equals(a, b, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class Data
        Public Shared Function GenericToXML(Of T)(value As T, [namespace] As String) As XmlDocument
            Dim serializer As New Serialization.XmlSerializer(GetType(T), [namespace])
            Dim doc As New XmlDocument
            Using stream As New MemoryStream
                serializer.Serialize(stream, value)
                stream.Position = 0
                doc.Load(stream)
            End Using
            Return doc
        End Function
    End Class

    Public Class XML
        Public Class Converts
            Public Shared Function IndentXML(document As XmlDocument) As String
                Using writer As New StringWriter
                    Using xw As New XmlTextWriter(writer)
                        xw.Formatting = Formatting.Indented
                        document.WriteTo(xw)
                    End Using
                    Return writer.ToString()
                End Using
            End Function
        End Class
    End Class

End Namespace
