Imports System.Security.Cryptography

Namespace AutoprovLibs

    ''' <summary>
    ''' The server licence, as the licence server hands it to Application("AppVarName_License").
    ''' </summary>
    Public Class ServerLicense
        Public Class Enums
            ''' <summary>
            ''' Single has value 0, so a Lic whose serverType was never assigned reads as Single.
            ''' </summary>
            Public Enum ServerType
                [Single] = 0
                Multiple = 1
            End Enum

            ''' <summary>
            ''' ACS is the only module, and ModuleIsenabled tests a licence for it.
            ''' </summary>
            Public Enum Modules
                ACS
            End Enum
        End Class

        ''' <summary>
        ''' This is a Structure, so assigning a Lic copies its fields, but the copies still share
        ''' the same List instances.
        ''' </summary>
        Public Structure Lic
            Public serverType As Enums.ServerType
            Public enableBranding As Boolean
            Public enableSignSoftware As Boolean
            ''' <summary>
            ''' SoftwareNEW.SetValues finds a brand here by BrandID and uses its BrandName as the
            ''' default for all three brand names.
            ''' </summary>
            Public Brands As List(Of LicBrand)
            Public skipLicenseDateCheck As List(Of LicScheme)
            ''' <summary>
            ''' Nothing here means no module is enabled, which is why ModuleIsenabled checks for it
            ''' before calling Contains.
            ''' </summary>
            Public Modules As List(Of Enums.Modules)
        End Structure

        Public Class LicBrand
            Public Enabled As Boolean
            Public BrandID As Integer
            Public BrandName As String
        End Class

        Public Class LicScheme
            Public SchemeGUID As String
        End Class

        ''' <summary>
        ''' Returns True only when the list exists and holds the module. For example, Modules set to
        ''' Nothing and an empty list both give False for ACS.
        ''' </summary>
        Public Shared Function ModuleIsenabled(lic As Lic, [module] As Enums.Modules) As Boolean
            Return lic.Modules IsNot Nothing AndAlso lic.Modules.Contains([module])
        End Function
    End Class

    Namespace v2
        Public Class Config
            ''' <summary>
            ''' Ignores reload and index and returns a new, empty Config on every call.
            ''' </summary>
            Public Shared Function GetConfig(reload As Boolean, index As Integer) As Structures.Config
                Return New Structures.Config
            End Function
        End Class

        Namespace Structures
            Public Class Config
                Public Class Enums
                    ''' <summary>
                    ''' HelpersAutoprov.Application.v2.SetApplicationGlobalVariable builds its
                    ''' application key from these names. For example, Zetron gives
                    ''' "AppVarName_Config_Zetron".
                    ''' </summary>
                    Public Enum InteractionType
                        Broadsoft
                        Zetron
                        Grandstream
                        XWCG
                    End Enum
                End Class
            End Class
        End Namespace
    End Namespace

    Namespace v2017.Cloud

        ''' <summary>
        ''' ~/encrypt.aspx: the text (query string or form field "text") AES-encrypted under the key
        ''' and IV of the appSettings AES_KEY and AES_IV (Base64), answered in Base64.
        ''' </summary>
        Public Class AESCrypto
            ''' <summary>
            ''' Reads HttpContext.Current, so it must run inside a request.
            ''' </summary>
            Public Shared Sub DoTask()
                Dim context As HttpContext = HttpContext.Current
                ' The query string wins over the form. With neither present the text is empty, and
                ' zero bytes still encrypt to one 16-byte block, because Aes.Create defaults to
                ' CBC with PKCS7 padding.
                Dim plain As Byte() = Text.Encoding.UTF8.GetBytes(If(If(context.Request.QueryString("text"), context.Request.Form("text")), ""))
                Using aes As Aes = Aes.Create()
                    ' Both settings must hold valid Base64 that decodes to a 16-, 24- or 32-byte
                    ' key and a 16-byte IV, or the assignment throws.
                    aes.Key = Convert.FromBase64String(ConfigurationManager.AppSettings("AES_KEY"))
                    aes.IV = Convert.FromBase64String(ConfigurationManager.AppSettings("AES_IV"))
                    Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)
                    context.Response.ContentType = "text/plain"
                    context.Response.Write(Convert.ToBase64String(cipher))
                End Using
                ' Skips the remaining pipeline events and goes straight to EndRequest.
                context.ApplicationInstance.CompleteRequest()
            End Sub
        End Class

        ''' <summary>
        ''' ~/svc.aspx?action=Get_libL&amp;schemeguid=&amp;brandid=&amp;licensekey=&amp;phoneid=: the
        ''' licence of that key for that phone, as the licensing XML.
        ''' </summary>
        Public Class Services
            ''' <summary>
            ''' Must run inside a request. request(...) searches the query string, form, cookies and
            ''' server variables, so each parameter may come from any of them.
            ''' </summary>
            Public Shared Sub DoTask()
                Dim context As HttpContext = HttpContext.Current
                Dim request As HttpRequest = context.Request
                Dim licIn As New IncomingParams.Licensing With {.SchemeGUID = request("schemeguid"), .LicenseKey = request("licensekey"), .PhoneID = request("phoneid")}
                Dim action As Enums.RequestType
                Dim xml As XmlDocument
                ' TryParse alone accepts numeric text such as "7" and yields an undefined value,
                ' so IsDefined also rejects it. Matching ignores case, so "get_libl" passes.
                If [Enum].TryParse(request("action"), True, action) AndAlso [Enum].IsDefined(GetType(Enums.RequestType), action) Then
                    ' brandid is parsed only on this branch, so the error branch reports BrandID
                    ' 0.
                    licIn.BrandID = CInt(request("brandid"))
                    ' When no licence matches, an empty LicenseCode comes back, so the fields
                    ' below take their defaults: Nothing strings, False flags, zero counts and the
                    ' default Date.
                    Dim code As Structures.LicenseCode = Queries.PhoneLicensing.GetPhoneLicense(licIn.SchemeGUID, licIn.PhoneID, "", licIn.BrandID, licIn.LicenseKey)
                    ' A phone counts as registered when its entry has PhoneStatus 0. For example,
                    ' entries A with 0, B with 1 and C with 0 give RegisteredPhones 2, and
                    ' Registered is True for MachineID A or C but not B.
                    Dim lic As New Response_Licensing.License With {
                        .SchemeGUID = licIn.SchemeGUID,
                        .BrandID = licIn.BrandID,
                        .SDKLicensedFunctionality = Tools.GetSDKFunctionality(licIn.SchemeGUID, False),
                        .CustomerNumber = code.CustomerNumber,
                        .LicenseKey = code.LicenseKey,
                        .IsTrial = code.IsTestKey,
                        .IsActive = code.IsActive,
                        .MachineID = licIn.PhoneID,
                        .ValidUntil = code.ValidUntil,
                        .Registered = code.LicenseCodePhoneIds.Exists(Function(x) x.PhoneStatus = 0 And x.PhoneId = licIn.PhoneID),
                        .NumberOfLicenses = code.LicenseCounter,
                        .InvoiceNumber = code.InvoiceNumber,
                        .RegisteredPhones = code.LicenseCodePhoneIds.FindAll(Function(x) x.PhoneStatus = 0).Count,
                        .LicenseDate = code.LicenseDate
                    }
                    ' Passing Nothing as the error leaves out the Error element, so only the
                    ' License element sits under the root.
                    xml = Tools.BuildXML(Nothing, action, licIn, Nothing, lic, Enums.XmlOutputFormat.NewLine)
                Else
                    ' A failed parse leaves action at 0, which is Get_libL. For example,
                    ' action=foo gives a Get_libL root holding just an Error element with the text
                    ' "Unknown action: foo".
                    xml = Tools.BuildXML("Unknown action: " & request("action"), action, licIn, Nothing, Nothing, Enums.XmlOutputFormat.NewLine)
                End If
                context.Response.ContentType = "text/xml"
                context.Response.ContentEncoding = Text.Encoding.UTF8
                ' Saving to Response.Output writes through the response's TextWriter, which uses
                ' the UTF-8 encoding set above.
                xml.Save(context.Response.Output)
                context.ApplicationInstance.CompleteRequest()
            End Sub
        End Class

    End Namespace

End Namespace
