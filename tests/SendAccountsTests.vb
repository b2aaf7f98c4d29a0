''' <summary>
''' sendAccounts.aspx and the accounts-import service it posts to.
''' </summary>
Public Class SendAccountsTests

    Private Shared Function Upload(file As String) As String
        ' Sends the file as a multipart upload named file_upload, with btn_send pressed, through
        ' Postback.
        Return Postback("sendAccounts.aspx", New Dictionary(Of String, String) From {{"btn_send", "Send"}}, "file_upload", Encoding.UTF8.GetBytes(file)).Text
    End Function

    <Fact>
    Public Sub SendAccounts_ShowsTheServiceAnswerIndented_OrItsOwnErrorAnswer()
        Dim page As String = Upload("<accounts><account><name>a</name></account><account><name>b</name></account></accounts>")
        Assert.Contains("&lt;XmlAccountsImporter_Response", page)
        ' The service's answer must appear HTML-encoded and indented by two spaces.
        Assert.Contains(vbLf & "  &lt;Exceptions /&gt;", page)

        page = Upload("these are no accounts")
        ' A body that isn't XML must yield the page's own error answer: ExceptionType Genric and a
        ' message containing 400.
        Assert.Matches("&lt;Exception&gt;\s*&lt;ExceptionType&gt;Genric&lt;/ExceptionType&gt;\s*&lt;ExceptionMessage&gt;[^&]*400", page)
    End Sub

    <Fact>
    Public Sub SendAccounts_GetPath_WritesTheServiceAddress()
        Assert.Contains("serviceURI: http://127.0.0.1/services.aspx?import_crm_accounts<br>", Send("sendAccounts.aspx?do=get_path").Text)
    End Sub

End Class
