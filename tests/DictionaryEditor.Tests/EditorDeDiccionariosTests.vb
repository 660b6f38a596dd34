Imports System.Reflection

Public Class EditorDeDiccionariosTests
    Implements IDisposable

    Private ReadOnly _Carpeta As String = Path.Combine(Path.GetTempPath(), "DictionaryEditorTests_" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_Carpeta)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_Carpeta, True)
    End Sub

    Private Function Fichero(nombre As String, xml As String) As String
        Dim ruta As String = Path.Combine(_Carpeta, nombre)
        File.WriteAllText(ruta, "<?xml version=""1.0"" encoding=""utf-8""?>" & xml)
        Return ruta
    End Function

    Private Function Generico(nombre As String, ParamArray terminos() As String) As String
        ' Each argument is "KEY=CORRECTION|CORRECTION".
        Dim items = terminos.Select(Function(t) "<I><K>" & t.Split("="c)(0) & "</K><GDV>" &
                                        String.Concat(t.Split("="c)(1).Split({"|"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(c) "<string>" & c & "</string>")) &
                                        "</GDV></I>")
        Return Fichero(nombre, "<DiccionarioGenerico><DicTerminos><dictionary>" & String.Concat(items) & "</dictionary></DicTerminos><Sensibilidad>0</Sensibilidad></DiccionarioGenerico>")
    End Function

    Private Shared Sub AbrirFichero(form As MainForm, ruta As String)
        GetType(MainForm).GetMethod("TryOpenPath", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {ruta})
    End Sub

    <Fact>
    Public Sub UnDiccionarioGenericoSeAbreSeEditaYSeGuardaEnSuSitio()
        Dim ruta As String = Generico("Apellidos.xml", "GARCIA=GARC1A")
        Dim textos As New Queue(Of String)({"MARTINEZ", "MART1NEZ"})
        Dim otros As New List(Of String)

        Using form As New MainForm()
            Using dialogos As New Dialogos(form,
                    Sub(f)
                        If TypeOf f Is EditForm Then
                            DirectCast(f, EditForm).txtValue.Text = textos.Dequeue()
                            DirectCast(f, EditForm).cmdAccept.PerformClick()
                        ElseIf TypeOf f Is ConfirmationForm Then
                            f.DialogResult = DialogResult.Cancel
                        Else
                            otros.Add(f.Text)
                            f.DialogResult = DialogResult.OK
                        End If
                    End Sub)
                form.Show()
                AbrirFichero(form, ruta)

                form.CmdAddTerm.PerformClick()
                Dim terminos As DataGridView = form.MainGenericDictionaryEditor.grdTerms
                terminos.CurrentCell = terminos.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.Cells(0).Value) = "MARTINEZ").Cells(0)
                form.CmdAddCorrection.PerformClick()
                form.CmdSaveClient.PerformClick()
                form.Close()

                Assert.Empty(dialogos.Errores)
            End Using
        End Using

        Assert.Empty(textos)
        ' The only other dialog is the "saved" message box.
        Assert.Single(otros)
        Dim leido As New DiccionarioGenerico(ruta)
        leido.ForzarCarga()
        Assert.Equal({"GARCIA", "MARTINEZ"}, leido.ObtenerArrayDeClaves())
        Assert.Equal({"GARC1A"}, leido.ObtenerArrayDeCorrecciones("GARCIA"))
        Assert.Equal({"MART1NEZ"}, leido.ObtenerArrayDeCorrecciones("MARTINEZ"))
    End Sub

    <Fact>
    Public Sub UnFicheroDeFormatoDesconocidoNoQuitaElDiccionarioAbiertoNiSuRuta()
        Dim ruta As String = Generico("Apellidos.xml", "GARCIA=GARC1A")
        Using form As New MainForm()
            Using dialogos As New Dialogos(form, Sub(f) f.DialogResult = If(TypeOf f Is ConfirmationForm, DialogResult.Cancel, DialogResult.OK))
                form.Show()
                AbrirFichero(form, ruta)
                form.MainGenericDictionaryEditor.CurrentDictionary.CrearNuevaClave("MARTINEZ")
                AbrirFichero(form, Fichero("Otro.xml", "<Otro />"))
                form.CmdSaveClient.PerformClick()
                form.Close()

                Assert.Empty(dialogos.Errores)
            End Using
        End Using

        Dim leido As New DiccionarioGenerico(ruta)
        Assert.Equal({"GARCIA", "MARTINEZ"}, leido.ObtenerArrayDeClaves())
    End Sub

    <Theory>
    <InlineData("PaisesInformacion.xml", "<DiccionarioInformacionPaises><InfoPaises><Pais><Nombre>FRANCIA</Nombre><Nacionalidad>FRANCESA</Nacionalidad><Trigrama>FRA</Trigrama></Pais></InfoPaises></DiccionarioInformacionPaises>", "MainCountriesDictionaryEditor")>
    <InlineData("CiudadesPaises.xml", "<DiccionarioCiudadesPaises><CiudadesPaises><CP><C>PARIS</C><P>FRANCIA</P></CP></CiudadesPaises></DiccionarioCiudadesPaises>", "MainCitiesCountryEditor")>
    <InlineData("CiudadesProvincias.xml", "<DiccionarioCiudadesProvincias><CiudadesProvincias><CP><N>VITORIA</N><P>ALAVA</P></CP></CiudadesProvincias></DiccionarioCiudadesProvincias>", "MainCapitalsDictionaryEditor")>
    Public Sub CadaTipoDeFicheroSeAbreEnSuEditor(nombre As String, xml As String, editorEsperado As String)
        Dim ruta As String = Fichero(nombre, xml)
        Using form As New MainForm()
            Using dialogos As New Dialogos(form, Sub(f) f.DialogResult = DialogResult.Cancel)
                form.Show()
                AbrirFichero(form, ruta)

                Dim editores As UserControl() = {form.MainGenericDictionaryEditor, form.MainCountriesDictionaryEditor, form.MainCitiesCountryEditor, form.MainCapitalsDictionaryEditor}
                Dim activo As UserControl = editores.Single(Function(e) e.Dock = DockStyle.Fill)
                Assert.Equal(editorEsperado, activo.Name)
                Assert.Equal(ruta, DirectCast(activo, Lorvivex.DigiIdentidad.EditorDeDiccionarios.IDictionary).CurrentPath)
                Assert.Equal(1, activo.Controls.Find("grdTerms", True).Cast(Of DataGridView)().Single().Rows.Count)
                form.Close()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DiffCalculatorListaLasClavesYCorreccionesQueAnadeElOtroDiccionario()
        Dim base As New DiccionarioGenerico(Generico("Base.xml", "GARCIA=GARC1A"))
        Dim otro As New DiccionarioGenerico(Generico("Otro.xml", "GARCIA=GARC1A|GAR CIA|6ARCIA", "LOPEZ=L0PEZ"))
        base.ForzarCarga()
        otro.ForzarCarga()

        Dim acciones As List(Of ActionOverDictionary) = New DiffCalculator With {.Dbase = base, .DCombine = otro}.CalculateDiffs()

        ' "GAR CIA" without its space is the key itself and GARC1A is already there.
        Assert.Equal({"addCorrectionToKey GARCIA 6ARCIA", "AddKey LOPEZ ", "addCorrectionToKey LOPEZ L0PEZ"},
                     acciones.Select(Function(a) a.ActionType.ToString() & " " & a.Key & " " & a.Correction))
        Assert.Same(acciones(1), acciones(2).PrerequisiteAction)

        acciones.ForEach(Sub(a) a.execute())
        Assert.Equal({"GARC1A", "6ARCIA"}, base.ObtenerArrayDeCorrecciones("GARCIA"))
        Assert.Equal({"L0PEZ"}, base.ObtenerArrayDeCorrecciones("LOPEZ"))
    End Sub

    <Fact>
    Public Sub SustitucionAnadeLasVariantesDeLasCorreccionesPeroNuncaLaPropiaClave()
        Dim dicc As New DiccionarioGenerico(Generico("Sust.xml", "CABO=CAB0", "VACA=BACA"))
        dicc.ForzarCarga()

        Call New OperacionesMasivasSobreDiccionariosGenericos(dicc).Sustitucion("B"c, "V"c)

        Assert.Equal({"CAB0", "CAVO", "CAV0"}, dicc.ObtenerArrayDeCorrecciones("CABO"))
        Assert.Equal({"BACA"}, dicc.ObtenerArrayDeCorrecciones("VACA"))
    End Sub

    <Fact>
    Public Sub SustitucionRespetaLasMinusculasDeClavesYCorrecciones()
        Dim dicc As New DiccionarioGenerico(Generico("Minus.xml", "vaca=", "SEVILLA=SEVlLLA"))
        dicc.ForzarCarga()

        Call New OperacionesMasivasSobreDiccionariosGenericos(dicc).Sustitucion("B"c, "V"c)

        Assert.Empty(dicc.ObtenerArrayDeCorrecciones("vaca"))
        Assert.Equal({"SEVlLLA", "SEBILLA", "SEBlLLA"}, dicc.ObtenerArrayDeCorrecciones("SEVILLA"))
    End Sub

End Class
