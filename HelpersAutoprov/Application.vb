Namespace HelpersAutoprov

    Public Class DB
        Public Shared Function GetTableName(table As AutoprovConsts.dbTables) As String
            Return table.ToString()
        End Function
    End Class

    Public Class Application

        ''' <summary>
        ''' Sets Application(name) when it is not set yet, or when reload is True. The server licence
        ''' comes from the licence server; any other name takes the appSetting of the same name.
        ''' </summary>
        Public Shared Sub SetApplicationGlobalVariable(name As String, reload As Boolean)
            Dim app As HttpApplicationState = HttpContext.Current.Application
            If app(name) IsNot Nothing AndAlso Not reload Then Return
            If name = "AppVarName_License" Then
                app(name) = LicenseServer.GetServerLicense()
            Else
                app(name) = ConfigurationManager.AppSettings(name)
            End If
        End Sub

        ''' <summary>
        ''' One DB_Connection per connection string, Index in their order, ServerID their name.
        ''' </summary>
        Public Shared Sub SetDbConnectionsII(reload As Boolean)
            Dim app As HttpApplicationState = HttpContext.Current.Application
            If app("AppDbConnections") IsNot Nothing AndAlso Not reload Then Return
            Dim connections As New List(Of HelpersObnorelPublic.SQL2.DB_Connection)
            For i As Integer = 0 To ConfigurationManager.ConnectionStrings.Count - 1
                connections.Add(New HelpersObnorelPublic.SQL2.DB_Connection With {.Index = i, .ServerID = ConfigurationManager.ConnectionStrings(i).Name})
            Next
            app("AppDbConnections") = connections
        End Sub

        Public Class v2
            Public Shared Sub SetApplicationGlobalVariable(config As AutoprovLibs.v2.Structures.Config, interactionType As AutoprovLibs.v2.Structures.Config.Enums.InteractionType, reload As Boolean)
                Dim app As HttpApplicationState = HttpContext.Current.Application
                Dim name As String = "AppVarName_Config_" & interactionType.ToString()
                If app(name) Is Nothing OrElse reload Then app(name) = config
            End Sub
        End Class
    End Class

    Public Class Params
        Public Enum paramsListDelimiter
            ''' <summary>
            ''' One "name=value" pair a line.
            ''' </summary>
            values_key
        End Enum

        ''' <summary>
        ''' The value of key (case-insensitive) in the params list, or "" where it is absent.
        ''' </summary>
        Public Shared Function GetParamValue(params As String, key As String, delimiter As paramsListDelimiter) As String
            For Each pair As KeyValuePair(Of String, String) In Pairs(params)
                If String.Equals(pair.Key, key, StringComparison.OrdinalIgnoreCase) Then Return pair.Value
            Next
            Return ""
        End Function

        ''' <summary>
        ''' The "name=value" lines of a params list, in their order.
        ''' </summary>
        Public Shared Iterator Function Pairs(params As String) As IEnumerable(Of KeyValuePair(Of String, String))
            For Each line As String In If(params, "").Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim pos As Integer = line.IndexOf("=")
                If pos > 0 Then Yield New KeyValuePair(Of String, String)(line.Substring(0, pos), line.Substring(pos + 1))
            Next
        End Function
    End Class

End Namespace
