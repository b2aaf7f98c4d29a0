Imports System.Xml.Serialization

Namespace AutoprovLibs

    Namespace Sandbox.MiaProvisioing
        ''' <summary>
        ''' The body that the partner's SDK posts to handler_mia_autoprov.ashx, as URL-encoded JSON.
        ''' </summary>
        Public Class HandlerRequest
            ''' <summary>
            ''' The partner test page leaves this as Nothing and fills only SipAccount, so its JSON
            ''' carries License as null.
            ''' </summary>
            Public Property License As c_License
            Public Property SipAccount As c_SipAccount

            ''' <summary>
            ''' Every member is a String, so counts and flags travel as text and any conversion is
            ''' left to whoever reads them.
            ''' </summary>
            Public Class c_License
                Public Property SchemeGUID As String
                Public Property BrandID As String
                Public Property PartnerID As String
                Public Property LanguageID As String
                Public Property SDKLicensedFunctionality As String
                Public Property SymmetricEncryptionCapabilities As String
                Public Property AsymmetricEncryptionCapabilities As String
                Public Property CustomerNumber As String
                Public Property LicenseKey As String
                Public Property IsCurrentlyInTrialMode As String
                Public Property IsLicenseKeyActive As String
                Public Property CachedValueAvailableNumOfLicenses As String
                Public Property CachedValueTotalNumOfLicensesAllowed As String
                Public Property HasThisInstallationBeenActivated As String
                Public Property WaitingPeriodDaysSinceLastSuccessfulLicCheck As String
            End Class

            ''' <summary>
            ''' XmlRoot names the root element SipAccount when XmlSerializer writes this class.
            ''' BuildXML imports the document element that GenericToXML makes from it.
            ''' </summary>
            <XmlRoot("SipAccount")>
            Public Class c_SipAccount
                Public Property UniqueIDOfAccount As String
                Public Property Registrar As String
                Public Property Realm As String
                Public Property UserName As String
                Public Property Password As String
                Public Property AuthUSer As String
                Public Property INTEGERUsername As String
                Public Property INTEGERPassword As String
                Public Property INTEGERArchiveURL As String
                Public Property DisableVideo As String
                Public Property SocketType As String
                Public Property SIPPort As String
                Public Property RegisterExpires As String
                Public Property DNSServer As String
                Public Property Anonymous As String
                Public Property DTMFInbandOutband As String
                Public Property UseExternalIP As String
            End Class
        End Class

        ''' <summary>
        ''' The handler's parameters, read from the current request's query string.
        ''' </summary>
        Public Class QueryString
            ''' <summary>
            ''' Created along with the object so the constructor can fill it in place.
            ''' </summary>
            Public Params As New c_Params

            ''' <summary>
            ''' Reads HttpContext.Current, so it works only during a request. Keys are matched
            ''' without regard to case, and an absent key leaves its field Nothing.
            ''' </summary>
            Public Sub New()
                Dim qs As Specialized.NameValueCollection = HttpContext.Current.Request.QueryString
                With Params
                    .schemeguid = qs("schemeguid")
                    .phoneid = qs("phoneid")
                    .prevphoneid = qs("prevphoneid")
                    .brandid = qs("brandid")
                    .licensekey = qs("licensekey")
                    .partnerID = qs("partnerID")
                    .lang = qs("lang")
                End With
            End Sub

            Public Class c_Params
                Public schemeguid As String
                Public phoneid As String
                Public prevphoneid As String
                Public brandid As String
                Public licensekey As String
                Public partnerID As String
                Public lang As String
            End Class
        End Class
    End Namespace

    Namespace v2.Structures.Sync
        Public Class SyncResult
            Public CountLicenseCodesPhoneIDs As Integer
        End Class
    End Namespace

    Namespace v2017.Structures
        ''' <summary>
        ''' A licence code with the phone ids registered on it (XWCG_LicenseCodes and
        ''' XWCG_LicenseCodesPhoneIds).
        ''' </summary>
        Public Class LicenseCode
            Public GUID As String
            ''' <summary>
            ''' Starts as an empty list, so an empty LicenseCode returned for an unknown key still
            ''' supports Exists and FindAll in Services.DoTask.
            ''' </summary>
            Public LicenseCodePhoneIds As New List(Of LicenseCodePhoneId)
            Public CustomerNumber As String
            Public LicenseKey As String
            Public IsTestKey As Boolean
            Public IsActive As Boolean
            Public LicenseCounter As Integer
            Public ValidUntil As Date
            Public InvoiceNumber As String
            Public LicenseDate As Date
        End Class

        Public Class LicenseCodePhoneId
            Public PhoneId As String
            ''' <summary>
            ''' Services.DoTask counts only entries with status 0 as registered.
            ''' </summary>
            Public PhoneStatus As Integer
        End Class
    End Namespace

    Namespace v2017.Queries
        Public Class PhoneLicensing
            ''' <summary>
            ''' The licence with that key for that scheme and brand, with its phone ids; an empty
            ''' LicenseCode where there is none.
            ''' </summary>
            Public Shared Function GetPhoneLicense(schemeGUID As String, phoneId As String, prevPhoneId As String, brandId As Integer, licenseKey As String) As Structures.LicenseCode
                ' Created first so that the no-match case returns an instance with an empty phone
                ' list rather than Nothing.
                Dim ret As New Structures.LicenseCode
                ' Matches on key, scheme and brand together, so a key held under another scheme or
                ' brand is not found.
                Dim codes As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_LicenseCodes), "LicenseKey=@p0 AND SchemeGUID=@p1 AND BrandID=@p2", "", licenseKey, schemeGUID, brandId)
                If codes.Rows.Count = 0 Then Return ret

                ' When several rows match, only the first is read.
                Dim row As DataRow = codes.Rows(0)
                ' These assignments convert from Object on the fly, so each column must hold a
                ' value that converts to the field's type.
                ret.GUID = row("GUID")
                ret.CustomerNumber = row("CustomerNumber")
                ret.LicenseKey = row("LicenseKey")
                ret.IsTestKey = row("IsTestKey")
                ret.IsActive = row("IsActive")
                ret.LicenseCounter = row("LicenseCounter")
                ret.ValidUntil = row("ValidUntil")
                ret.InvoiceNumber = row("InvoiceNumber")
                ret.LicenseDate = row("LicenseDate")

                ' The phone ids are looked up by the licence's GUID, which is why they can only be
                ' read after the code row.
                Dim phones As DataTable = HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_LicenseCodesPhoneIds), "LicenseCodeGUID=@p0", "PhoneId", ret.GUID)
                For Each phone As DataRow In phones.Rows
                    ' Each row becomes one entry, so rows repeated in the table stay repeated in
                    ' the list.
                    ret.LicenseCodePhoneIds.Add(New Structures.LicenseCodePhoneId With {.PhoneId = phone("PhoneId"), .PhoneStatus = phone("PhoneStatus")})
                Next
                Return ret
            End Function
        End Class
    End Namespace

    Namespace v2017.Cloud
        Public Class Enums
            ''' <summary>
            ''' Get_libL is the only member and has value 0, so it is also what a failed
            ''' Enum.TryParse leaves in Services.DoTask.
            ''' </summary>
            Public Enum RequestType
                Get_libL
            End Enum

            Public Enum XmlOutputFormat
                NewLine
            End Enum
        End Class

        Public Class IncomingParams
            ''' <summary>
            ''' Services.DoTask fills this from the request, and BrandID stays 0 unless the action
            ''' parses.
            ''' </summary>
            Public Class Licensing
                Public SchemeGUID As String
                Public BrandID As Integer
                Public LicenseKey As String
                Public PhoneID As String
            End Class
        End Class

        Public Class Response_Licensing
            ''' <summary>
            ''' Services.DoTask sets every field here except the three Action...Success flags and
            ''' TrialRequestedOn, which keep False and the default Date.
            ''' </summary>
            <XmlRoot("License")>
            Public Class License
                Public SchemeGUID As String
                Public BrandID As Integer
                Public SDKLicensedFunctionality As String
                Public CustomerNumber As String
                Public LicenseKey As String
                Public IsTrial As Boolean
                Public IsActive As Boolean
                Public ActionLicenseCheckSuccess As Boolean
                Public ActionRegistrationSuccess As Boolean
                Public ActionUnregistrationSuccess As Boolean
                Public MachineID As String
                Public ValidUntil As Date
                Public Registered As Boolean
                Public NumberOfLicenses As Integer
                Public InvoiceNumber As String
                Public RegisteredPhones As Integer
                Public LicenseDate As Date
                Public TrialRequestedOn As Date
            End Class
        End Class

        Public Class Tools
            ''' <summary>
            ''' The value of \SDK\LicensedFunctionality in the scheme's params (its template's when
            ''' fromTemplate is True); "" where there is none.
            ''' </summary>
            Public Shared Function GetSDKFunctionality(schemeGUID As String, fromTemplate As Boolean) As String
                ' fromTemplate selects the Template (1) row rather than the Scheme (0) row.
                ' Services.DoTask passes False, so it reads the scheme's own params.
                Dim row As DataRow = Queries2.XWCG.getParams(schemeGUID, "", If(fromTemplate, AutoprovConsts.ParamsTypes.Template, AutoprovConsts.ParamsTypes.Scheme), AutoprovConsts.MessageTypes.None)
                If row Is Nothing Then Return ""
                ' GetParamValue compares the whole key without regard to case and splits each line
                ' at its first "=". For example, the line \sdk\licensedfunctionality=A=B yields
                ' "A=B".
                Return HelpersAutoprov.Params.GetParamValue(row("Params").ToString(), "\SDK\LicensedFunctionality", HelpersAutoprov.Params.paramsListDelimiter.values_key)
            End Function

            ''' <summary>
            ''' A root element named after the action, holding the error where there is one, then the
            ''' licence and the SIP account, each member an element.
            ''' </summary>
            Public Shared Function BuildXML(errorMessage As String, action As Enums.RequestType, licIn As IncomingParams.Licensing, sipAccount As Sandbox.MiaProvisioing.HandlerRequest.c_SipAccount, lic As Response_Licensing.License, format As Enums.XmlOutputFormat) As XmlDocument
                Dim doc As New XmlDocument
                ' The root element takes the action's name, for example Get_libL.
                Dim root As XmlElement = doc.AppendChild(doc.CreateElement(action.ToString()))
                ' In VB a Nothing string compares equal to "", so both Nothing and "" leave out
                ' the Error element.
                If errorMessage > "" Then root.AppendChild(doc.CreateElement("Error")).InnerText = errorMessage
                ' ImportNode copies the node into this document, because appending a node that
                ' belongs to the document GenericToXML returned would throw.
                If lic IsNot Nothing Then root.AppendChild(doc.ImportNode(HelpersObnorelPublic.Data.GenericToXML(lic, "").DocumentElement, True))
                ' The SIP account follows the licence, giving the order Error, License,
                ' SipAccount. Services.DoTask passes Nothing here in both of its calls.
                If sipAccount IsNot Nothing Then root.AppendChild(doc.ImportNode(HelpersObnorelPublic.Data.GenericToXML(sipAccount, "").DocumentElement, True))
                Return doc
            End Function
        End Class
    End Namespace

End Namespace
