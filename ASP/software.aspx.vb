Imports System.IO
Imports System.Text
Imports Consts.ConfigManager


Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class software_aspx
    Inherits Global.software

    Private Shared __initialized As Boolean
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' The relative path identifies this handler to the page framework; the dependency list
        ' below is built only on the first construction in the application domain, because
        ' __initialized and __fileDependencies are Shared and every later instance reuses them.
        Me.AppRelativeVirtualPath = "~/software.aspx"
        If Not __initialized Then
            Dim dependencies(1) As String
            dependencies(0) = "~/software.aspx"
            dependencies(1) = "~/software.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' Server.ScriptTimeout is in seconds, so this sets a very long limit and keeps the runtime
        ' from aborting a request while a setup package is generated and built.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False turns off name-based event wiring, so Page_Init in the base class runs only
    ''' through its Handles Me.Init clause.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As software_aspx)
        Me.InitializeCulture()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 5381
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        ' Request processing goes straight to the base Page pipeline; all of the real work starts
        ' in the software class's Init handler.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace

''' <summary>
''' Page that reads an XML request from the body, checks the license and the device's scheme, builds
''' a setup package and returns it as binary; every failure is returned as an XML error document.
''' IRequiresSessionState gives the page read and write access to session state.
''' </summary>
Public Class software
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Loaded from application state only when the request body is non-empty;
    ''' ManageRequestInputStream relies on it for branding, module, brand and signing checks.
    ''' </summary>
    Private _license As AutoprovLibs.ServerLicense.Lic
    ''' <summary>
    ''' Set by initSession just before the scheme lookup and passed to BuildSoftwarePackage as the
    ''' folder holding the setups.
    ''' </summary>
    Private _softwareFolder As String
    ''' <summary>
    ''' Path of the request log; Page_Init sets it only when LOG_REQUESTS is on, so it stays Nothing
    ''' otherwise.
    ''' </summary>
    Private _tmp_log_path As String

    Protected ReadOnly Property Profile As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance As ASP.global_asax
        Get
            Return CType(Context.ApplicationInstance, ASP.global_asax)
        End Get
    End Property

    ''' <summary>
    ''' Each value is sent to the caller as ErrorCode, and its name, with underscores turned into
    ''' spaces, as ErrorString; for example, Wrong_phone_id gives the code 711 and the text "Wrong
    ''' phone id".
    ''' </summary>
    Private Enum ResponseErrorType
        Not_set = 0
        Exception = 111
        Service_is_not_available = 404
        You_are_not_allowed_to_use_this_service = 505
        Empty_input_stream = 611
        Expected_data_tables_not_found = 621
        Empty_phone_id = 701
        Wrong_phone_id = 711
        Parsing_white_list = 721
        APR_buffer_is_empty = 801
        Error_while_compiling_brand = 811
        Software_buffer_is_empty = 821
        Can_not_read_the_configuration_data = 901
    End Enum

#Region "Input data"
    Private Structure IncomingData
        Sub New(ByVal dataName As String, ByVal dataValue As String)
            Name = dataName
            Value = dataValue
        End Sub
        Public Name As String
        Public Value As String
    End Structure
#End Region

    ''' <summary>
    ''' Called in ManageRequestInputStream after the phone id is validated and before the scheme
    ''' lookup, so _softwareFolder is resolved before BuildSoftwarePackage needs it.
    ''' </summary>
    Private Sub initSession()

        '' -----------------------------
        '' SETUPS FOLDER
        HelpersAutoprov.SystemConfig.SetVariables(_softwareFolder, CONFIG_DATA_PATH)
        ' An empty result from the configuration falls back to a fixed setups folder on drive C.
        If _softwareFolder = "" Then _softwareFolder = "C:\NinjaAutoprovAppData\Setups\"
        '' -----------------------------

    End Sub

    ''' <summary>
    ''' The whole request is handled during Init; the response, either a package or an error
    ''' document, is written from here.
    ''' </summary>
    Protected Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        ' The log goes to logs\tmp.log under the application's physical folder.
        If LOG_REQUESTS Then _
            _tmp_log_path = Path.Combine(Request.PhysicalApplicationPath, "logs\tmp.log")


        ' An empty body is only logged; no license is loaded and no response body is written.
        If Request.InputStream.Length = 0 Then
            If LOG_REQUESTS Then _
                HelpersObnorelPublic.Log.WriteLine(_tmp_log_path,
                                                 "software.aspx",
                                                 "InputStream is empty")

            '' nothing more to do
        Else
            '' license
            '' ----------------------------------------
            _license = DirectCast(Application("AppVarName_License"), AutoprovLibs.ServerLicense.Lic)
            '' ----------------------------------------

            ManageRequestInputStream()
        End If
    End Sub


#Region "ManageRequest"
    ''' <summary>
    ''' Runs the checks in a fixed order and stops at the first failure: parse XML, find both
    ''' tables, read phone_id, look up the scheme, check the license, filter by the whitelist, read
    ''' the configuration, generate the APR data, build the package, then send it.
    ''' </summary>
    Private Sub ManageRequestInputStream()
        ' This outer handler catches failures in the log setup and the first log write, before the
        ' ACS log settings are known, so it reports with ACS logging off.
        Try

            ' Writes the body length to _tmp_log_path whether or not LOG_REQUESTS is on.
            HelpersObnorelPublic.Log.WriteLine(_tmp_log_path,
                                               "Request.InputStream.Length",
                                               Request.InputStream.Length)

            '' ****************
            '' ACS LOG
            Dim acsLogEnabled As Boolean = LOG_REQUESTS_ACS
            Dim acsLogFolder As String = LOG_REQUESTS_FOLDER
            ' The placeholder is replaced by the application's physical path; for example,
            ' "%App_Path%\logs\acs" becomes the site folder followed by "logs\acs".
            If acsLogFolder > "" AndAlso acsLogFolder.IndexOf("%App_Path%\") > -1 Then _
                acsLogFolder = Replace(acsLogFolder, "%App_Path%\", Request.PhysicalApplicationPath)

            ' The folder is never created here; if it is not set or does not exist, ACS logging is
            ' turned off for the rest of the request.
            If acsLogFolder = "" OrElse Not Directory.Exists(acsLogFolder) Then _
                acsLogEnabled = False
            '' ****************

            Try
                Dim target_scheme As AutoprovLibs.v2.Structures.DB.Scheme

                Dim incoming_xml As DataSet = Nothing
                Dim request_param As DataTable = Nothing
                Dim ninja_params As DataTable = Nothing


                Try

                    ' Clearing XmlResolver stops the reader from resolving external resources that
                    ' the body refers to; ReadXml then builds one DataTable per repeated element.
                    Dim srcXmlReader As System.Xml.XmlTextReader = New Xml.XmlTextReader(Request.InputStream)
                    srcXmlReader.XmlResolver = Nothing
                    incoming_xml = New DataSet
                    incoming_xml.ReadXml(srcXmlReader)

                    If acsLogEnabled Then
                        Try
                            ' The request copy is named from a yyyyMMdd_HHmmss timestamp, and a
                            ' failed write is ignored so that logging cannot fail the request.
                            Dim acsLogFile As String = Path.Combine(acsLogFolder, String.Format("{0}_REQUEST_external.xml", Format(Now, "yyyyMMdd_HHmmss")))
                            incoming_xml.WriteXml(acsLogFile, XmlWriteMode.IgnoreSchema)
                        Catch ex As Exception
                        End Try
                    End If

                Catch ex As Exception
                    ' Any XML parsing failure is reported as Empty_input_stream (611) together
                    ' with the parser's message.
                    ResponseErrorXML(ResponseErrorType.Empty_input_stream, acsLogEnabled, acsLogFolder, ex.Message)
                    Exit Sub
                Finally

                End Try

                If Not incoming_xml Is Nothing Then
                    ' A table is accepted only if it has both name and value columns; otherwise
                    ' its variable stays Nothing.
                    If incoming_xml.Tables.Contains("request_param") AndAlso incoming_xml.Tables("request_param").Columns.Contains("name") AndAlso incoming_xml.Tables("request_param").Columns.Contains("value") Then _
                        request_param = incoming_xml.Tables("request_param")

                    If incoming_xml.Tables.Contains("ninja_param") AndAlso incoming_xml.Tables("ninja_param").Columns.Contains("name") AndAlso incoming_xml.Tables("ninja_param").Columns.Contains("value") Then _
                        ninja_params = incoming_xml.Tables("ninja_param")
                End If

                ' Or evaluates both tests; if either table is missing or lacks a column, the reply
                ' is Expected_data_tables_not_found (621).
                If request_param Is Nothing Or ninja_params Is Nothing Then
                    '' One of these data tables is missing 
                    ResponseErrorXML(ResponseErrorType.Expected_data_tables_not_found, acsLogEnabled, acsLogFolder)
                    Exit Sub
                End If

                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************


                Dim phone_id_rows As DataRow() = request_param.Select("name='phone_id'")
                Dim phone_id As String = ""
                ' Only the first phone_id row is used; later duplicates are ignored.
                If phone_id_rows.Length > 0 Then
                    phone_id = phone_id_rows(0)("value")
                End If
                ' A missing phone_id row and an empty value both lead to Empty_phone_id (701).
                If phone_id = "" Then
                    '' setups will be generated one by one, the phone_id it's obbligatory
                    ResponseErrorXML(ResponseErrorType.Empty_phone_id, acsLogEnabled, acsLogFolder)
                    Exit Sub
                End If


                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************

                '' get scheme, setup_template, brand and device_family from database
                ''

                initSession()


                ' A scheme with an empty GUID means that no scheme matched the phone id, and the
                ' reply is Wrong_phone_id (711).
                target_scheme = AutoprovLibs.v2.Queries.Scheme.GetScheme(phone_id, False, False)
                If target_scheme.GUID = "" Then
                    ResponseErrorXML(ResponseErrorType.Wrong_phone_id, acsLogEnabled, acsLogFolder)
                    Exit Sub
                End If


                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************

                '' license
                Dim is_license_valid As Boolean = True

                ' Branding needs both the scheme's isBrand flag and the license's enableBranding
                ' flag.
                Dim isBrandEnabled As Boolean = target_scheme.isBrand And _license.enableBranding
                Dim isACSModuleEnabled As Boolean = AutoprovLibs.ServerLicense.ModuleIsenabled(_license, AutoprovLibs.ServerLicense.Enums.Modules.ACS)

                ' The request is refused only when neither branding nor the ACS module is
                ' available; for example, a brand scheme under a license without branding, and
                ' with ACS off, gets 505.
                If Not isBrandEnabled And Not isACSModuleEnabled Then
                    ResponseErrorXML(ResponseErrorType.You_are_not_allowed_to_use_this_service, acsLogEnabled, acsLogFolder)
                    Exit Sub
                End If


                ' The whitelist is read from App_Data on every request.
                Dim xmlConfig As String = Path.Combine(Request.PhysicalApplicationPath, "App_Data\white_list_params.xml")
                ' Clone copies the columns of ninja_param but none of its rows, so only
                ' whitelisted rows end up in white_list_param.
                Dim white_list_param As DataTable = ninja_params.Clone
                Try
                    Dim whitelistDS As DataSet = New DataSet
                    whitelistDS.ReadXml(xmlConfig)

                    ' If the whitelist file has no ninja_param table, no parameter passes and the
                    ' request goes on with an empty list instead of failing.
                    If whitelistDS.Tables.Contains("ninja_param") Then
                        For Each row As DataRow In ninja_params.Rows
                            ' Quotes in a name are doubled for the Select filter; for example, a'b
                            ' becomes name='a''b'. The match is an exact name lookup.
                            If whitelistDS.Tables("ninja_param").Select(String.Format("name='{0}'", row("name").ToString().Replace("'", "''"))).Length > 0 Then _
                                white_list_param.ImportRow(row)

                        Next
                    End If
                Catch ex As Exception
                    ' A missing or unreadable whitelist file is reported as Parsing_white_list
                    ' (721).
                    ResponseErrorXML(ResponseErrorType.Parsing_white_list, acsLogEnabled, acsLogFolder)
                    Exit Sub
                End Try

                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************


                '' autenticazione web service passata come parametro
                Dim isServiceAuthEnabled As Boolean = False
                Dim serviceAuthPswd As String = ""
                Dim serviceAuthUsername As String = ""


                ' Collects each whitelisted parameter as a "name=value" line; the text is passed
                ' to GenerateAPR.
                Dim whitelistedParams As New StringBuilder
                For Each nParam As DataRow In white_list_param.Rows
                    ' Parameter names are compared in lower case, so any mix of upper and lower
                    ' case matches; the Enabled flag is true only when the value equals 1.
                    If nParam("name") > "" AndAlso nParam("name").ToString.ToLower = "\ProjectSpecial\ACSAuth\Enabled".ToLower Then _
                        isServiceAuthEnabled = (nParam("value") = 1)

                    '' attivo qua solo se il modulo ACS è nobiettivo di licenza
                    If nParam("name") > "" AndAlso nParam("name").ToString.ToLower = "\ProjectSpecial\ACSAuth\Username".ToLower Then _
                        serviceAuthUsername = nParam("value")

                    If nParam("name") > "" AndAlso nParam("name").ToString.ToLower = "\ProjectSpecial\ACSAuth\Password".ToLower Then _
                        serviceAuthPswd = nParam("value")

                    whitelistedParams.AppendFormat("{0}={1}{2}", nParam("name"), nParam("value"), Environment.NewLine)
                Next

                ' The service authentication flag is kept only when the ACS module is licensed.
                isServiceAuthEnabled = isServiceAuthEnabled And isACSModuleEnabled


                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************


                Dim target_scheme_params As DataRow = Queries2.XWCG.getParams(target_scheme.GUID, "", AutoprovConsts.ParamsTypes.Scheme, AutoprovConsts.MessageTypes.None)
                Dim oTemplate As DataRow = Queries2.XWCG.getParams(target_scheme.GUID, "", AutoprovConsts.ParamsTypes.Template, AutoprovConsts.MessageTypes.None)

                Dim oScheme_params As String = ""
                Dim oTemplate_params As String = ""
                If Not target_scheme_params Is Nothing Then oScheme_params = target_scheme_params("Params")
                If Not oTemplate Is Nothing Then oTemplate_params = oTemplate("Params")
                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************

                Dim ninjaCfg As String = ""
                Dim ninjaUserCfg As String = ""
                ' In VB, Nothing assigned to an Integer gives 0, so these values start at zero
                ' before they are passed to GetAppConfiguration.
                Dim ninjaHistoryCfg As Integer = Nothing
                Dim ninjaMaxsetupsCfg As Integer = Nothing
                Dim ninjaKeepfilesCfg As Integer = Nothing
                Dim ninjaHOTingCfg As Integer = Nothing
                Dim ninjaHOTingQueueCfg As Integer = Nothing
                ' When the call returns False, the reply is Can_not_read_the_configuration_data
                ' (901).
                If Not HelpersAutoprov.Config.GetAppConfiguration(ninjaCfg, _
                                                                  ninjaUserCfg, _
                                                                  ninjaHistoryCfg, _
                                                                  ninjaMaxsetupsCfg, _
                                                                  ninjaKeepfilesCfg, _
                                                                  False, _
                                                                  ninjaHOTingCfg, ninjaHOTingQueueCfg) Then
                    ResponseErrorXML(ResponseErrorType.Can_not_read_the_configuration_data, acsLogEnabled, acsLogFolder)
                    Exit Sub
                End If


                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************


                Dim brand As String = _license.Brands(0).BrandName

                ' The default is replaced only by an enabled brand whose positive BrandID equals
                ' the scheme's brandId.
                Dim lb As AutoprovLibs.ServerLicense.LicBrand = _license.Brands.Find(Function(x) x.Enabled _
                And x.BrandID > 0 _
                And x.BrandID = target_scheme.brandId)

                If Not (lb Is Nothing) Then _
                    brand = lb.BrandName


                Dim setup_content As Byte() = Nothing
                Dim setup_name As String = ""

                ' Uses the same rule as isBrandEnabled; this value drives SetValues, the version
                ' template and the build.
                Dim isBrand As Boolean = target_scheme.isBrand And _license.enableBranding


                Dim setup_brandName As String = ""
                Dim setup_brandLongName As String = ""
                Dim setup_brandShortName As String = ""
                Dim setup_key_register As Boolean = False
                Dim setup_sign_enabled As Boolean = _license.enableSignSoftware


                ' The brand name strings and the key-register flag start empty or False and are
                ' handed to SetValues before BuildSoftwarePackage uses them.
                HelpersAutoprov.SoftwareNEW.SetValues(_license, _
                                     isBrand, _
                                     target_scheme.brandId, _
                                     oTemplate_params, _
                                     setup_brandName, _
                                     setup_brandLongName, _
                                     setup_brandShortName, _
                                     setup_key_register)


                Dim versionForced As String = HelpersAutoprov.Params.GetParamValue(oTemplate_params, "\CompilerValue\AlternativeSetup", HelpersAutoprov.Params.paramsListDelimiter.values_key)
                ' IIf evaluates both branches, so GetParamValue always runs, but its result is
                ' used only for branded setups; otherwise the template is empty.
                Dim versionTemplate As String = IIf(isBrand, HelpersAutoprov.Params.GetParamValue(oTemplate_params, "\CompilerValue\SetupTemplate", HelpersAutoprov.Params.paramsListDelimiter.values_key), "")

                ' The chosen version info provides SoftwareVersionInt and MSIEnabled for
                ' GenerateAPR and is also passed to the build.
                Dim version_info As AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo = HelpersAutoprov.SoftwareNEW.GetVersionInfo(brand, target_scheme.setupTemplate, versionForced, versionTemplate)

                Dim pack_type As AutoprovLibs.v2.Setup.SoftwarePackageType = AutoprovLibs.v2.Setup.SoftwarePackageType.Action__autoprov_Setup

                Dim msi_enabled As Boolean = version_info.MSIEnabled


                ' Only the whitelisted parameters are sent here, along with the template and
                ' scheme parameter text.
                Dim setup_APR_content As Byte() = HelpersAutoprov.SoftwareNEW.GenerateAPR(_license,
                                                                   pack_type,
                                                                   version_info.SoftwareVersionInt,
                                                                   msi_enabled,
                                                                   target_scheme,
                                                                   oTemplate_params,
                                                                   oScheme_params,
                                                                   whitelistedParams.ToString(), True)

                ' A Nothing or zero-length result is reported as APR_buffer_is_empty (801).
                If setup_APR_content Is Nothing OrElse setup_APR_content.Length = 0 Then
                    ResponseErrorXML(ResponseErrorType.APR_buffer_is_empty, acsLogEnabled, acsLogFolder)
                    Exit Sub
                End If

                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************

                Dim buildEx As Exception = Nothing
                ' OutputType.byte_array is requested, so the package comes back in setup_content
                ' under the name setup_name, and any failure comes back in buildEx instead of
                ' being thrown.
                AutoprovLibs.v2.Setup.BuildSoftwarePackage(pack_type,
                                        target_scheme.GUID,
                                        isBrand,
                                        brand,
                                        setup_brandName,
                                        setup_brandLongName,
                                        _softwareFolder,
                                        version_info,
                                        setup_APR_content,
                                        oTemplate_params,
                                        setup_sign_enabled,
                                        AutoprovLibs.v2.Setup.OutputType.byte_array,
                                        setup_name,
                                        setup_content,
                                        buildEx)

                '' ****************************************************************************
                '' ****************************************************************************
                '' ****************************************************************************

                If Not buildEx Is Nothing Then
                    ' A build error is checked before the output buffer, so an exception is
                    ' reported as 811 with its message even when some bytes were returned.
                    ResponseErrorXML(ResponseErrorType.Error_while_compiling_brand, acsLogEnabled, acsLogFolder, buildEx.Message)
                    Exit Sub
                End If


                ' An empty package with no build error is reported as Software_buffer_is_empty
                ' (821).
                If (setup_content Is Nothing OrElse setup_content.Length = 0) Then
                    ResponseErrorXML(ResponseErrorType.Software_buffer_is_empty, acsLogEnabled, acsLogFolder)
                    Exit Sub
                Else
                    If LOG_REQUESTS Then _
                        HelpersObnorelPublic.Log.WriteLine(_tmp_log_path,
                                                 "ManageRequestInputStream()",
                                                 String.Format("SUCCESS: Response length {0} bytes", setup_content.Length))
                    ' This is the only success path: the package bytes are sent as binary under
                    ' the name the build produced.
                    HelpersObnorelPublic.HTTP.ResponseBYTE(setup_content, setup_name, HelpersObnorelPublic.HTTP.ResponseType.Binary, Nothing)
                End If

            Catch ex As Exception
                ' Any other failure after ACS logging is resolved is reported as Exception (111),
                ' using the ACS log settings that were found earlier.
                ResponseErrorXML(ResponseErrorType.Exception, acsLogEnabled, acsLogFolder, ex.Message)

            Finally

            End Try


        Catch ex As Exception
            ResponseErrorXML(ResponseErrorType.Exception, False, "", ex.Message)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Writes the error to the request log, builds a small XML document, saves it to the ACS folder
    ''' when asked, and sends it as a UTF-8 file named error.xml.
    ''' </summary>
    Private Sub ResponseErrorXML(ByVal errorCode As ResponseErrorType,
                                 ByVal acsLogSave As Boolean,
                                 ByVal acsLogSaveFolder As String,
                                 Optional ByVal exceptionMessage As String = "")

        ' A failure while logging is ignored, so the error reply is still sent.
        Try
            If LOG_REQUESTS Then _
                HelpersObnorelPublic.Log.WriteLine(_tmp_log_path,
                                                 "ManageRequestInputStream()",
                                                 Replace(System.Enum.GetName(GetType(ResponseErrorType), errorCode), "_", " "))

        Catch ex As Exception

        End Try


        Dim xmlDoc As New Xml.XmlDocument
        Dim elm As Xml.XmlElement = xmlDoc.CreateElement("NinjaAutoprov")
        xmlDoc.AppendChild(elm)

        Dim elmError As Xml.XmlElement = xmlDoc.CreateElement("Error")
        elm.AppendChild(elmError)

        ' The timestamp is local time with no time zone.
        AppendNode(elmError, "TimeStamp", Format(Now, "yyyy-MM-ddTHH:mm:ss"))
        ' Converting the enum to a String in VB gives its number, so ErrorCode carries a value
        ' such as 621, not the name.
        AppendNode(elmError, "ErrorCode", errorCode)
        AppendNode(elmError, "ErrorString", Replace(System.Enum.GetName(GetType(ResponseErrorType), errorCode), "_", " "))
        ' The Exception element appears only when a message was passed.
        If exceptionMessage > "" Then AppendNode(elmError, "Exception", exceptionMessage)

        If acsLogSave Then
            Dim acsLogInputFilename As String = String.Format("services_webrequest_response_{0}.xml", Format(Now, "yyyyMMdd_HHmmss"))
            Try
                ' A failure to save is ignored, so the reply does not depend on the log folder.
                xmlDoc.Save(Path.Combine(acsLogSaveFolder, acsLogInputFilename))
            Catch ex As Exception

            End Try

        End If


        ' The document is encoded as UTF-8 to match the encoding given to ResponseBYTE.
        Dim buff() As Byte = System.Text.Encoding.UTF8.GetBytes(xmlDoc.OuterXml)
        HelpersObnorelPublic.HTTP.ResponseBYTE(buff, "error.xml", HelpersObnorelPublic.HTTP.ResponseType.XML, System.Text.Encoding.UTF8)

    End Sub

    ''' <summary>
    ''' Creates the element in the parent's owner document and appends it before setting its text.
    ''' </summary>
    Private Sub AppendNode(ByVal parentNode As Xml.XmlElement, ByVal nodeName As String, ByVal innerText As String)
        Dim elmNode As Xml.XmlElement = parentNode.OwnerDocument.CreateElement(nodeName)
        parentNode.AppendChild(elmNode)
        elmNode.InnerText = innerText
        ' IsEmpty = False makes an element with empty text serialize as an opening and closing tag
        ' pair, not as a self-closing tag.
        elmNode.IsEmpty = False
    End Sub
#End Region

End Class
