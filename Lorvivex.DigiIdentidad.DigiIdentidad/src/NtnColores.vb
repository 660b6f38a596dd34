' Holds a color theme as nine string properties and moves it between the application settings
' object OpcionesColores.Default and named XML files kept in a per-user folder under
' ApplicationData. A new instance starts as a snapshot of the active settings, not empty. Saving
' re-reads the settings, stamps the name, writes it back and serializes. Loading only fills this
' instance from a file, so CargarAConfiguracionActual must follow to apply it. Failures are shown
' in message boxes and reported as False rather than thrown, and each event fires after a
' successful operation unless lanzarEvento is False.
Imports System.Windows.Media
Imports System.ComponentModel
Imports System.IO
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Core.Utilidades
Imports Lorvivex.DigiIdentidad.Localization
Imports Lorvivex.DigiIdentidad.DigiIdentidad.Utilidades
'''--------------------------------------------------------------------------
''' <summary>
'''  Gestion de perfiles de colores:
'''        Agregar, Quitar, Eliminar, Actualizar perfiles
''' </summary>
'''--------------------------------------------------------------------------
<Serializable()> _
Public Class NtnColores
    Implements ICloneable

#Region "Propiedades del perfil"

    ''' <summary>
    ''' Each color is the ToString text of the matching setting and is parsed back with
    ''' ColorConverter.ConvertFromString, so it must stay in a form that converter accepts, such as
    ''' #FF336699 or a named color.
    ''' </summary>
    Public Property Color_BackGorund_Cinta As String
    Public Property Color_ForeGorund_Cinta As String
    Public Property Color_BackGorund_PanelDoc As String
    Public Property Color_BackGorund_Paneles As String
    Public Property Color_BackGorund_Pie As String
    Public Property Color_ForeGorund_Pie As String
    Public Property Color_ForeGorund_PanelDoc As String
    Public Property Color_BackGorund_PanelDocFinal As String
    ''' <summary>
    ''' Set to the file name when saving, so after GuardarPerfilActual("Oscuro") both the XML file
    ''' and the settings carry "Oscuro".
    ''' </summary>
    Public Property NombrePerfil As String

#End Region
#Region "Variables"

    ''' <summary>
    ''' Relative path only; PathDelDirectorioDePerfiles roots it under the user's ApplicationData
    ''' folder.
    ''' </summary>
    Private Const C_DirectorioPerfiles As String = "Lorvivex\DigiIdentidad\PerfilesColores"

#End Region

#Region "Propiedades"
    Friend ReadOnly Property PathDelDirectorioDePerfiles As String
        Get
            ' Recomputed on every access, and every profile method builds its file paths from it
            ' as name & ".xml".
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), C_DirectorioPerfiles)
        End Get
    End Property
#End Region

#Region "Constructor"
    Public Sub New()
        MyBase.New()
        ' Reading the settings here means properties never start as Nothing while the settings
        ' hold values.
        Call ObtenerDeConfiguracionActual()
    End Sub
#End Region



#Region "Metodos publicos"
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Shallow copy; the properties are immutable strings, so changing one on the clone leaves
        ' the original alone, but event handlers attached to the original are carried into the
        ' clone as well.
        Return MyBase.MemberwiseClone
    End Function
    Public Sub SerializaraXML(ByVal Path As String)
        Dim s As ISerializer = New Serializer

        s.XMLSerialize(Of NtnColores)(Path, Me)
    End Sub


    Public Sub DeserializarDesdeXML(ByVal Path As String)
        Dim s As ISerializer = New Serializer

        ' Deserializes into a temporary object and maps it onto Me, so references callers already
        ' hold see the loaded values; if deserialization throws, this instance is left unchanged.
        Dim c As NtnColores = s.XMLDeSerialize(Of NtnColores)(Path)
        Mapping.GenericMapping(c, Me)

    End Sub

    ''' <summary>
    ''' Conversions run in order, so a string the converter rejects throws partway, leaving earlier
    ''' settings assigned in memory and Save not reached.
    ''' </summary>
    Public Sub CargarAConfiguracionActual()
        OpcionesColores.Default.Color_BackGorund_Cinta = ColorConverter.ConvertFromString(Me.Color_BackGorund_Cinta)
        OpcionesColores.Default.Color_ForeGorund_Cinta = ColorConverter.ConvertFromString(Me.Color_ForeGorund_Cinta)
        OpcionesColores.Default.Color_BackGorund_PanelDoc = ColorConverter.ConvertFromString(Me.Color_BackGorund_PanelDoc)
        OpcionesColores.Default.Color_BackGorund_Paneles = ColorConverter.ConvertFromString(Me.Color_BackGorund_Paneles)
        OpcionesColores.Default.Color_BackGorund_Pie = ColorConverter.ConvertFromString(Me.Color_BackGorund_Pie)
        OpcionesColores.Default.Color_ForeGorund_Pie = ColorConverter.ConvertFromString(Me.Color_ForeGorund_Pie)
        OpcionesColores.Default.Color_ForeGorund_PanelDoc = ColorConverter.ConvertFromString(Me.Color_ForeGorund_PanelDoc)
        OpcionesColores.Default.Color_BackGorund_PanelDocFinal = ColorConverter.ConvertFromString(Me.Color_BackGorund_PanelDocFinal)
        OpcionesColores.Default.NombrePerfil = Me.NombrePerfil
        ' Persists the settings so the applied colors and profile name survive a restart.
        OpcionesColores.Default.Save()
    End Sub
    ''' <summary>
    ''' Inverse of CargarAConfiguracionActual; it overwrites every property of this instance,
    ''' discarding anything loaded from a file but not yet applied.
    ''' </summary>
    Public Sub ObtenerDeConfiguracionActual()
        Me.Color_BackGorund_Cinta = OpcionesColores.Default.Color_BackGorund_Cinta.ToString
        Me.Color_ForeGorund_Cinta = OpcionesColores.Default.Color_ForeGorund_Cinta.ToString
        Me.Color_BackGorund_PanelDoc = OpcionesColores.Default.Color_BackGorund_PanelDoc.ToString
        Me.Color_BackGorund_Paneles = OpcionesColores.Default.Color_BackGorund_Paneles.ToString
        Me.Color_BackGorund_Pie = OpcionesColores.Default.Color_BackGorund_Pie.ToString
        Me.Color_ForeGorund_Pie = OpcionesColores.Default.Color_ForeGorund_Pie.ToString
        Me.Color_ForeGorund_PanelDoc = OpcionesColores.Default.Color_ForeGorund_PanelDoc.ToString
        Me.Color_BackGorund_PanelDocFinal = OpcionesColores.Default.Color_BackGorund_PanelDocFinal.ToString
        Me.NombrePerfil = OpcionesColores.Default.NombrePerfil
    End Sub

    ''' <summary>
    ''' Raised without arguments, so handlers must re-read the instance or the settings to see what
    ''' changed.
    ''' </summary>
    Public Event perfilGuardado()
    Public Event perfilEliminado()
    Public Event perfilCargado()


    '''--------------------------------------------------------------------------
    ''' <summary>
    ''' Ontiene la lista de perfiles de colores existentes
    ''' </summary>
    '''--------------------------------------------------------------------------
    Public Function ObtenerListaPerfiles() As List(Of String)
        ' On any error the message box is shown and the names gathered before the failure are
        ' still returned, possibly an empty list.
        Dim listaDevolucion As New List(Of String)
        Dim utilidades As New UtilidadesXML
        Dim nombre As String
        Try
            'Si no existe el directorio, lo crea
            If Not Directory.Exists(PathDelDirectorioDePerfiles) Then
                ' Creating the folder on first use keeps GetFiles from throwing when no profile
                ' has been saved yet.
                Directory.CreateDirectory(PathDelDirectorioDePerfiles)
            End If
            'Itera sobre los archivos en la carpeta y los va anadiendo
            '   a la lista
            For Each sfile As String In Directory.GetFiles(PathDelDirectorioDePerfiles, "*.xml", SearchOption.TopDirectoryOnly)
                ' A three-letter extension pattern in GetFiles also matches longer extensions such
                ' as .xmlx, which this check drops; being case-sensitive, it also skips a file
                ' named like A.XML.
                If sfile.EndsWith(".xml") Then
                    'Comprobar que es un perfil valido
                    If utilidades.ValidarContraEsquema(sfile, My.Resources.EsqPerfilColores) Then
                        nombre = Path.GetFileNameWithoutExtension(sfile)
                        listaDevolucion.Add(nombre)
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, LocalizeResources.GetString(ResourceKeys.NtnColores_ObtenerListaPerfiles_MsgBoxErrorAlObtener))
        End Try
        Return listaDevolucion
    End Function

    '''--------------------------------------------------------------------------
    ''' <summary>
    ''' Comprueba si existe un perfil de colores con el nombre especificado
    ''' </summary>
    ''' <param name="nombrePerfilColores">Nombre del perfil a comprobar</param>
    ''' <returns>
    '''         True:   El perfil existe
    '''         False:  El perfil no existe o ha ocurrido algun error
    ''' </returns>
    '''--------------------------------------------------------------------------
    Public Function ExistePerfil(ByVal nombrePerfilColores As String) As Boolean
        Try
            ' Only tests that the file exists, with no schema check, so it can return True for a
            ' file ObtenerListaPerfiles leaves out.
            If File.Exists(Path.Combine(PathDelDirectorioDePerfiles, nombrePerfilColores & ".xml")) Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function
    '''--------------------------------------------------------------------------
    ''' <summary>
    ''' Guarda la configuracion de colores actual y notifica si ocurrio algun 
    ''' error
    ''' </summary>
    ''' <param name="nombrePerfilColores">Nombre dado al  nuevo perfil</param>
    ''' <returns>
    '''         True:   Todo ha ido bien
    '''         False:  Ha ocurrido algun error
    ''' </returns>
    '''--------------------------------------------------------------------------
    Public Function GuardarPerfilActual(ByVal nombrePerfilColores As String, Optional ByVal lanzarEvento As Boolean = True) As Boolean
        Try
            ' The name goes into the path unchanged, so it must be valid as a file name.
            Dim rutaArchivo As String = Path.Combine(PathDelDirectorioDePerfiles, nombrePerfilColores & ".xml")
            If File.Exists(rutaArchivo) Then
                'Pedimos confirmacion
                If System.Windows.MessageBox.Show(LocalizeResources.GetString(ResourceKeys.NtnColores_GuardarPerfilActual_MsgBoxElPerfil), LocalizeResources.GetString(ResourceKeys.NtnColores_GuardarPerfilActual_MsgBoxPerfilExistente), Windows.MessageBoxButton.YesNo, Windows.MessageBoxImage.Question, Windows.MessageBoxResult.Yes) = System.Windows.MessageBoxResult.No Then
                    Return False
                End If
            Else
                'Si no existe el directorio, lo crea
                If Not Directory.Exists(PathDelDirectorioDePerfiles) Then
                    ' Only needed when the file is absent, since an existing file implies its
                    ' folder exists.
                    Directory.CreateDirectory(PathDelDirectorioDePerfiles)
                End If
            End If
            'Obtenemos la configuracion actual
            Call ObtenerDeConfiguracionActual()
            ' After re-reading the settings, the new name is written back and saved to the
            ' settings before serializing, so the active configuration records which profile it
            ' now matches.
            Me.NombrePerfil = nombrePerfilColores
            Call CargarAConfiguracionActual()
            'Serializamos a XML
            Call SerializaraXML(rutaArchivo)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, LocalizeResources.GetString(ResourceKeys.NtnColores_GuardarPerfilActual_MsgBoxNoSeHa))
            Return False
        End Try
        ' Raised outside the Try, so an exception thrown by a handler reaches the caller instead
        ' of being reported as a failed save.
        If lanzarEvento Then
            RaiseEvent perfilGuardado()
        End If
        Return True
    End Function
    '''--------------------------------------------------------------------------
    ''' <summary>
    ''' Carga el perfil con el nombre especificado y notifica si ocurrio 
    ''' algun error
    ''' </summary>
    ''' <param name="nombrePerfilColores">Nombre del perfil a cargar</param>
    ''' <returns>
    '''         True:   Todo ha ido bien
    '''         False:  Ha ocurrido algun error
    ''' </returns>
    '''--------------------------------------------------------------------------
    Public Function CargarPerfil(ByVal nombrePerfilColores As String, Optional ByVal lanzarEvento As Boolean = True) As Boolean
        Try
            ' Nothing is applied to the settings here; for example CargarPerfil("Claro") followed
            ' by CargarAConfiguracionActual makes "Claro" the active theme.
            Dim rutaArchivo As String = Path.Combine(PathDelDirectorioDePerfiles, nombrePerfilColores & ".xml")
            If Not File.Exists(rutaArchivo) Then
                ' The missing profile's name is appended to the localized message text.
                MsgBox(LocalizeResources.GetString(ResourceKeys.NtnColores_CargarPerfil_MsgBoxNoSeHa) & nombrePerfilColores, MsgBoxStyle.Critical, LocalizeResources.GetString(ResourceKeys.NtnColores_CargarPerfil_MsgBoxNoExiste))
                Return False
            End If
            'Cargamos el perfil desde el XML
            Call DeserializarDesdeXML(rutaArchivo)
        Catch ex As Exception
            ' Covers unreadable files and deserialization or mapping failures, reporting them with
            ' the profile name and returning False without raising perfilCargado.
            MsgBox(ex.Message, MsgBoxStyle.Critical, LocalizeResources.GetString(ResourceKeys.NtnColores_CargarPerfil_MsgBoxNoSeHaPodido) & nombrePerfilColores)
            Return False
        End Try
        If lanzarEvento Then
            RaiseEvent perfilCargado()
        End If
        Return True
    End Function
    '''--------------------------------------------------------------------------
    ''' <summary>
    ''' Elimina el perfil con el nombre especificado y notifica si ocurrio 
    ''' algun error
    ''' </summary>
    ''' <param name="nombrePerfilColores">Nombre del perfil a eliminar</param>
    ''' <returns>
    '''         True:   Todo ha ido bien
    '''         False:  Ha ocurrido algun error
    ''' </returns>
    '''--------------------------------------------------------------------------
    Public Function EliminarPerfil(ByVal nombrePerfilColores As String, Optional ByVal lanzarEvento As Boolean = True) As Boolean
        Try
            ' Only the file is removed; the settings are not changed, so if this was the active
            ' profile its name stays in OpcionesColores.Default.NombrePerfil.
            Dim rutaArchivo As String = Path.Combine(PathDelDirectorioDePerfiles, nombrePerfilColores & ".xml")
            If Not File.Exists(rutaArchivo) Then
                MsgBox(LocalizeResources.GetString(ResourceKeys.NtnColores_EliminarPerfil_MsgBoxNoSeHaPodido) & nombrePerfilColores, MsgBoxStyle.Critical, LocalizeResources.GetString(ResourceKeys.NtnColores_EliminarPerfil_MsgBoxNoExiste))
                Return False
            End If
            'Eliminamos el archivo del perfil
            File.Delete(rutaArchivo)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, LocalizeResources.GetString(ResourceKeys.NtnColores_EliminarPerfil_MsgBoxSeHaPodido) & nombrePerfilColores)
            Return False
        End Try
        ' As with saving and loading, the event fires outside the Try and only after the file was
        ' actually deleted.
        If lanzarEvento Then
            RaiseEvent perfilEliminado()
        End If
        Return True
    End Function
#End Region

End Class
