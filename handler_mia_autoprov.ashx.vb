' Answers a licensing request for one phone with an XML license document. The handler decodes a
' URL-encoded JSON body into a request object, takes its lookup keys from a query-string parameter
' object, and loads the phone's license record. If the record or the phone's active registration
' is missing, it runs one sync with the license server and queries again. It then copies the
' record's fields onto the request object and onto a typed license object, and writes the XML
' built from them to the response.
Option Explicit On
Option Strict On

Imports System.Web
Imports System.Web.Services
Imports AutoprovLibs


Public Class handler_mia_autoprov
  Implements System.Web.IHttpHandler
    
  Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
    
    Dim incomingReader As New IO.StreamReader(context.Request.InputStream)
    Dim incomingStr As String = incomingReader.ReadToEnd()

    ' The body is URL-decoded before deserializing, so percent escapes become UTF-8 characters and
    ' '+' becomes a space.
    incomingStr = System.Web.HttpUtility.UrlDecode(incomingStr, System.Text.Encoding.UTF8)

    Dim ser As New System.Web.Script.Serialization.JavaScriptSerializer
    ' Of the deserialized request, only its SipAccount reaches the XML builder. Its License part
    ' is replaced further down.
    Dim req As Sandbox.MiaProvisioing.HandlerRequest = ser.Deserialize(Of Sandbox.MiaProvisioing.HandlerRequest)(incomingStr)

    Dim qs As New Sandbox.MiaProvisioing.QueryString
    ' The server license comes from application state under this key. It drives the sync below and
    ' the date-check exemption list.
    Dim license As ServerLicense.Lic = CType(HttpContext.Current.Application("AppVarName_License"), ServerLicense.Lic)

    Dim LicenseCode As v2017.Structures.LicenseCode
    Dim alreadySynchronized As Boolean = False
    ' This loop runs at most twice. The alreadySynchronized flag allows one sync, and only a sync
    ' whose first result reports phone IDs repeats the query. Otherwise the loop exits with
    ' whatever the first query returned.
    Do
      LicenseCode = v2017.Queries.PhoneLicensing.GetPhoneLicense(qs.Params.schemeguid, qs.Params.phoneid, qs.Params.prevphoneid, CInt(qs.Params.brandid), qs.Params.licensekey)
      ' A sync is needed when no record has a GUID, or when the record has no entry for this
      ' phoneid with PhoneStatus 0.
      If String.IsNullOrEmpty(LicenseCode.GUID) OrElse LicenseCode.LicenseCodePhoneIds.Find(Function(x) x.PhoneStatus = 0 And x.PhoneId = qs.Params.phoneid) Is Nothing Then
        If alreadySynchronized = False Then
          'LicenseCode is not available in DB OR prevphoneid (new phoneid) is not available. -> try to refresh licensecode from the license server.
          alreadySynchronized = True
          Dim dbSyncConfig As v2.Structures.Config = v2.Config.GetConfig(False, 0)
          Dim dbSyncRetries As Integer = 5
          ' The sync is limited to this license key and given 5 retries.
          Dim dbSyncResult As List(Of v2.Structures.Sync.SyncResult) = HelpersAutoprov.dbSync.PhoneLicensing.SyncLicenses(license, dbSyncConfig, dbSyncRetries, HelpersAutoprov.Enums.Sync.RequestType.LICENSE, qs.Params.licensekey)

          If dbSyncResult.Count > 0 AndAlso dbSyncResult(0).CountLicenseCodesPhoneIDs > 0 Then
            'sync succeeded -> license should NOW BE avalable in database! -> try to query from database again.
            Continue Do
          End If

        End If
      End If
      'no need to query again, break loop
      Exit Do
    Loop

    'if no license exists its either no longer valid (in case of no trial) or the trial expired and a new trial may be registered again
    Dim phoneStatus As String = ""
    Dim registered As Boolean = False
    ' This entry is found whatever its status. If it is missing, phoneStatus stays "" and
    ' registered stays False. For example, status 1 gives phoneStatus "1" and registered False.
    Dim licPhid As v2017.Structures.LicenseCodePhoneId = LicenseCode.LicenseCodePhoneIds.Find(Function(x) x.PhoneId = qs.Params.phoneid)
    If Not licPhid Is Nothing Then
      phoneStatus = CStr(licPhid.PhoneStatus)
      registered = If(licPhid.PhoneStatus = 0, True, False)
    End If

    req.License = New Sandbox.MiaProvisioing.HandlerRequest.c_License
    With req.License
      .SchemeGUID = qs.Params.schemeguid
      .BrandID = qs.Params.brandid
      .PartnerID = qs.Params.partnerID
      .LanguageID = qs.Params.lang
      .SDKLicensedFunctionality = v2017.Cloud.Tools.GetSDKFunctionality(qs.Params.schemeguid, False)
      .SymmetricEncryptionCapabilities = "4103"
      .AsymmetricEncryptionCapabilities = "65600"
      .CustomerNumber = LicenseCode.CustomerNumber
      .LicenseKey = LicenseCode.LicenseKey
      ' Boolean flags are sent as the strings "1" or "0".
      .IsCurrentlyInTrialMode = CType(IIf(LicenseCode.IsTestKey, 1, 0), String)
      .IsLicenseKeyActive = CType(IIf(LicenseCode.IsActive, 1, 0), String)

      ' Both cached counts carry the same LicenseCounter value.
      .CachedValueAvailableNumOfLicenses = CStr(LicenseCode.LicenseCounter) 'Quantity of Licenses (locations) the customer is allowed to run Autoprov on
      .CachedValueTotalNumOfLicensesAllowed = CStr(LicenseCode.LicenseCounter) 'used locations of customer on server
      .HasThisInstallationBeenActivated = phoneStatus
      .WaitingPeriodDaysSinceLastSuccessfulLicCheck = "45"
    End With

    Dim action As v2017.Cloud.Enums.RequestType = v2017.Cloud.Enums.RequestType.Get_libL
    Dim licIn As v2017.Cloud.IncomingParams.Licensing = New v2017.Cloud.IncomingParams.Licensing
    ' This object holds the same license data as typed values. RegisteredPhones counts entries
    ' with status 0, so statuses 0, 0, 1 give 2. TrialRequestedOn is LicenseDate for test keys and
    ' 12/31/1899 otherwise.
    Dim lic As v2017.Cloud.Response_Licensing.License = New v2017.Cloud.Response_Licensing.License() With {
        .SchemeGUID = qs.Params.schemeguid,
        .BrandID = CType(qs.Params.brandid, Integer),
        .SDKLicensedFunctionality = v2017.Cloud.Tools.GetSDKFunctionality(qs.Params.schemeguid, False),
        .CustomerNumber = LicenseCode.CustomerNumber,
        .LicenseKey = LicenseCode.LicenseKey,
        .IsTrial = CType(IIf(LicenseCode.IsTestKey, 1, 0), Boolean),
        .IsActive = CType(IIf(LicenseCode.IsActive, 1, 0), Boolean),
        .ActionLicenseCheckSuccess = False,
        .ActionRegistrationSuccess = False,
        .ActionUnregistrationSuccess = False,
        .MachineID = qs.Params.phoneid,
        .ValidUntil = LicenseCode.ValidUntil,
        .Registered = registered,
        .NumberOfLicenses = LicenseCode.LicenseCounter,
        .InvoiceNumber = LicenseCode.InvoiceNumber,
        .RegisteredPhones = LicenseCode.LicenseCodePhoneIds.FindAll(Function(x) x.PhoneStatus = 0).Count,
        .LicenseDate = LicenseCode.LicenseDate,
        .TrialRequestedOn = CDate(IIf(LicenseCode.IsTestKey, LicenseCode.LicenseDate, #12/31/1899#))
      }
    ' A non-trial license whose scheme GUID appears in skipLicenseDateCheck gets the current time
    ' as its LicenseDate.
    If Not lic.IsTrial AndAlso Not license.skipLicenseDateCheck Is Nothing AndAlso Not license.skipLicenseDateCheck.Find(Function(x) x.SchemeGUID = qs.Params.schemeguid) Is Nothing Then
      lic.LicenseDate = Now()
    End If
    Dim xml As Xml.XmlDocument = v2017.Cloud.Tools.BuildXML(Nothing, action, licIn, req.SipAccount, lic, v2017.Cloud.Enums.XmlOutputFormat.NewLine)
    context.Response.Clear()
    context.Response.ContentType = "text/xml"
    context.Response.ContentEncoding = System.Text.Encoding.UTF8
    ' Together with Expires = -1, this stops the license response from being served from a cache.
    context.Response.Cache.SetCacheability(HttpCacheability.NoCache)
    context.Response.Expires = -1
    context.Response.Cache.SetAllowResponseInBrowserHistory(True)
    xml.Save(context.Response.Output)
    ' Response.End ends the request here, so nothing runs after the XML is written.
    context.Response.End()
  End Sub
 
  ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
    Get
      ' With False, ASP.NET creates a new handler instance for each request.
      Return False
    End Get
  End Property
End Class
