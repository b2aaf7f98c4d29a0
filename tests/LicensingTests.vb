Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' The phone licence look-up of handler_mia_autoprov.ashx and svc.aspx, and the partner's page that
''' posts to the handler.
''' </summary>
Public Class LicensingTests
    ''' <summary>
    ''' Each test gets fresh ids, because xUnit builds a new instance of the class for every test.
    ''' The constructor's rows therefore never collide with another test's rows, even though the
    ''' database outlives the run.
    ''' </summary>
    Private ReadOnly _scheme As String = NewId()
    Private ReadOnly _key As String = NewId()

    ''' <summary>
    ''' A licence of brand 3 for a scheme, with phone P0 registered (status 0) and P1 listed with
    ''' status 1, and the scheme's SDK functionality in its params.
    ''' </summary>
    Public Sub New()
        Dim licence As String = NewId()
        ' The values are positional, so they must follow the column order of XWCG_LicenseCodes.
        ' The tests read C42 back as CustomerNumber, 5 as NumberOfLicenses, INV7 as InvoiceNumber,
        ' the 2030 date as ValidUntil and the 2026 date as LicenseDate.
        Exec("INSERT INTO XWCG_LicenseCodes VALUES (@p0, @p1, 3, 'C42', @p2, 0, 1, 5, '2030-01-31 00:00:00', 'INV7', '2026-01-02 00:00:00')", licence, _scheme, _key)
        ' One parameter, @p0, ties both phone rows to the same licence. Only P0, with status 0, is
        ' meant to count: the tests expect RegisteredPhones 1 and Registered false for P1.
        Exec("INSERT INTO XWCG_LicenseCodesPhoneIds VALUES (@p0, 'P0', 0), (@p0, 'P1', 1)", licence)
        ' Params is text with one setting per CRLF-separated line. The tests expect the
        ' \SDK\LicensedFunctionality line, 77, to come back as SDKLicensedFunctionality.
        Exec("INSERT INTO XWCG_Params (GUID, SchemeGUID, paramsType, Params) VALUES (@p0, @p1, 0, @p2)", NewId(), _scheme, "a=1" & vbCrLf & "\SDK\LicensedFunctionality=77")
    End Sub

    ''' <summary>
    ''' Posts the SIP account as URL-escaped JSON with content type text/plain. It checks for an XML
    ''' content type before parsing, so an error page fails on the header rather than inside
    ''' XDocument.Parse.
    ''' </summary>
    Private Function Handler(phone As String, key As String) As XElement
        Dim json As String = "{""SipAccount"":{""UserName"":""alice"",""SIPPort"":""5070""}}"
        Dim address As String = String.Format("handler_mia_autoprov.ashx?schemeguid={0}&phoneid={1}&prevphoneid=&brandid=3&licensekey={2}&partnerID=9&lang=en", _scheme, phone, key)
        Dim answer As Answer = Send(address, Encoding.UTF8.GetBytes(Uri.EscapeDataString(json)), "text/plain")
        Assert.StartsWith("text/xml", answer.Headers("Content-Type"))
        Return XDocument.Parse(answer.Text).Root
    End Function

    <Fact>
    Public Sub Handler_AnswersTheLicenceOfThePhoneAndTheSipAccount()
        Dim root As XElement = Handler("P0", _key)
        Assert.Equal("Get_libL", root.Name.LocalName)
        Dim lic As XElement = root.Element("License")
        Assert.Equal("true", lic.Element("Registered").Value)
        Assert.Equal(_key, lic.Element("LicenseKey").Value)
        Assert.Equal("C42", lic.Element("CustomerNumber").Value)
        Assert.Equal("INV7", lic.Element("InvoiceNumber").Value)
        Assert.Equal("5", lic.Element("NumberOfLicenses").Value)
        Assert.Equal("1", lic.Element("RegisteredPhones").Value)
        Assert.Equal("true", lic.Element("IsActive").Value)
        ' Only the date part is pinned, so any time format the handler writes after it still
        ' passes.
        Assert.StartsWith("2030-01-31", lic.Element("ValidUntil").Value)
        Assert.StartsWith("2026-01-02", lic.Element("LicenseDate").Value)
        Assert.Equal("77", lic.Element("SDKLicensedFunctionality").Value)
        Assert.Equal("alice", root.Element("SipAccount").Element("UserName").Value)
        Assert.Equal("5070", root.Element("SipAccount").Element("SIPPort").Value)
    End Sub

    <Fact>
    Public Sub Handler_PhoneNotRegisteredOrKeyUnknown()
        ' P1 is listed with status 1 and P9 is not listed at all; both must read as not
        ' registered.
        Assert.Equal("false", Handler("P1", _key).Element("License").Element("Registered").Value)
        Assert.Equal("false", Handler("P9", _key).Element("License").Element("Registered").Value)
        ' Under a key that matches no licence, the answer still has a License element, but without
        ' LicenseKey and with NumberOfLicenses 0.
        Dim unknown As XElement = Handler("P0", NewId()).Element("License")
        Assert.Null(unknown.Element("LicenseKey"))
        Assert.Equal("0", unknown.Element("NumberOfLicenses").Value)
        Assert.Equal("false", unknown.Element("Registered").Value)
    End Sub

    <Fact>
    Public Sub Svc_AnswersTheLicence_OrTheErrorOfAnUnknownAction()
        ' svc.aspx takes the same look-up in its query string and has no body, so no SipAccount
        ' element is expected.
        Dim root As XElement = XDocument.Parse(Send(String.Format("svc.aspx?action=Get_libL&schemeguid={0}&brandid=3&licensekey={1}&phoneid=P0", _scheme, _key)).Text).Root
        Assert.Equal("Get_libL", root.Name.LocalName)
        Assert.Equal(_key, root.Element("License").Element("LicenseKey").Value)
        Assert.Equal("true", root.Element("License").Element("Registered").Value)
        Assert.Null(root.Element("SipAccount"))

        ' An action the service doesn't know answers only an Error element whose text names that
        ' action.
        Dim failed As XElement = XDocument.Parse(Send("svc.aspx?action=Nothing_Such").Text).Root
        Assert.Contains("Nothing_Such", failed.Element("Error").Value)
        Assert.Null(failed.Element("License"))
    End Sub

    <Fact>
    Public Sub PartnerPage_ListsItsParams_PostsTheSipAccountToTheHandler()
        ' Carries the same parameters as the handler's address, so the page can pass them on
        ' unchanged.
        Dim query As String = String.Format("?schemeguid={0}&phoneid=P0&prevphoneid=&brandid=3&licensekey={1}&partnerID=9&lang=en", _scheme, _key)
        Dim page As String = Send("sandbox/tests/partner_mia_provioning.aspx" & query).Text
        ' The page must list every query parameter as "name = value" inside its own div.
        For Each param As String In {"schemeguid = " & _scheme, "phoneid = P0", "brandid = 3", "licensekey = " & _key, "partnerID = 9", "lang = en"}
            Assert.Contains("<div>" & param & "</div>", page)
        Next

        ' btn_do is the button that makes the postback send. UserName and Realm are expected to
        ' reappear under SipAccount in the XML the page builds.
        Dim fields As New Dictionary(Of String, String) From {{"btn_do", "x"}, {"tbox_UserName", "bob"}, {"tbox_Realm", "sip.example"}}
        page = Postback("sandbox/tests/partner_mia_provioning.aspx" & query, fields).Text
        ' The page keeps the XML it sent, URL-encoded, in the hidden field hid_xml. The regex
        ' takes that field's value attribute, which is decoded before parsing.
        Dim hidden As String = Regex.Match(page, "name=""hid_xml"" value=""([^""]*)""").Groups(1).Value
        Dim root As XElement = XDocument.Parse(WebUtility.UrlDecode(hidden)).Root
        Assert.Equal("bob", root.Element("SipAccount").Element("UserName").Value)
        Assert.Equal("sip.example", root.Element("SipAccount").Element("Realm").Value)
        Assert.Equal(_key, root.Element("License").Element("LicenseKey").Value)
        ' The "sent" row must show the posted XML, which contains bob.
        Assert.Matches("<div><div>sent</div><div>[^<]*bob", page)
        ' Pressed again, the page posts its answer back with the form.
        fields("hid_xml") = hidden
        Assert.Contains("<div><div>received</div>", Postback("sandbox/tests/partner_mia_provioning.aspx" & query, fields).Text)

        ' A non-numeric brandid makes the handler fail. The page is expected to catch this and
        ' show an Exception row whose text contains the status 500.
        page = Postback("sandbox/tests/partner_mia_provioning.aspx" & query.Replace("brandid=3", "brandid=abc"), fields).Text
        Assert.Matches("<div><div>Exception</div><div>[^<]*500", page)
    End Sub

End Class
