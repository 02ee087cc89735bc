Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "14.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://203.0.113.10/Moodle_2_0/mod/garbeno/soap/functionalCapabilityService.php")>  _
        Public ReadOnly Property ELLEREN_MoodleFunctionalCapabilitiesWS_FunctionalCapabilityService() As String
            Get
                Return CType(Me("ELLEREN_MoodleFunctionalCapabilitiesWS_FunctionalCapabilityService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://203.0.113.10/Moodle_2_0/mod/garbeno/soap/coursesService.php")>  _
        Public ReadOnly Property ELLEREN_MoodleCourseWS_CoursesService() As String
            Get
                Return CType(Me("ELLEREN_MoodleCourseWS_CoursesService"),String)
            End Get
        End Property
        
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.WebServiceUrl),  _
         Global.System.Configuration.DefaultSettingValueAttribute("http://203.0.113.10/Moodle_2_0/mod/garbeno/soap/gradesService.php")>  _
        Public ReadOnly Property ELLEREN_MoodleGradeWS_GradesService() As String
            Get
                Return CType(Me("ELLEREN_MoodleGradeWS_GradesService"),String)
            End Get
        End Property
    End Class
End Namespace
