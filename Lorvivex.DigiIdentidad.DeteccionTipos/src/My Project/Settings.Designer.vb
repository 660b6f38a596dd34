'------------------------------------------------------------------------------
' Settings of the type detection (My Project\Settings.settings). ReferenceWidth x ReferenceHeight
' is the size every image is reduced to before its hues are taken; a pixel counts only when its
' saturation is above UmbralMinimoSaturacion and its brightness between the two Luminosidad
' limits (all 0 to 1). MinConfidenceEnLista is the lowest correlation listed when no pattern
' reaches its own minimum. A host may override them in its .config file.
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.0.0.0"),
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("32")>
        Public ReadOnly Property ReferenceWidth() As Integer
            Get
                Return CType(Me("ReferenceWidth"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("20")>
        Public ReadOnly Property ReferenceHeight() As Integer
            Get
                Return CType(Me("ReferenceHeight"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0.2")>
        Public ReadOnly Property UmbralMinimoSaturacion() As Single
            Get
                Return CType(Me("UmbralMinimoSaturacion"), Single)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0.15")>
        Public ReadOnly Property UmbralMinimoLuminosidad() As Single
            Get
                Return CType(Me("UmbralMinimoLuminosidad"), Single)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0.9")>
        Public ReadOnly Property UmbralMaximoLuminosidad() As Single
            Get
                Return CType(Me("UmbralMaximoLuminosidad"), Single)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0.5")>
        Public ReadOnly Property MinConfidenceEnLista() As Double
            Get
                Return CType(Me("MinConfidenceEnLista"), Double)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.Lorvivex.DigiIdentidad.DeteccionTipos.My.MySettings
            Get
                Return Global.Lorvivex.DigiIdentidad.DeteccionTipos.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
