Public Class AutoprovConsts

    Public Enum dbTables
        XWCG_Phones
        XWCG_Params
        XWCG_Settings
        XWCG_Files
        XWCG_LicenseCodes
        XWCG_LicenseCodesPhoneIds
    End Enum

    ''' <summary>
    ''' The values stored in XWCG_Params.paramsType.
    ''' </summary>
    Public Enum ParamsTypes
        Scheme = 0
        Template = 1
        externalCall = 2
    End Enum

    ''' <summary>
    ''' The values stored in XWCG_Params.messageType.
    ''' </summary>
    Public Enum MessageTypes
        None = 0
        others = 1
    End Enum

    Public Class Intern
        ''' <summary>
        ''' The values stored in XWCG_Settings.SettingType.
        ''' </summary>
        Public Enum SettingType
            NinjaConfig = 0
            NinjaUserConfig = 1
            History = 2
            MaxSetups = 3
            KeepFiles = 4
            HOTing = 5
            HOTingQueue = 6
        End Enum
    End Class

End Class
