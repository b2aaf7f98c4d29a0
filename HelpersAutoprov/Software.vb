Imports System.IO

Namespace HelpersAutoprov

    Public Class SystemConfig
        ''' <summary>
        ''' The Setups folder under configDataPath (a relative path starts at the site's folder);
        ''' softwareFolder stays as it is where configDataPath is empty.
        ''' </summary>
        Public Shared Sub SetVariables(ByRef softwareFolder As String, configDataPath As String)
            If String.IsNullOrEmpty(configDataPath) Then Return
            softwareFolder = Path.Combine(HttpRuntime.AppDomainAppPath, configDataPath, "Setups")
        End Sub
    End Class

    Public Class Config
        ''' <summary>
        ''' The seven values from XWCG_Settings; False where one of them is missing.
        ''' </summary>
        Public Shared Function GetAppConfiguration(ByRef ninjaCfg As String, ByRef ninjaUserCfg As String, ByRef history As Integer, ByRef maxSetups As Integer, ByRef keepFiles As Integer, reload As Boolean, ByRef hoting As Integer, ByRef hotingQueue As Integer) As Boolean
            Dim values As New List(Of String)
            For Each setting As AutoprovConsts.Intern.SettingType In {AutoprovConsts.Intern.SettingType.NinjaConfig, AutoprovConsts.Intern.SettingType.NinjaUserConfig, AutoprovConsts.Intern.SettingType.History, AutoprovConsts.Intern.SettingType.MaxSetups, AutoprovConsts.Intern.SettingType.KeepFiles, AutoprovConsts.Intern.SettingType.HOTing, AutoprovConsts.Intern.SettingType.HOTingQueue}
                Dim value As String = Queries2.Settings.GetSettingValue(setting)
                If value Is Nothing Then Return False
                values.Add(value)
            Next
            ninjaCfg = values(0)
            ninjaUserCfg = values(1)
            history = values(2)
            maxSetups = values(3)
            keepFiles = values(4)
            hoting = values(5)
            hotingQueue = values(6)
            Return True
        End Function
    End Class

    Public Class SoftwareNEW

        Private Shared Function FirstNotEmpty(ParamArray values As String()) As String
            Return If(values.FirstOrDefault(Function(x) x > ""), "")
        End Function

        Private Shared Function CompilerValue(templateParams As String, name As String) As String
            Return Params.GetParamValue(templateParams, "\CompilerValue\" & name, Params.paramsListDelimiter.values_key)
        End Function

        ''' <summary>
        ''' The brand's names and key flag from the template params of a branded scheme; a name that
        ''' they lack, and every name of a scheme that isn't branded, is the licence brand's name.
        ''' </summary>
        Public Shared Sub SetValues(lic As AutoprovLibs.ServerLicense.Lic, isBrand As Boolean, brandId As Integer, templateParams As String, ByRef brandName As String, ByRef brandLongName As String, ByRef brandShortName As String, ByRef keyRegister As Boolean)
            Dim licBrand As AutoprovLibs.ServerLicense.LicBrand = lic.Brands.Find(Function(x) x.BrandID = brandId)
            Dim licName As String = If(licBrand Is Nothing, "", licBrand.BrandName)
            brandName = licName
            brandLongName = licName
            brandShortName = licName
            keyRegister = False
            If Not isBrand Then Return

            brandName = FirstNotEmpty(CompilerValue(templateParams, "BrandName"), licName)
            brandLongName = FirstNotEmpty(CompilerValue(templateParams, "BrandLongName"), licName)
            brandShortName = FirstNotEmpty(CompilerValue(templateParams, "BrandShortName"), licName)
            keyRegister = CompilerValue(templateParams, "KeyRegister") = "1"
        End Sub

        ''' <summary>
        ''' The template setup file: the forced version first, then the template's, then the
        ''' scheme's. An .msi file is MSI-enabled; the digits of its name are its version.
        ''' </summary>
        Public Shared Function GetVersionInfo(brand As String, setupTemplate As String, versionForced As String, versionTemplate As String) As AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo
            Dim info As New AutoprovLibs.v2.Structures.SoftwareTemplateFileInfo
            info.TemplateFile = FirstNotEmpty(versionForced, versionTemplate, setupTemplate)
            info.MSIEnabled = Path.GetExtension(info.TemplateFile).Equals(".msi", StringComparison.OrdinalIgnoreCase)
            Integer.TryParse(New String(Path.GetFileNameWithoutExtension(info.TemplateFile).Where(AddressOf Char.IsDigit).ToArray()), info.SoftwareVersionInt)
            Return info
        End Function

        ''' <summary>
        ''' The setup's configuration as UTF-8 "name=value" lines: the template params, then the
        ''' scheme params, then (with withRequestParams) the whitelisted request params, a later
        ''' name overriding an earlier one. Nothing where there is no param at all.
        ''' </summary>
        Public Shared Function GenerateAPR(lic As AutoprovLibs.ServerLicense.Lic, packType As AutoprovLibs.v2.Setup.SoftwarePackageType, versionInt As Integer, msiEnabled As Boolean, scheme As AutoprovLibs.v2.Structures.DB.Scheme, templateParams As String, schemeParams As String, whitelistedParams As String, withRequestParams As Boolean) As Byte()
            Dim merged As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            For Each list As String In {templateParams, schemeParams, If(withRequestParams, whitelistedParams, "")}
                For Each pair As KeyValuePair(Of String, String) In Params.Pairs(list)
                    merged(pair.Key) = pair.Value
                Next
            Next
            If merged.Count = 0 Then Return Nothing

            Dim apr As New Text.StringBuilder
            For Each pair As KeyValuePair(Of String, String) In merged
                apr.AppendFormat("{0}={1}{2}", pair.Key, pair.Value, Environment.NewLine)
            Next
            Return Text.Encoding.UTF8.GetBytes(apr.ToString())
        End Function
    End Class

End Namespace
