''' <summary>
''' The helper handler, the server-variables pages and the database queries that the jobs read
''' through.
''' </summary>
Public Class SiteTests

    <Fact>
    Public Sub Datasource_AnswersTheParamsFileAsDataXml()
        ' The answer must be the file's bytes exactly, not a re-serialized copy.
        Dim expected As Byte() = File.ReadAllBytes(Path.Combine(Root, "App_Data", "temp_params2.xml"))
        ' A GET and a POST with an arbitrary query and body must both get the same attachment.
        For Each answer As Answer In {Send("datasource.ashx"), Send("datasource.ashx?any=1", Encoding.UTF8.GetBytes("<x/>"))}
            Assert.Equal(200, answer.Status)
            Assert.Equal("attachment;filename=data.xml", answer.Headers("content-disposition"))
            Assert.Equal(expected, answer.Body)
        Next
        ' Makes sure the file holds ninja_param values, so the byte comparison isn't passing on an
        ' empty file.
        Assert.NotEmpty(XDocument.Load(Path.Combine(Root, "App_Data", "temp_params2.xml")).Descendants("ninja_param").Attributes("value"))
    End Sub

    <Fact>
    Public Sub GetServVars_WritesTheServerVariables()
        For Each page As String In {"simulator.aspx", "sendAccounts.aspx"}
            Dim text As String = Send(page & "?do=get_serv_vars").Text
            Assert.Contains("<tr><td>LOCAL_ADDR</td><td>127.0.0.1</td></tr>", text)
            Assert.Contains("<tr><td>PATH_INFO</td><td>/" & page & "</td></tr>", text)
        Next
    End Sub

    <Fact>
    Public Sub Queries2_SchemeByGuidOrPhoneId_ActiveAndNotDeletedOnly()
        Dim scheme As String = NewId(), phone As String = NewId(), inactive As String = NewId(), deleted As String = NewId()
        ' active and Deleted are left to the table's defaults, which the test relies on to make
        ' this row active and not deleted.
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId) VALUES (@p0, @p1)", scheme, phone)
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId, active) VALUES (@p0, @p0, 0)", inactive)
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId, Deleted) VALUES (@p0, @p0, 1)", deleted)

        ' getScheme must find a row by its phoneId as well as by its GUID.
        Assert.Equal(scheme, Queries2.XWCG.getScheme(phone)("GUID"))
        Assert.Equal(phone, Queries2.XWCG.getScheme(scheme)("phoneId"))
        Assert.Null(Queries2.XWCG.getScheme(inactive))
        Assert.Null(Queries2.XWCG.getScheme(deleted))
        ' A value shaped to match every row if pasted into the filter must still find nothing.
        Assert.Null(Queries2.XWCG.getScheme("x' OR '1'='1"))
    End Sub

    <Fact>
    Public Sub Queries2_Params_BySchemeAndType_ExternalCallFallsBackToOthers()
        Dim scheme As String = NewId()
        ' Rows of type 2 left by earlier runs are removed first, since the database persists and
        ' the fallback would otherwise find them.
        Exec("DELETE FROM XWCG_Params WHERE paramsType=2")
        Exec("INSERT INTO XWCG_Params (GUID, SchemeGUID, paramsType, Params) VALUES (@p0, @p1, 0, 'a=scheme')", NewId(), scheme)
        Exec("INSERT INTO XWCG_Params (GUID, SchemeGUID, paramsType, Params) VALUES (@p0, @p1, 1, 'a=template')", NewId(), scheme)
        ' A deleted row under another scheme must never come back, from any query.
        Exec("INSERT INTO XWCG_Params (GUID, SchemeGUID, paramsType, Params, Deleted) VALUES (@p0, @p1, 1, 'a=deleted', 1)", NewId(), NewId())
        Exec("INSERT INTO XWCG_Params (GUID, paramsType, messageType, Params) VALUES (@p0, 2, 1, 'a=others')", NewId())

        Assert.Equal("a=scheme", Queries2.XWCG.getParams(scheme, "", AutoprovConsts.ParamsTypes.Scheme, AutoprovConsts.MessageTypes.None)("Params"))
        Assert.Equal("a=template", Queries2.XWCG.getParams(scheme, "", AutoprovConsts.ParamsTypes.Template, AutoprovConsts.MessageTypes.None)("Params"))
        Assert.Null(Queries2.XWCG.getParams(NewId(), "", AutoprovConsts.ParamsTypes.Scheme, AutoprovConsts.MessageTypes.None))
        ' With no scheme and only a messageType 1 row of type externalCall, that row is expected
        ' to be answered.
        Assert.Equal("a=others", Queries2.XWCG.getParams("", "", AutoprovConsts.ParamsTypes.externalCall, AutoprovConsts.MessageTypes.None)("Params"))

        Exec("INSERT INTO XWCG_Params (GUID, paramsType, messageType, Params) VALUES (@p0, 2, 0, 'a=none')", NewId())
        ' Once a messageType 0 row exists, it is answered instead of the messageType 1 row.
        Assert.Equal("a=none", Queries2.XWCG.getParams("", "", AutoprovConsts.ParamsTypes.externalCall, AutoprovConsts.MessageTypes.None)("Params"))
        Dim all As DataTable = Queries2.Schemes.GetAllParams()
        Assert.NotEmpty(all.Select("Params='a=scheme'"))
        Assert.Empty(all.Select("Params='a=deleted'"))
    End Sub

    <Fact>
    Public Sub Queries2_SettingsFilesAndSchemes()
        ' The seeded database is expected to hold 100 for MaxSetups.
        Assert.Equal("100", Queries2.Settings.GetSettingValue(AutoprovConsts.Intern.SettingType.MaxSetups))

        Dim scheme As String = NewId()
        ' b.txt is inserted before a.txt, so the expected order a, b shows that GetFiles sorts by
        ' FileName.
        Exec("INSERT INTO XWCG_Files (GUID, SchemeGUID, FileName, FileSize, FileBytes) VALUES (@p0, @p1, 'b.txt', 1, @p2)", NewId(), scheme, New Byte() {66})
        Exec("INSERT INTO XWCG_Files (GUID, SchemeGUID, FileName, FileSize, FileBytes) VALUES (@p0, @p1, 'a.txt', 1, @p2)", NewId(), scheme, New Byte() {65})
        Dim names As DataTable = Queries2.Files.GetFiles(scheme, False)
        Assert.Equal({"a.txt", "b.txt"}, names.Rows.Cast(Of DataRow).Select(Function(r) r("FileName").ToString()))
        ' Without bytes the FileBytes column is absent altogether; with True it holds the stored
        ' bytes.
        Assert.False(names.Columns.Contains("FileBytes"))
        Assert.Equal(New Byte() {65}, Queries2.Files.GetFiles(scheme, True).Rows(0)("FileBytes"))

        Dim deleted As String = NewId()
        ' The inactive row is still expected once in GetAllSchemes, unlike with getScheme. The
        ' deleted one must not appear.
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId, active) VALUES (@p0, 'p', 0)", scheme)
        Exec("INSERT INTO XWCG_Phones (GUID, phoneId, Deleted) VALUES (@p0, 'p', 1)", deleted)
        Dim schemes As DataTable = Queries2.Schemes.GetAllSchemes()
        Assert.Single(schemes.Select(String.Format("GUID='{0}'", scheme)))
        Assert.Empty(schemes.Select(String.Format("GUID='{0}'", deleted)))
    End Sub

End Class
