' Holds an identity's processing component and its configuration. The constructor always creates a
' new Procesar, while the configuration is created only on first read if none was set. Both
' properties are public and writable, so callers may replace either object after construction.
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports Accord.Vision
Imports Lorvivex.BarcodeReader.Interfaces
Imports Lorvivex.CMC7Reader.Interfaces
Imports Lorvivex.DigiIdentidad.Comun.Tipos
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Core.Configuracion.Tipos
Imports GdPicture
Imports Lorvivex.DigiIdentidad.Tipos
Imports Lorvivex.ImageUtilities.Interfaces
Imports Lorvivex.DigiIdentidad.Core.IdentityCard


<Guid("ECBF59C6-9064-4CC9-976B-B48FD9900520")>
Public Class ntnIdentidad
    Implements IntnIdentidad

#Region "Proiedades"

    Private _configuracion As IConfig

    Public Property Procesar As IProcesar Implements IntnIdentidad.Procesar

    Public Property Configuracion As IConfig Implements IntnIdentidad.Configuracion
        Get
            ' Because the check runs on every read, setting the property to Nothing does not make
            ' it return Nothing; the next read creates a new Config.
            If IsNothing(_configuracion) Then
                _configuracion = New Config
            End If
            Return _configuracion
        End Get
        Set(value As IConfig)
            _configuracion = value
        End Set
    End Property

#End Region

#Region "Inic"

    Public Sub New()
        Procesar = New Procesar
    End Sub

#End Region


    Friend Sub pruebas()

        Diccionarios.Localidades.ExisteClave("CADIZ")
        Diccionarios.Localidades.Guardar()

    End Sub

End Class
