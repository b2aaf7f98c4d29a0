Namespace AutoprovLibs.v2

    Namespace Queries
        Public Class Scheme
            ''' <summary>
            ''' The phone's scheme, from the XWCG_Phones row that Queries2.XWCG.getScheme reads; GUID
            ''' empty where there is none. The page asks for neither the params nor the files.
            ''' </summary>
            Public Shared Function GetScheme(phoneId As String, includeParams As Boolean, includeFiles As Boolean) As Structures.DB.Scheme
                ' GUID starts as "" so a phone with no scheme row yields an empty GUID, not
                ' Nothing, which callers can test for.
                Dim ret As New Structures.DB.Scheme With {.GUID = ""}
                Dim row As DataRow = Queries2.XWCG.getScheme(phoneId)
                If row Is Nothing Then Return ret
                ret.GUID = row("GUID")
                ret.isBrand = row("isBrand")
                ret.brandId = row("brandId")
                ' ToString turns a database null into "", which GetVersionInfo treats as empty and
                ' passes over in favour of the forced or template version.
                ret.setupTemplate = row("setupTemplate").ToString()
                Return ret
            End Function
        End Class
    End Namespace

    Namespace Structures
        Namespace DB
            ''' <summary>
            ''' This is a Structure, so each caller of GetScheme gets its own copy of the fields.
            ''' </summary>
            Public Structure Scheme
                Public GUID As String
                Public isBrand As Boolean
                Public brandId As Integer
                Public setupTemplate As String
            End Structure
        End Namespace

        ''' <summary>
        ''' SoftwareNEW.GetVersionInfo fills this. For example, client_5_12.msi gives MSIEnabled
        ''' True and SoftwareVersionInt 512 from the digits 5, 1 and 2.
        ''' </summary>
        Public Class SoftwareTemplateFileInfo
            Public TemplateFile As String
            Public MSIEnabled As Boolean
            Public SoftwareVersionInt As Integer
        End Class

        ''' <summary>
        ''' The accounts-import stub answers with an empty Exceptions list to report success.
        ''' </summary>
        Public Class XmlAccountsImporter_Response
            Public Enum ExType
                Genric
            End Enum

            Public Exceptions As List(Of Exception)

            ''' <summary>
            ''' Inside this class the name Exception means this nested type, not System.Exception.
            ''' </summary>
            Public Class Exception
                Public ExceptionType As ExType
                Public ExceptionMessage As String
            End Class
        End Class
    End Namespace

End Namespace
