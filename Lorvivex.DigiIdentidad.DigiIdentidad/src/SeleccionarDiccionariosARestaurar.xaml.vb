' Shows a checklist of the twelve bundled dictionary files and copies the checked ones from the
' application's own folder over their configured paths, restoring the factory versions. The
' constructor fills ListaDiccionarios and binds it to the list control. The select-all and
' deselect-all buttons change IsChecked on the same items. Accept runs the restore synchronously
' and then closes the window with a positive result. The restore walks the list by position,
' retries failed copies, and reloads the dictionaries only when every checked file was copied.
Imports Lorvivex.DigiIdentidad.Core
Imports Lorvivex.DigiIdentidad.Localization
Imports System.Collections.ObjectModel
Imports System.Threading

Public Class SeleccionarDiccionariosARestaurar

    ''' <summary>
    ''' Backing collection for the checklist. Its order is also the index order that
    ''' restaurarDiccionariosFabrica uses for its per-entry success flags.
    ''' </summary>
    Public Property ListaDiccionarios As New ObservableCollection(Of CheckedListItemDiccionario)
    
    ''' <summary>
    ''' Adds twelve entries, each pairing a localized label, the file name of the bundled copy, and
    ''' the destination path from Configuracion. Every call appends, so calling it twice would
    ''' duplicate the list.
    ''' </summary>
    Private Sub InicializarListaDiccionarios()

        Dim DiccItem As CheckedListItemDiccionario

        '1
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Apellidos), "Apellidos.xml", Configuracion.Configuracion.RutaDelDiccionarioDeApellidos)
        ListaDiccionarios.Add(DiccItem)
        '2
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesPaises), "CiudadesPaises.xml", Configuracion.Configuracion.RutaDelDiccionarioDeCiudadesPaises)
        ListaDiccionarios.Add(DiccItem)
        '3
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_CiudadesProvincias), "CiudadesProvincias.xml", Configuracion.Configuracion.RutaDelDiccionarioDeCiudadesProvincias)
        ListaDiccionarios.Add(DiccItem)
        '4
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_GrandesCiudades), "GrandesCiudades.xml", Configuracion.Configuracion.RutaDelDiccionarioDeGrandesCiudades)
        ListaDiccionarios.Add(DiccItem)
        '5
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Localidades), "Localidades.xml", Configuracion.Configuracion.RutaDelDiccionarioDeLocalidades)
        ListaDiccionarios.Add(DiccItem)
        '6
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nacionalidades), "Nacionalidades.xml", Configuracion.Configuracion.RutaDelDiccionarioDeNacionalidades)
        ListaDiccionarios.Add(DiccItem)
        '7 
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Nombres), "Nombres.xml", Configuracion.Configuracion.RutaDelDiccionarioDeNombresPropios)
        ListaDiccionarios.Add(DiccItem)
        '8
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Paises), "Paises.xml", Configuracion.Configuracion.RutaDelDiccionarioDePaises)
        ListaDiccionarios.Add(DiccItem)
        '9
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Informacion), "PaisesInformacion.xml", Configuracion.Configuracion.RutaDelDiccionarioDePaisesInformacion)
        ListaDiccionarios.Add(DiccItem)
        '10
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Codigos), "Trigramas.xml", Configuracion.Configuracion.RutaDelDiccionarioDeTrigramas)
        ListaDiccionarios.Add(DiccItem)
        '11
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Provincias), "Provincias.xml", Configuracion.Configuracion.RutaDelDiccionarioDeProvincias)
        ListaDiccionarios.Add(DiccItem)
        '12
        DiccItem = New CheckedListItemDiccionario(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_InicializarListaDiccionarios_Vias), "Vias.xml", Configuracion.Configuracion.RutaDelDiccionarioDeVias)
        ListaDiccionarios.Add(DiccItem)

    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' The list is filled before the binding is set, so the control sees every entry on its
        ' first render.
        InicializarListaDiccionarios()
        ItemsDiccionarios.DataContext = ListaDiccionarios
    End Sub

    Private Sub SelecTodo_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)

        ' Clearing and resetting the DataContext makes the control re-read every item. The
        ' checkboxes then show the new IsChecked values without relying on change notification
        ' from the items.
        ItemsDiccionarios.DataContext = Nothing
        For Each item As CheckedListItemDiccionario In ListaDiccionarios
            item.IsChecked = True
        Next
        ItemsDiccionarios.DataContext = ListaDiccionarios

    End Sub

    Private Sub DeselecTodo_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ItemsDiccionarios.DataContext = Nothing
        For Each item As CheckedListItemDiccionario In ListaDiccionarios
            item.IsChecked = False
        Next
        ItemsDiccionarios.DataContext = ListaDiccionarios
    End Sub
    Private Sub Aceptar_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        ' The restore, including any retry waits and message boxes, finishes before DialogResult
        ' is set. The result is True even when some copies failed.
        restaurarDiccionariosFabrica()
        Me.DialogResult = True
        Me.Close()
    End Sub
    Private Sub Cancelar_Click(sender As System.Object, e As System.Windows.RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Overwrites any existing destination file. Any exception, such as a locked file, a missing
    ''' source or a bad path, is caught and turned into False, so the caller only learns whether the
    ''' copy succeeded.
    ''' </summary>
    Private Function copiarArchivo(ByVal archOrigen As String, ByVal archDestino As String) As Boolean
        Dim resultado As Boolean = False
        Try
            System.IO.File.Copy(archOrigen, archDestino, True)

            resultado = True
        Catch ex As Exception
            resultado = False
        End Try
        Return resultado
    End Function
    ''' <summary>
    ''' Copies each checked dictionary, retrying only the entries that have not yet succeeded. For
    ''' example, if one of three checked files stays locked, the first pass copies two. Later passes
    ''' retry just the locked one until it succeeds or the retries run out.
    ''' </summary>
    Public Sub restaurarDiccionariosFabrica()
        Dim archOrigen As String, archDestino As String

        Dim numIntentos As Integer = 0
        Dim fallidos As Boolean = False

        ' One flag per list entry, matched by position. For an empty list the bound is -1, which
        ' gives a zero-length array, and the loop ends after one pass with nothing copied.
        Dim seHanCopiado(ListaDiccionarios.Count - 1) As Boolean
        Dim indice As Integer

        Do
            fallidos = False
            indice = 0
            For Each DiccSeleccionado As CheckedListItemDiccionario In ListaDiccionarios
                ' Unchecked entries are never copied and their flags stay False, so they never
                ' count as failures.
                If (Not seHanCopiado(indice)) Then

                    If (DiccSeleccionado.IsChecked) Then
                        ' The source is the bundled file under Configuracion\DigiIdentidad\ in the
                        ' application directory. The destination is the configured path of that
                        ' dictionary.
                        archOrigen = IO.Path.Combine(My.Application.Info.DirectoryPath, "Configuracion\DigiIdentidad\" & DiccSeleccionado.ArchivoXML)
                        archDestino = DiccSeleccionado.RutaDelDiccionario
                        If (copiarArchivo(archOrigen, archDestino) = True) Then
                            seHanCopiado(indice) = True
                        Else
                            fallidos = True
                        End If
                    End If
                End If
                ' The index must advance for every entry, skipped or not, to stay aligned with
                ' seHanCopiado.
                indice = indice + 1
            Next

            ' Each failing pass while numIntentos is 0 to 5 waits 500 ms, for six waits or about 3
            ' s in all. Once numIntentos exceeds 5, the next failing pass shows the error message and
            ' ends the loop, so there are at most seven passes. Sleep runs on the calling thread, so
            ' the window does not respond while waiting.
            If (fallidos = True And numIntentos <= 5) Then
                Thread.Sleep(500)
                numIntentos = numIntentos + 1
            ElseIf (fallidos = True And numIntentos > 5) Then
                ' After this message fallidos remains True. Files that were already copied stay in
                ' place, but the dictionaries are not reloaded.
                MsgBox(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLoArchivos), MsgBoxStyle.Critical, "DigiIdentidad")
                Exit Do
            End If
        Loop While (fallidos = True)

        'Actualizamos los diccionarios procesados
        If (Not fallidos) Then
            ' Dictionaries are reloaded and success is reported only when the last pass had no
            ' failed copy and at least one file was copied.
            If (seHanCopiado.Contains(True)) Then
                Diccionarios.VolverACargarDiccionarios()
                MsgBox(LocalizeResources.GetString(ResourceKeys.SeleccionarDiccionariosARestaurar_restaurarDiccionariosFabrica_MsgBoxLosDiccionarios), MsgBoxStyle.Information, "DigiIdentidad")
            End If
        End If
    End Sub

End Class
