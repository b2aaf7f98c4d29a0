' Stand-in for the maker's licence server, which can't be had. It always refuses: the server
' licence it hands out enables no module, no branding and no signing, and names no brand; a
' licence sync brings back nothing.
Namespace HelpersAutoprov

    Public Class LicenseServer
        Public Shared Function GetServerLicense() As AutoprovLibs.ServerLicense.Lic
            Return New AutoprovLibs.ServerLicense.Lic With {
                .serverType = AutoprovLibs.ServerLicense.Enums.ServerType.Single,
                .Brands = New List(Of AutoprovLibs.ServerLicense.LicBrand),
                .skipLicenseDateCheck = New List(Of AutoprovLibs.ServerLicense.LicScheme),
                .Modules = New List(Of AutoprovLibs.ServerLicense.Enums.Modules)
            }
        End Function
    End Class

    Public Class Enums
        Public Class Sync
            Public Enum RequestType
                LICENSE
            End Enum
        End Class
    End Class

    Namespace dbSync
        Public Class PhoneLicensing
            Public Shared Function SyncLicenses(lic As AutoprovLibs.ServerLicense.Lic, config As AutoprovLibs.v2.Structures.Config, retries As Integer, requestType As Enums.Sync.RequestType, licenseKey As String) As List(Of AutoprovLibs.v2.Structures.Sync.SyncResult)
                Return New List(Of AutoprovLibs.v2.Structures.Sync.SyncResult)
            End Function
        End Class
    End Namespace

End Namespace
