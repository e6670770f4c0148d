Namespace My

    ''' <summary>
    ''' The program's settings. Their values are read from StandAloneEFormsCreator.exe.config (App.config).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/PARAMETER/")> _
        Public ReadOnly Property UploadDataXMLPath() As String
            Get
                Return CType(Me("UploadDataXMLPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/MASTERDATA/")> _
        Public ReadOnly Property MasterData() As String
            Get
                Return CType(Me("MasterData"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/TEMPLATES/")> _
        Public ReadOnly Property IPOTemplatePath() As String
            Get
                Return CType(Me("IPOTemplatePath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/FORMS/")> _
        Public ReadOnly Property DestinationSuccessPath() As String
            Get
                Return CType(Me("DestinationSuccessPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/MERGED/")> _
        Public ReadOnly Property MergeDirectoryPath() As String
            Get
                Return CType(Me("MergeDirectoryPath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("MergedForms")> _
        Public ReadOnly Property MergeFileDirectoryname() As String
            Get
                Return CType(Me("MergeFileDirectoryname"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/")> _
        Public ReadOnly Property ERRORLOGPATH() As String
            Get
                Return CType(Me("ERRORLOGPATH"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("YES")> _
        Public ReadOnly Property JoinPdf() As String
            Get
                Return CType(Me("JoinPdf"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("YES")> _
        Public ReadOnly Property ReducePDFSize() As String
            Get
                Return CType(Me("ReducePDFSize"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("NO")> _
        Public ReadOnly Property AutoPick() As String
            Get
                Return CType(Me("AutoPick"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/AUTOPICK/PARAMETER/")> _
        Public ReadOnly Property AutoPickParameterpath() As String
            Get
                Return CType(Me("AutoPickParameterpath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/AUTOPICK/PARAMETER_BKP/")> _
        Public ReadOnly Property AutoPickParameter_Bkppath() As String
            Get
                Return CType(Me("AutoPickParameter_Bkppath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/AUTOPICK/TEMPLATES/")> _
        Public ReadOnly Property AutoPickTemplatepath() As String
            Get
                Return CType(Me("AutoPickTemplatepath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/AUTOPICK/TEMPLATES_BKP/")> _
        Public ReadOnly Property AutoPickTemplate_BKPpath() As String
            Get
                Return CType(Me("AutoPickTemplate_BKPpath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/AUTOPICK/MASTER/")> _
        Public ReadOnly Property AutoPick_MasterParameterpath() As String
            Get
                Return CType(Me("AutoPick_MasterParameterpath"), String)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(), _
         Global.System.Configuration.DefaultSettingValueAttribute("/EFORMS/AUTOPICK/MASTER_BKP/")> _
        Public ReadOnly Property AutoPick_MasterParameter_Bkppath() As String
            Get
                Return CType(Me("AutoPick_MasterParameter_Bkppath"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.StandAlone_E_Forms_Creator.My.MySettings
            Get
                Return Global.StandAlone_E_Forms_Creator.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
