Imports System.Reflection
Imports System.Configuration
Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.SessionState

''' <summary>
''' Global's pipeline: the application globals, the server licence, the database connection of a
''' request, the no-cache headers and encrypt.aspx.
''' </summary>
Public Class PipelineTests

    ''' <summary>
    ''' In an application domain of its own, with an HttpContext for a request with ?server_guid=,
    ''' sets the globals as Global does, then runs Global's PostAcquireRequestState handler, under a
    ''' Multiple licence where multiple is True. Answers what it saw.
    ''' </summary>
    Private Shared Function RunAcquireRequestState(serverGuid As String, multiple As Boolean) As Dictionary(Of String, Object)
        ' A domain of its own keeps HttpContext.Current, the Application state and the
        ' configuration of one run away from the next. Copying the current SetupInformation gives
        ' it the same configuration file.
        Dim domain As AppDomain = AppDomain.CreateDomain("site", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.SetData(".appPath", Root & "/")
            domain.SetData(".appVPath", "/")
            ' Points DataDirectory at the site's App_Data, so the site's connection strings open
            ' the same database as the tests.
            domain.SetData("DataDirectory", Path.Combine(Root, "App_Data"))
            ' DoCallBack takes a delegate without arguments. The inputs therefore cross into the
            ' domain as domain data, and the results come back the same way through GetData.
            domain.SetData("server_guid", serverGuid)
            domain.SetData("multiple", multiple)
            domain.DoCallBack(AddressOf AcquireRequestState)
            ' The results are read before the Finally unloads the domain. Every value stored is a
            ' String, Boolean or Integer, so it can cross the domain boundary.
            Return {"licensed", "connections", "connectionStrings", "guid", "index"}.ToDictionary(Function(k) k, Function(k) domain.GetData(k))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function

    Private Shared Sub AcquireRequestState()
        Dim domain As AppDomain = AppDomain.CurrentDomain
        ' The request carries server_guid in its query string, which is where Global's handler is
        ' expected to read it.
        Dim context As New HttpContext(New HttpRequest("", "http://127.0.0.1/page.aspx", "server_guid=" & domain.GetData("server_guid")), New HttpResponse(New StringWriter))
        ' Without a session container, context.Session is Nothing. The handler needs the session
        ' to store Session_PrimaryServerGUID and SessDbConnectionIndex.
        SessionStateUtility.AddHttpSessionStateToContext(context, New HttpSessionStateContainer("test", New SessionStateItemCollection, New HttpStaticObjectsCollection, 20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False))
        HttpContext.Current = context

        HelpersAutoprov.Application.SetApplicationGlobalVariable("AppVarName_License", False)
        HelpersAutoprov.Application.SetDbConnectionsII(False)
        Dim lic As AutoprovLibs.ServerLicense.Lic = context.Application("AppVarName_License")
        Dim connections As List(Of HelpersObnorelPublic.SQL2.DB_Connection) = context.Application("AppDbConnections")
        ' True as soon as the licence grants anything at all. Under the refusing licence server
        ' every term is off, so the first test expects False.
        domain.SetData("licensed", lic.serverType = AutoprovLibs.ServerLicense.Enums.ServerType.Multiple Or lic.enableBranding Or lic.enableSignSoftware Or lic.Brands.Count > 0 Or AutoprovLibs.ServerLicense.ModuleIsenabled(lic, AutoprovLibs.ServerLicense.Enums.Modules.ACS))
        ' Each connection is written as ServerID:Index and each connection string as
        ' Name:position. The test compares the two strings, so it expects one connection per
        ' string, named after it and at the same index.
        domain.SetData("connections", String.Join(",", connections.Select(Function(c) c.ServerID & ":" & c.Index)))
        domain.SetData("connectionStrings", String.Join(",", ConfigurationManager.ConnectionStrings.Cast(Of ConnectionStringSettings).Select(Function(c, i) c.Name & ":" & i)))

        ' The licence is replaced only after the globals are set, so Global's handler sees a
        ' Multiple server type while everything else stays as Global built it.
        If domain.GetData("multiple") Then context.Application("AppVarName_License") = New AutoprovLibs.ServerLicense.Lic With {.serverType = AutoprovLibs.ServerLicense.Enums.ServerType.Multiple}
        ' The list is the very object stored in Application, so adding to it makes a connection
        ' with ServerID "second" at index 1 visible to Global's handler.
        connections.Add(New HelpersObnorelPublic.SQL2.DB_Connection With {.Index = 1, .ServerID = "second"})
        Dim app As New [Global]
        ' HttpApplication's private context field is set by reflection, so the handler's Context,
        ' Request and Session resolve to the context built above.
        GetType(HttpApplication).GetField("context", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(app, context)
        ' Mono's HttpApplication hands out its Request only once the application has started.
        Dim factory As Type = GetType(HttpApplication).Assembly.GetType("System.Web.HttpApplicationFactory")
        factory.GetField("app_start_needed", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(factory.GetField("theFactory", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), False)
        ' The private handler is invoked directly, with the application itself as sender.
        GetType([Global]).GetMethod("Global_PostAcquireRequestState", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, {app, EventArgs.Empty})
        domain.SetData("guid", context.Session("Session_PrimaryServerGUID"))
        domain.SetData("index", context.Session("SessDbConnectionIndex"))
    End Sub

    <Fact>
    Public Sub Globals_TheLicenceServerRefuses_OneConnectionPerConnectionString()
        ' "x" names no connection. This run only checks the globals, not the index.
        Dim seen As Dictionary(Of String, Object) = RunAcquireRequestState("x", False)
        Assert.Equal(False, seen("licensed"))
        Assert.Equal(seen("connectionStrings"), seen("connections"))
    End Sub

    <Fact>
    Public Sub ServerGuid_PicksItsConnectionOnlyUnderAMultipleLicence()
        ' Under a Multiple licence, "second" selects index 1, and a GUID that names no connection
        ' falls back to index 0.
        Assert.Equal(1, RunAcquireRequestState("second", True)("index"))
        Assert.Equal(0, RunAcquireRequestState("unknown", True)("index"))
        ' Without a Multiple licence the index stays at 0, yet the GUID is still stored in the
        ' session.
        Dim unlicensed As Dictionary(Of String, Object) = RunAcquireRequestState("second", False)
        Assert.Equal(0, unlicensed("index"))
        Assert.Equal("second", unlicensed("guid"))
    End Sub

    <Fact>
    Public Sub ServerGuid_OnTheSite_ReadsThroughTheFirstConnection()
        Dim phone As String = NewId()
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId) VALUES (@p0, @p1)", NewId(), phone)
        Dim body As String = String.Format("<r><request_param name=""phone_id"" value=""{0}""/><ninja_param name=""a"" value=""1""/></r>", phone)
        ' "second" names no connection in web.config, so these requests still read through index
        ' 0, where the phone was inserted. Each page is expected to answer normally rather than
        ' fail.
        Dim answer As XDocument = XDocument.Parse(Send("software.aspx?server_guid=second", Encoding.UTF8.GetBytes(body)).Text)
        Assert.Equal("505", answer.Root.Element("Error").Element("ErrorCode").Value)
        Assert.Equal(200, Send("sendAccounts.aspx?server_guid=second").Status)
        Assert.Equal(200, Send("services.aspx?server_guid=second", Encoding.UTF8.GetBytes("<a/>")).Status)
        Assert.Equal(200, Send("sandbox/tests/partner_mia_provioning.aspx?server_guid=second&schemeguid=s&phoneid=p&brandid=1&licensekey=k").Status)
    End Sub

    <Fact>
    Public Sub PagesAndHandlers_CarryNoCacheHeaders()
        ' Covers both a page fetched by GET and a handler answering a POST.
        For Each answer As Answer In {Send("simulator.aspx"), Send("services.aspx", Encoding.UTF8.GetBytes("<a/>"))}
            Assert.Contains("no-cache", answer.Headers("Cache-Control"))
            Assert.Contains("no-store", answer.Headers("Cache-Control"))
            Assert.NotNull(answer.Headers("Expires"))
        Next
    End Sub

    <Fact>
    Public Sub Encrypt_AnswersTheTextAesEncryptedInBase64()
        ' One text goes by query string and another by form post, so the test sees both inputs and
        ' expects different ciphertexts.
        Dim first As Answer = Send("encrypt.aspx?text=" & Uri.EscapeDataString("hello world"))
        Dim second As Answer = Send("encrypt.aspx", Encoding.UTF8.GetBytes("text=other"), "application/x-www-form-urlencoded")
        Assert.StartsWith("text/plain", first.Headers("Content-Type"))
        Assert.NotEqual(first.Text, second.Text)

        Dim settings As XElement = XDocument.Load(Path.Combine(Root, "web.config")).Root.Element("appSettings")
        ' Reads a Base64 value from web.config's appSettings by its key attribute.
        Dim setting As Func(Of String, Byte()) = Function(key) Convert.FromBase64String(settings.Elements("add").First(Function(e) e.@key = key).@value)
        Using aes As Aes = Aes.Create()
            Dim cipher As Byte() = Convert.FromBase64String(first.Text)
            ' Aes.Create defaults to CBC mode with PKCS7 padding. This decryption therefore
            ' matches only if the site encrypts with those defaults and with the same key and IV.
            Dim plain As Byte() = aes.CreateDecryptor(setting("AES_KEY"), setting("AES_IV")).TransformFinalBlock(cipher, 0, cipher.Length)
            Assert.Equal("hello world", Encoding.UTF8.GetString(plain))
        End Using
    End Sub

End Class
