' Handles three `HttpApplication` events in their pipeline order. `BeginRequest` refreshes
' application-level variables and configuration for .aspx requests, and runs extra tasks for two
' specific pages. `PostAcquireRequestState` stores a database connection index in session: it
' reads `server_guid`, and under a multiple-server license it uses the index of the first
' connection whose ServerID matches. `PostRequestHandlerExecute` marks .aspx, .ashx and .xml
' responses as expired and not storable.
Imports System.Web
Imports System.Web.SessionState
Imports AutoprovLibs.v2017.Cloud

Public Class [Global]
    Inherits System.Web.HttpApplication

    Private Sub Session_OnStart()

    End Sub

    Private pApplicationErrorString As String = ""

    Private Sub Global_PostRequestHandlerExecute(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PostRequestHandlerExecute
        ' Any exception here is swallowed, so the header setup never fails the request.
        Try
            Dim ext As String = IO.Path.GetExtension(HttpContext.Current.Request.Path)
            ' `GetExtension` returns the dot, for example ".aspx". These checks are
            ' case-sensitive, unlike the ignore-case check in `BeginRequest`.
            If ext.EndsWith("aspx", StringComparison.InvariantCulture) Or ext.EndsWith("ashx", StringComparison.InvariantCulture) Or ext.EndsWith("xml", StringComparison.InvariantCulture) Then
                Response.Cache.SetCacheability(HttpCacheability.Server)
                ' An expiry one hour in the past makes the response count as already expired.
                Response.Cache.SetExpires(Now.AddHours(-1))
                Response.Cache.SetNoStore()
                Response.Cache.SetNoServerCaching()
                Response.Cache.SetAllowResponseInBrowserHistory(False)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Global_BeginRequest(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BeginRequest

        Dim ext As String = IO.Path.GetExtension(HttpContext.Current.Request.Path)
        ' Requests that do not end in .aspx, such as .ashx or static files, skip all of the
        ' refresh work below.
        If Not ext.EndsWith(".aspx", StringComparison.InvariantCultureIgnoreCase) Then
            Exit Sub
        End If

        HelpersAutoprov.Application.SetApplicationGlobalVariable("Application_NinjaToolsHelper", False)
        HelpersAutoprov.Application.SetApplicationGlobalVariable("AppVarName_License", False)
        HelpersAutoprov.Application.SetApplicationGlobalVariable("AppAllowCloseDbConnection", False)
        HelpersAutoprov.Application.SetDbConnectionsII(False)

        ' Configuration is loaded once and shared by the four interaction-type calls that follow.
        Dim config As AutoprovLibs.v2.Structures.Config = AutoprovLibs.v2.Config.GetConfig(False, 0)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(config, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.Broadsoft, False)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(config, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.Zetron, False)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(config, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.Grandstream, False)
        HelpersAutoprov.Application.v2.SetApplicationGlobalVariable(config, AutoprovLibs.v2.Structures.Config.Enums.InteractionType.XWCG, False)

        ' The path is compared in app-relative form ("~/..."), so the match does not depend on the
        ' virtual directory.
        If HelpersObnorelPublic.Common.StringsEqual(Context.Request.AppRelativeCurrentExecutionFilePath, "~/encrypt.aspx") Then
            AutoprovLibs.v2017.Cloud.AESCrypto.DoTask()
        End If
        If HelpersObnorelPublic.Common.StringsEqual(Context.Request.AppRelativeCurrentExecutionFilePath, "~/svc.aspx") Then
            AutoprovLibs.v2017.Cloud.Services.DoTask()
        End If

    End Sub

    Private Sub Global_PostAcquireRequestState(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PostAcquireRequestState

        Dim PrimaryServerID As String = Request.QueryString("server_guid")
        ' Only a non-empty server_guid replaces the stored session value, because an absent query
        ' value compares equal to "", and only where the request has session state.
        If (PrimaryServerID > "") AndAlso Context.Session IsNot Nothing Then
            Session("Session_PrimaryServerGUID") = PrimaryServerID
        End If

        ' Index 0 is kept when the license is not `Multiple` or when no connection's ServerID
        ' matches.
        Dim connIdx As Integer = 0

        Dim lic As AutoprovLibs.ServerLicense.Lic = Application("AppVarName_License")
        If lic.serverType = AutoprovLibs.ServerLicense.Enums.ServerType.Multiple Then
            For Each conn As HelpersObnorelPublic.SQL2.DB_Connection In Application("AppDbConnections")
                ' PrimaryServerID comes from the current query string, not from the session value.
                ' A request without `server_guid` therefore matches only a connection whose
                ' ServerID equals Nothing or "".
                If conn.ServerID = PrimaryServerID Then
                    connIdx = conn.Index

                    Exit For
                End If
            Next
        End If

        ' Reading `Session` throws when the handler has no session state. The write is then
        ' skipped and the exception is ignored.
        Try
            Session("SessDbConnectionIndex") = connIdx
        Catch ex As Exception

        End Try

    End Sub

End Class
