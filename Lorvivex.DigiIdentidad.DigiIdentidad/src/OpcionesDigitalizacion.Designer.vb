Option Strict On
Option Explicit On



<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0")>  _
Partial Friend NotInheritable Class OpcionesDigitalizacion
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As OpcionesDigitalizacion = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New OpcionesDigitalizacion()),OpcionesDigitalizacion)
    
    Public Shared ReadOnly Property [Default]() As OpcionesDigitalizacion
        Get
            Return defaultInstance
        End Get
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("")>  _
    Public Property NombreEscaner() As String
        Get
            Return CType(Me("NombreEscaner"),String)
        End Get
        Set
            Me("NombreEscaner") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DigitalizacionUnaCara() As Boolean
        Get
            Return CType(Me("DigitalizacionUnaCara"),Boolean)
        End Get
        Set
            Me("DigitalizacionUnaCara") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("Automatico")>  _
    Public Property OrigenPapel() As Global.Lorvivex.DigiIdentidad.Core.eEscanerOrigenPapel
        Get
            Return CType(Me("OrigenPapel"),Global.Lorvivex.DigiIdentidad.Core.eEscanerOrigenPapel)
        End Get
        Set
            Me("OrigenPapel") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property ProcesarScanSnapAutomatico() As Boolean
        Get
            Return CType(Me("ProcesarScanSnapAutomatico"),Boolean)
        End Get
        Set
            Me("ProcesarScanSnapAutomatico") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
    Public Property MostrarVentanaProgresoEscaner() As Boolean
        Get
            Return CType(Me("MostrarVentanaProgresoEscaner"),Boolean)
        End Get
        Set
            Me("MostrarVentanaProgresoEscaner") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property MostrarVentanConfiguracionEscaner() As Boolean
        Get
            Return CType(Me("MostrarVentanConfiguracionEscaner"),Boolean)
        End Get
        Set
            Me("MostrarVentanConfiguracionEscaner") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
    Public Property RetardoCamaPlana() As Integer
        Get
            Return CType(Me("RetardoCamaPlana"),Integer)
        End Get
        Set
            Me("RetardoCamaPlana") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property DigitalizacionVariosDocumentos() As Boolean
        Get
            Return CType(Me("DigitalizacionVariosDocumentos"),Boolean)
        End Get
        Set
            Me("DigitalizacionVariosDocumentos") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("96")>  _
    Public Property DigitalizacionVariosDocumentosCalidad() As Integer
        Get
            Return CType(Me("DigitalizacionVariosDocumentosCalidad"),Integer)
        End Get
        Set
            Me("DigitalizacionVariosDocumentosCalidad") = value
        End Set
    End Property
    
    <Global.System.Configuration.UserScopedSettingAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
    Public Property Intercalar() As Boolean
        Get
            Return CType(Me("Intercalar"),Boolean)
        End Get
        Set
            Me("Intercalar") = value
        End Set
    End Property
End Class
