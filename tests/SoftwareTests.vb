''' <summary>
''' software.aspx, the setup package of a phone, and simulator.aspx. Through the site the licence
''' server refuses, so the steps after the licence check are tested behind it, with a licence that
''' the tests build themselves.
''' </summary>
Public Class SoftwareTests

    ''' <summary>
    ''' Posts the body as UTF-8 to software.aspx with the given content type, checks that the answer
    ''' is text/xml and returns the text of Error/ErrorCode. If the answer has no such element, the
    ''' chained Element calls throw instead of returning a code.
    ''' </summary>
    Private Shared Function ErrorCode(body As String, Optional contentType As String = "application/xml") As String
        Dim answer As Answer = Send("software.aspx", Encoding.UTF8.GetBytes(body), contentType)
        Assert.StartsWith("text/xml", answer.Headers("Content-Type"))
        Return XDocument.Parse(answer.Text).Root.Element("Error").Element("ErrorCode").Value
    End Function

    <Fact>
    Public Sub Software_AnswersTheErrorOfEachRefusal()
        Dim phone As String = NewId()
        ' Only this phone is stored, under brand 3; every other request uses a fresh NewId, so
        ' those phones are unknown to the database.
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId, isBrand, brandId) VALUES (@p0, @p1, 1, 3)", NewId(), phone)
        Dim request As String = "<r><request_param name=""phone_id"" value=""{0}""/><ninja_param name=""a"" value=""1""/></r>"

        ' The cases run from the earliest refusal to the latest: a body that is not XML, a request
        ' without ninja_param, one without phone_id, then an unknown phone.
        Assert.Equal("611", ErrorCode("not xml"))
        Assert.Equal("621", ErrorCode("<r><request_param name=""phone_id"" value=""x""/></r>"))
        Assert.Equal("701", ErrorCode("<r><request_param name=""user"" value=""x""/><ninja_param name=""a"" value=""1""/></r>"))
        Assert.Equal("711", ErrorCode(String.Format(request, NewId())))
        ' The form content type gets the same 711 as XML, so the content type does not change how
        ' the body is read.
        Assert.Equal("711", ErrorCode(String.Format(request, NewId()), "application/x-www-form-urlencoded"))
        ' The stored phone passes every earlier check and is answered with 505.
        Assert.Equal("505", ErrorCode(String.Format(request, phone)))
    End Sub

    <Fact>
    Public Sub Simulator_AnswersTheUploadAsADownloadOfSoftwaresAnswer()
        Dim upload As Byte() = Encoding.UTF8.GetBytes(String.Format("<r><request_param name=""phone_id"" value=""{0}""/><ninja_param name=""a"" value=""1""/></r>", NewId()))
        ' The XML is uploaded as the file field upl_configXml together with the request button, as
        ' a browser postback would send it.
        Dim answer As Answer = Postback("simulator.aspx", New Dictionary(Of String, String) From {{"btn_request", "Request Phone"}}, "upl_configXml", upload)
        Assert.StartsWith("attachment;filename=", answer.Headers("content-disposition"))
        ' The downloaded file carries the same 711 that software.aspx gives for an unknown phone.
        Assert.Equal("711", XDocument.Parse(answer.Text).Root.Element("Error").Element("ErrorCode").Value)
    End Sub

    <Fact>
    Public Sub Scheme_AndAppConfiguration_FromTheDatabase()
        Dim phone As String = NewId(), scheme As String = NewId()
        ' The row's GUID is the scheme id, so GetScheme must return this value for the phone.
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId, isBrand, brandId, setupTemplate) VALUES (@p0, @p1, 1, 3, 'setup_520.exe')", scheme, phone)
        Dim found As AutoprovLibs.v2.Structures.DB.Scheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(phone, False, False)
        Assert.Equal(scheme, found.GUID)
        Assert.True(found.isBrand)
        Assert.Equal(3, found.brandId)
        Assert.Equal("setup_520.exe", found.setupTemplate)
        ' An unknown phone yields a scheme with an empty GUID rather than Nothing.
        Assert.Equal("", AutoprovLibs.v2.Queries.Scheme.GetScheme(NewId(), False, False).GUID)

        Dim cfg As String = "", userCfg As String = "", history, maxSetups, keepFiles, hoting, queue As Integer
        ' All values come back through ByRef arguments; the expected numbers are the settings held
        ' in the test database.
        Assert.True(HelpersAutoprov.Config.GetAppConfiguration(cfg, userCfg, history, maxSetups, keepFiles, False, hoting, queue))
        Assert.Equal({"ninja.cfg", "ninja_user.cfg"}, {cfg, userCfg})
        Assert.Equal({10, 100, 1, 0, 0}, {history, maxSetups, keepFiles, hoting, queue})
        ' Without the type 6 setting the lookup returns False. Finally puts the row back so later
        ' tests still find it.
        Exec("DELETE FROM XWCG_Settings WHERE SettingType=6")
        Try
            Assert.False(HelpersAutoprov.Config.GetAppConfiguration(cfg, userCfg, history, maxSetups, keepFiles, False, hoting, queue))
        Finally
            Exec("INSERT INTO XWCG_Settings VALUES (6, '0')")
        End Try
    End Sub

    ''' <summary>
    ''' Brand 3 matches the brandId of the phone rows above, and its name Acme is the value the name
    ''' tests expect.
    ''' </summary>
    Private Shared ReadOnly Licensed As New AutoprovLibs.ServerLicense.Lic With {
        .enableBranding = True,
        .Brands = New List(Of AutoprovLibs.ServerLicense.LicBrand) From {New AutoprovLibs.ServerLicense.LicBrand With {.Enabled = True, .BrandID = 3, .BrandName = "Acme"}},
        .Modules = New List(Of AutoprovLibs.ServerLicense.Enums.Modules) From {AutoprovLibs.ServerLicense.Enums.Modules.ACS}}

    <Fact>
    Public Sub BehindTheLicence_BrandNamesAndVersion()
        Dim template As String = "\CompilerValue\BrandName=Acme Phone" & vbCrLf & "\CompilerValue\KeyRegister=1"
        Dim name As String = "", longName As String = "", shortName As String = "", keyRegister As Boolean
        ' With the flag True, BrandName from the template sets the name and KeyRegister=1 sets
        ' keyRegister. The long and short names still come from the licence brand.
        HelpersAutoprov.SoftwareNEW.SetValues(Licensed, True, 3, template, name, longName, shortName, keyRegister)
        Assert.Equal({"Acme Phone", "Acme", "Acme"}, {name, longName, shortName})
        Assert.True(keyRegister)
        ' With the flag False, the template is ignored: all three names are the licence's Acme,
        ' and keyRegister is False.
        HelpersAutoprov.SoftwareNEW.SetValues(Licensed, False, 3, template, name, longName, shortName, keyRegister)
        Assert.Equal({"Acme", "Acme", "Acme"}, {name, longName, shortName})
        Assert.False(keyRegister)

        ' With no forced or template file, the setup template is used, and its 520 becomes
        ' SoftwareVersionInt.
        Dim info As AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo = HelpersAutoprov.SoftwareNEW.GetVersionInfo("Acme", "setup_520.exe", "", "")
        Assert.Equal("setup_520.exe", info.TemplateFile)
        Assert.Equal(520, info.SoftwareVersionInt)
        Assert.False(info.MSIEnabled)
        ' A forced file wins over both others, and its .msi ending turns MSIEnabled on.
        info = HelpersAutoprov.SoftwareNEW.GetVersionInfo("Acme", "setup_520.exe", "forced_610.msi", "template_600.exe")
        Assert.Equal("forced_610.msi", info.TemplateFile)
        Assert.True(info.MSIEnabled)
        Assert.Equal("template_600.exe", HelpersAutoprov.SoftwareNEW.GetVersionInfo("Acme", "setup_520.exe", "", "template_600.exe").TemplateFile)
    End Sub

    <Fact>
    Public Sub BehindTheLicence_ConfigurationTemplateThenSchemeThenRequestParams()
        Dim scheme As New AutoprovLibs.v2.Structures.DB.Scheme With {.GUID = NewId(), .isBrand = True, .brandId = 3}
        ' Three key=value layers: template, then scheme, then request parameters. A later layer
        ' overrides an earlier one key by key.
        Dim apr As Byte() = HelpersAutoprov.SoftwareNEW.GenerateAPR(Licensed, AutoprovLibs.v2.Setup.SoftwarePackageType.Action__autoprov_Setup, 520, False, scheme,
            "a=template" & vbCrLf & "b=template" & vbCrLf & "c=template", "b=scheme" & vbCrLf & "c=scheme", "c=request" & vbCrLf, True)
        ' The keys keep the template's order, and each line ends with Environment.NewLine: a from
        ' template, b from scheme, c from request.
        Assert.Equal("a=template" & Environment.NewLine & "b=scheme" & Environment.NewLine & "c=request" & Environment.NewLine, Encoding.UTF8.GetString(apr))
        ' With an empty template and no scheme text, no package is produced.
        Assert.Null(HelpersAutoprov.SoftwareNEW.GenerateAPR(Licensed, AutoprovLibs.v2.Setup.SoftwarePackageType.Action__autoprov_Setup, 520, False, scheme, "", Nothing, "", True))
    End Sub

End Class
