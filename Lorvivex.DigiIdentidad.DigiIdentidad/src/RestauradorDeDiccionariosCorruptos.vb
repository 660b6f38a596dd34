' Restores one damaged dictionary file to its factory copy after telling the user, and can then
' end the application. Procesar resolves the path into a display name and a file name through
' obtenerInfoDeRuta. It then wraps the file in a single checked list entry and hands it to
' SeleccionarDiccionariosARestaurar, whose restaurarDiccionariosFabrica performs the restore.
Imports System.Collections.ObjectModel
Imports Lorvivex.DigiIdentidad.Core.Configuracion
Imports Lorvivex.DigiIdentidad.Localization

Public Class RestauradorDeDiccionariosCorruptos

    ''' <summary>
    ''' When True, Procesar shows a further message after the restore and shuts the application down
    ''' with exit code 1.
    ''' </summary>
    Public Property SolicitarCierreApp As Boolean
    Public Property Ruta As String

    Public Sub New(ByVal RutaDiccionario As String, ByVal SolicitarCierre As Boolean)

        Me.SolicitarCierreApp = SolicitarCierre
        Me.Ruta = RutaDiccionario
    End Sub


    Public Sub Procesar()

        ' The message embeds the dictionary's display name; for an unrecognised path that part is
        ' empty.
        MsgBox(LocalizeResources.GetString(ResourceKeys.RestauradorDeDiccionariosCorruptos_Procesar_msg1) + Me.obtenerInfoDeRuta(Ruta).Item1 + LocalizeResources.GetString(ResourceKeys.RestauradorDeDiccionariosCorruptos_Procesar_msg2) + Environment.NewLine + LocalizeResources.GetString(ResourceKeys.RestauradorDeDiccionariosCorruptos_Procesar_msg3))

        Dim dic As New SeleccionarDiccionariosARestaurar

        Dim nombreDic = Me.obtenerInfoDeRuta(Ruta).Item2
        ' IsChecked is set so this single entry is marked for restoration.
        Dim chk = New CheckedListItemDiccionario(String.Empty, nombreDic, Ruta) With {.IsChecked = True}
        Dim labelDicc = New ObservableCollection(Of CheckedListItemDiccionario) From
            {
                chk
            }

        dic.ListaDiccionarios = labelDicc

        dic.restaurarDiccionariosFabrica()

        If Me.SolicitarCierreApp Then
            MsgBox(LocalizeResources.GetString(ResourceKeys.RestauradorDeDiccionariosCorruptos_Procesar_msg4))
            My.Application.Shutdown(1)
        End If


    End Sub

    ''' <summary>
    ''' Compares the path with each configured dictionary path and returns the display name (Item1)
    ''' and XML file name (Item2). For example, RutaDelDiccionarioDeVias yields Diccionario De Vias
    ''' and Vias.xml. A path matching none gives two empty strings.
    ''' </summary>
    Private Function obtenerInfoDeRuta(ByVal ruta As String) As Tuple(Of String, String)

        Select Case ruta
            Case Configuracion.RutaDelDiccionarioDeApellidos
                Return Tuple.Create("Diccionario De Apellidos", "Apellidos.xml")
            Case Configuracion.RutaDelDiccionarioDeCiudadesPaises
                Return Tuple.Create("Diccionario De Ciudades y Paises", "CiudadesPaises.xml")
            Case Configuracion.RutaDelDiccionarioDeCiudadesProvincias
                Return Tuple.Create("Diccionario De Ciudades y Provincias", "CiudadesProvincias.xml")
            Case Configuracion.RutaDelDiccionarioDeLocalidades
                Return Tuple.Create("Diccionario De Localidades", "Localidades.xml")
            Case Configuracion.RutaDelDiccionarioDeNacionalidades
                Return Tuple.Create("Diccionario De Nacionalidades", "Nacionalidades.xml")
            Case Configuracion.RutaDelDiccionarioDeNombresPropios
                Return Tuple.Create("Diccionario De Nombres Propios", "Nombres.xml")
            Case Configuracion.RutaDelDiccionarioDePaises
                Return Tuple.Create("Diccionario De Paises", "Paises.xml")
            Case Configuracion.RutaDelDiccionarioDePaisesInformacion
                Return Tuple.Create("Diccionario De Información Paises", "PaisesInformacion.xml")
            Case Configuracion.RutaDelDiccionarioDeProvincias
                Return Tuple.Create("Diccionario De Provincias", "Provincias.xml")
            Case Configuracion.RutaDelDiccionarioDeTrigramas
                Return Tuple.Create("Diccionario De Códigos de Paises", "Trigramas.xml")
            Case Configuracion.RutaDelDiccionarioDeVias
                Return Tuple.Create("Diccionario De Vias", "Vias.xml")
            Case Else
                Return Tuple.Create(String.Empty, String.Empty)
        End Select

    End Function
End Class
