' Hands out the option panels and the identity-document controls used by the rest of the program.
' Each panel getter creates its panel on the first call, keeps it in a private module property and
' returns that same instance on later calls. Dispose drops every cached reference, after which the
' next getter call builds a new panel. The two control getters instead build a new vertical
' control on each call, and only when UsarVertical is True.
Imports System.Windows
Imports Lorvivex.DigiIdentidad.LOPD
Module FactoriaUserControls

#Region "Fields"

    ''' <summary>
    ''' Read once when the module is first used, so a later change to the skin setting is not seen
    ''' unless this property is assigned again. Both control getters depend on it.
    ''' </summary>
    Friend Property UsarVertical As Boolean = OpcionesGeneral.Default.Skin = EnumSkins.Vertical

#End Region

#Region "Properties"

    'Standar
    Private Property _ntnOpcionesCarpetas As ntnOpcionesCarpetas
    ''' <summary>
    ''' Each of these private properties caches one panel. Its getter below fills it when it is
    ''' Nothing, and Dispose sets it back to Nothing.
    ''' </summary>
    Private Property _ntnOpcionesColores As ntnOpcionesColores
    Private Property _ntnOpcionesColorTerapiaCintas As ntnOpcionesColorterapiaCintas
    Private Property _ntnOpcionesColorTerapiaPaneles As ntnOpcionesColorterapiaPaneles
    Private Property _ntnOpcionesDiccionarios As ntnOpcionesDiccionarios
    Private Property _ntnOpcionesDigitalizacion As ntnOpcionesDigitalizacion
    Private Property _ntnOpcionesFormatoSalida As ntnOpcionesFormatoSalida
    Private Property _ntnOpcionesGeneral As ntnOpcionesGeneral
    Private Property _ntnOpcionesVentana As ntnOpcionesVentana
    Private Property _ntnOpcionesCMC7 As ntnOpcionesCMC7
    Private Property _ntnOpcionesBarcode As ntnOpcionesBarcode
    Private Property _ntnOpcionesHoteles As ntnOpcionesHoteles
    Private Property _ntnOpcionesAcuseRecibo As obmezaOpcionesAcuseRecibo
    Private Property _ntnOpcionesSVED As ntnOpcionesSVED
    Private Property _ntnOpcionesLopd As ntnOpcionesLopd
#End Region

#Region "Methods"

    ''' <summary>
    ''' With any skin other than Vertical this returns Nothing, so callers must check for it.
    ''' Otherwise each call gives a new, uncached control.
    ''' </summary>
    Friend Function GetIUsrCtrlDocIdentidad() As IUsrCtrlDocIdentidad
        If Not UsarVertical Then Return Nothing

        Dim userCtrl As New UsrCtrlDocIdentidadVertical

        Return userCtrl
    End Function

    Friend Function GetIUsrCtrlVisorDNI() As IUsrCtrlVisorDNI
        If Not UsarVertical Then Return Nothing

        Dim userCtrl As New UsrCtrlVisorDNIVertical

        Return userCtrl
    End Function

    ''' <summary>
    ''' Only clears the cached references and calls nothing on the panels themselves. A panel that
    ''' is still shown stays alive until its parent lets go of it.
    ''' </summary>
    Friend Sub Dispose()
        _ntnOpcionesCarpetas = Nothing
        _ntnOpcionesColores = Nothing
        _ntnOpcionesColorTerapiaCintas = Nothing
        _ntnOpcionesColorTerapiaPaneles = Nothing
        _ntnOpcionesDiccionarios = Nothing
        _ntnOpcionesDigitalizacion = Nothing
        _ntnOpcionesFormatoSalida = Nothing
        _ntnOpcionesGeneral = Nothing
        _ntnOpcionesVentana = Nothing
        _ntnOpcionesHoteles = Nothing
        _ntnOpcionesCMC7 = Nothing
        _ntnOpcionesBarcode = Nothing
        _ntnOpcionesSVED = Nothing
        _ntnOpcionesAcuseRecibo = Nothing
        _ntnOpcionesLopd = Nothing
    End Sub

#Region "Standar"

    ''' <summary>
    ''' The first call stores a new panel, and every later call returns that same reference until
    ''' Dispose runs. The getters from here through GetntnOpcionesCMC7 return their concrete panel
    ''' types.
    ''' </summary>
    Friend Function GetntnOpcionesCarpetas() As ntnOpcionesCarpetas
        If IsNothing(_ntnOpcionesCarpetas) Then
            _ntnOpcionesCarpetas = New ntnOpcionesCarpetas
        End If
        Return _ntnOpcionesCarpetas
    End Function

    Friend Function GetntnOpcionesColores() As ntnOpcionesColores
        If IsNothing(_ntnOpcionesColores) Then
            _ntnOpcionesColores = New ntnOpcionesColores
        End If
        Return _ntnOpcionesColores
    End Function

    Friend Function GetntnOpcionesColorTerapiaCintas() As ntnOpcionesColorterapiaCintas
        If IsNothing(_ntnOpcionesColorTerapiaCintas) Then
            _ntnOpcionesColorTerapiaCintas = New ntnOpcionesColorterapiaCintas
        End If
        Return _ntnOpcionesColorTerapiaCintas
    End Function

    Friend Function GetntnOpcionesColorTerapiaPaneles() As ntnOpcionesColorterapiaPaneles
        If IsNothing(_ntnOpcionesColorTerapiaPaneles) Then
            _ntnOpcionesColorTerapiaPaneles = New ntnOpcionesColorterapiaPaneles
        End If
        Return _ntnOpcionesColorTerapiaPaneles
    End Function

    Friend Function GetntnOpcionesDiccionarios() As ntnOpcionesDiccionarios
        If IsNothing(_ntnOpcionesDiccionarios) Then
            _ntnOpcionesDiccionarios = New ntnOpcionesDiccionarios
        End If
        Return _ntnOpcionesDiccionarios
    End Function

    Friend Function GetntnOpcionesDigitalizacion() As ntnOpcionesDigitalizacion
        If IsNothing(_ntnOpcionesDigitalizacion) Then
            _ntnOpcionesDigitalizacion = New ntnOpcionesDigitalizacion
        End If
        Return _ntnOpcionesDigitalizacion
    End Function

    Friend Function GetntnOpcionesFormatoSalida() As ntnOpcionesFormatoSalida
        If IsNothing(_ntnOpcionesFormatoSalida) Then
            _ntnOpcionesFormatoSalida = New ntnOpcionesFormatoSalida
        End If
        Return _ntnOpcionesFormatoSalida
    End Function

    Friend Function GetntnOpcionesGeneral() As ntnOpcionesGeneral
        If IsNothing(_ntnOpcionesGeneral) Then
            _ntnOpcionesGeneral = New ntnOpcionesGeneral
        End If
        Return _ntnOpcionesGeneral
    End Function

    Friend Function GetntnOpcionesVentana() As ntnOpcionesVentana
        If IsNothing(_ntnOpcionesVentana) Then
            _ntnOpcionesVentana = New ntnOpcionesVentana
        End If
        Return _ntnOpcionesVentana
    End Function

    Friend Function GetntnOpcionesCMC7() As ntnOpcionesCMC7
        If IsNothing(_ntnOpcionesCMC7) Then
            _ntnOpcionesCMC7 = New ntnOpcionesCMC7
        End If
        Return _ntnOpcionesCMC7
    End Function

#End Region

#Region "Digitalizador"

    ''' <summary>
    ''' Declared Public and typed as UIElement, so callers see the cached panel only as a UI element
    ''' and must cast to reach its own members. The same holds for the Hoteles, SVED and Lopd
    ''' getters.
    ''' </summary>
    Public Function GetntnOpcionesBarCode() As UIElement
        If IsNothing(_ntnOpcionesBarcode) Then
            _ntnOpcionesBarcode = New ntnOpcionesBarcode
        End If
        Return _ntnOpcionesBarcode
    End Function

#End Region

    Public Function GetntnOpcionesHoteles() As UIElement
        If IsNothing(_ntnOpcionesHoteles) Then
            _ntnOpcionesHoteles = New ntnOpcionesHoteles
        End If
        Return _ntnOpcionesHoteles
    End Function

    ''' <summary>
    ''' Unlike its neighbours, this getter returns its concrete panel type rather than UIElement.
    ''' </summary>
    Public Function GetntnOpcionesAcuseRecibo() As obmezaOpcionesAcuseRecibo
        If IsNothing(_ntnOpcionesAcuseRecibo) Then
            _ntnOpcionesAcuseRecibo = New obmezaOpcionesAcuseRecibo
        End If
        Return _ntnOpcionesAcuseRecibo
    End Function

    Public Function GetntnOpcionesSVED() As UIElement
        If IsNothing(_ntnOpcionesSVED) Then
            _ntnOpcionesSVED = New ntnOpcionesSVED
        End If
        Return _ntnOpcionesSVED
    End Function

    ''' <summary>
    ''' Backs _ntnOpcionesLopd even though its name lacks the ntn prefix.
    ''' </summary>
    Public Function GetOpcionesLopd() As UIElement
        If IsNothing(_ntnOpcionesLopd) Then
            _ntnOpcionesLopd = New ntnOpcionesLopd
        End If
        Return _ntnOpcionesLopd
    End Function

#End Region

End Module
