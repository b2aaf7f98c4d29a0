' Reads application settings into shared fields and builds SQL filter strings for the tables that
' `HelpersAutoprov.DB.GetTableName` resolves, passing each filter to the
' `HelpersObnorelPublic.SQL2` helpers. Strings from callers are embedded in quoted literals with
' single quotes doubled, and enum arguments are written as their integer values. `getParams`
' retries once with the generic message type when a typed external-call lookup finds nothing. The
' `Schemes` table names are resolved once, when that class is first used.
Imports Microsoft.VisualBasic
Imports System.Configuration
Imports System.Collections.Specialized

Public Class Consts
    Public Class ConfigManager
        ''' <summary>
        ''' Shared fields initialise in declaration order, so this collection must stay above the
        ''' fields that read from it.
        ''' </summary>
        Private Shared appSetts As NameValueCollection = ConfigurationManager.AppSettings

        Public Shared CONFIG_DATA_PATH As String = appSetts("CONFIG_DATA_PATH")
        ''' <summary>
        ''' These flags are True only when the setting is exactly "1". A missing key, "true" or
        ''' "yes" all give False.
        ''' </summary>
        Public Shared LOG_REQUESTS As Boolean = appSetts("LOG_REQUESTS") = "1"
        Public Shared LOG_REQUESTS_ACS As Boolean = appSetts("LOG_REQUESTS_ACS") = "1"
        Public Shared LOG_REQUESTS_FOLDER As String = appSetts("LOG_REQUESTS_FOLDER")
        Public Shared LICENSING_USE_FORM_2 As Boolean = appSetts("LICENSING_USE_FORM_2") = "1"

    End Class
End Class

Public Class Queries2
    Public Class XWCG
        Public Shared Function getScheme(phoneId As String) As DataRow
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_Phones)
            ' The same value is matched against both GUID and phoneId. Nothing becomes an empty
            ' string, and a quote is doubled, so O'Neil is written as 'O''Neil'.
            Dim filter As String = String.Format("active=1 AND Deleted=0 AND (GUID='{0}' OR phoneId='{0}')", If(phoneId, "").Replace("'", "''"))

            Return HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable, filter, True)
        End Function

        Public Shared Function getParams(schemeGUID As String, lcid As String, paramsType As AutoprovConsts.ParamsTypes, messageType As AutoprovConsts.MessageTypes) As DataRow
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_Params)

            Dim filter As New Text.StringBuilder
            filter.Append(" Deleted=0")
            filter.Append(" AND active=1")
            filter.AppendFormat(" AND paramsType={0}", CInt(paramsType))
            ' External-call parameters are keyed by message type, and schemeGUID is ignored. All
            ' other parameter types are keyed by scheme.
            If paramsType = AutoprovConsts.ParamsTypes.externalCall Then
                filter.AppendFormat(" AND messageType={0}", CInt(messageType))
            Else
                filter.AppendFormat(" AND SchemeGUID='{0}'", If(schemeGUID, "").Replace("'", "''"))
            End If

            Dim ret As DataRow = HelpersObnorelPublic.SQL2.SELECT_ROW_FROM_TABLE(dbTable, filter.ToString, True)

            ' Example: an externalCall lookup for a message type other than `others` finds no row,
            ' so it retries with `others`. In that retry this condition is False, so the recursion
            ' stops after one level.
            If paramsType = AutoprovConsts.ParamsTypes.externalCall AndAlso ret Is Nothing AndAlso messageType <> AutoprovConsts.MessageTypes.others Then
                ret = getParams("", "0", AutoprovConsts.ParamsTypes.externalCall, AutoprovConsts.MessageTypes.others)
            End If

            Return ret

        End Function
    End Class

    Public Class Settings
        Public Shared Function GetSettingValue(settingType As AutoprovConsts.Intern.SettingType) As String
            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_Settings)
            ' The enum's integer value is written inside quotes and compared as a string literal.
            Dim filter As String = String.Format("SettingType='{0}'", CInt(settingType))
            Return HelpersObnorelPublic.SQL2.SELECT_SCALAR_FROM_TABLE(dbTable, "settingValue", filter, GetType(String))
        End Function
    End Class

    Public Class Files
        Public Shared Function GetFiles(schemeGUID As String, getFileBytes As Boolean) As DataTable
            Dim fields As String = "GUID, FileName, FileSize"
            ' FileBytes is selected only on request; otherwise each row holds just GUID, name and
            ' size.
            If getFileBytes Then
                fields &= ", FileBytes"
            End If

            Dim dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_Files)
            Dim filter As String = String.Format("SchemeGUID='{0}'", If(schemeGUID, "").Replace("'", "''"))

            ' Rows come back ordered by FileName, ascending.
            Return HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(dbTable, fields, "FileName", HelpersObnorelPublic.SQL2.OrderBY.ASCENDING, filter, 0)
        End Function
    End Class

    Public Class Schemes

        Private Shared _dbTable As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_Phones)
        Private Shared _dbTableParams As String = HelpersAutoprov.DB.GetTableName(AutoprovConsts.dbTables.XWCG_Params)

        Public Shared Function GetAllSchemes() As DataTable
            ' Returns the rows not marked deleted, with an empty final argument.
            Return HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(_dbTable, "Deleted=0", "")
        End Function

        Public Shared Function GetAllParams() As DataTable
            Return HelpersObnorelPublic.SQL2.SELECT_FROM_TABLE(_dbTableParams, "Deleted=0", "")
        End Function


    End Class

End Class
