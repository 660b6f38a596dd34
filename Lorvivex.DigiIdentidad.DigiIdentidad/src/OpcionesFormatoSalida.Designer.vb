Option Strict On
Option Explicit On



<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Partial Public NotInheritable Class OpcionesFormatoSalida
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesFormatoSalida = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesFormatoSalida()),OpcionesFormatoSalida)
    
    Public Shared ReadOnly Property [Default]() As OpcionesFormatoSalida
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ObtenerFoto() As Boolean
        Get
            Return CType(Me("ObtenerFoto"),Boolean)
        End Get
        Set
            Me("ObtenerFoto") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property FirmarPDF() As Boolean
        Get
            Return CType(Me("FirmarPDF"),Boolean)
        End Get
        Set
            Me("FirmarPDF") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ObtenerFirma() As Boolean
        Get
            Return CType(Me("ObtenerFirma"),Boolean)
        End Get
        Set
            Me("ObtenerFirma") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Baja")>  _
    Public Property NivelCompresion() As Global.Lorvivex.ImageUtilities.Interfaces.EnumCompresion
        Get
            Return CType(Me("NivelCompresion"),Global.Lorvivex.ImageUtilities.Interfaces.EnumCompresion)
        End Get
        Set
            Me("NivelCompresion") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property Certificado() As String
        Get
            Return CType(Me("Certificado"),String)
        End Get
        Set
            Me("Certificado") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("JPEG")>  _
    Public Property FormatoImagen() As Global.Lorvivex.ImageUtilities.Interfaces.EnumFormatosImagen
        Get
            Return CType(Me("FormatoImagen"),Global.Lorvivex.ImageUtilities.Interfaces.EnumFormatosImagen)
        End Get
        Set
            Me("FormatoImagen") = value
        End Set
    End Property
End Class
