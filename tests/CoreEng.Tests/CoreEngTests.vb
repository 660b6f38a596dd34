' Tests of the English facade (012) over the engine (021). The engine's processing entry points
' answer with the licence result (the licence server's stand-in refuses), so the tests begin
' behind that check, with the code the entry points run after it.
Public Class CoreEngTests

    ' A passport data page drawn at 300 dpi: 125 x 88 mm with its two MRZ lines at the bottom.
    Private Shared Function DibujarPasaporte(archivo As String) As String
        Using bmp As New Bitmap(1476, 1039)
            bmp.SetResolution(300, 300)
            Using g = Graphics.FromImage(bmp), letra As New Font("DejaVu Sans Mono", 12, FontStyle.Bold)
                g.Clear(Color.White)
                g.DrawString("P<ESPGARCIA<LOPEZ<<JUAN<<<<<<<<<<<<<<<<<<<<<", letra, Brushes.Black, 60, 830)
                g.DrawString("PAA1234560ESP8503150M300101912345678Z<<<<<36", letra, Brushes.Black, 60, 920)
            End Using
            bmp.Save(archivo, Imaging.ImageFormat.Jpeg)
        End Using
        Return archivo
    End Function

    <Fact>
    Public Sub ADocumentProcessedBehindTheLicenceShowsItsFieldsUnderEnglishNames()
        Dim anverso = DibujarPasaporte(Path.Combine(Entorno.Carpeta, "pasaporte.jpg"))
        ' The integrator's start: the factory switches the engine to English and makes the
        ' document; the engine reads it with what Procesar.ProcesarArchivo runs after its licence
        ' check (with the type given, as ProcessSpecificDocumentType does).
        Dim fabrica As New ntnFactory()
        Dim nuevo = fabrica.CreateIntIdentityDocument()
        nuevo.ObserveImagePath = anverso
        Dim motor As ntnDocumentoIdentidad = DirectCast(nuevo, ntnIdentityDocument).InnerDocument
        Dim resultado As IResult
        ModProcesarDocumentos.glObtenerTipoDocEspecifico = CType(EnumDocumentType.Passport, ntnTipoDocumento)
        ModProcesarDocumentos.ProcesarUnaSolaCara = True
        Try
            resultado = New Result(ModProcesarDocumentos.ProcesarArchivo(motor, New GdPicture9.GdPictureImaging().CreateGdPictureImageFromFile(anverso)))
        Finally
            ModProcesarDocumentos.glObtenerTipoDocEspecifico = ntnTipoDocumento.Desconocido
            ModProcesarDocumentos.ProcesarUnaSolaCara = False
        End Try
        Assert.Equal(EnumResult.Ok, resultado.Code)
        Assert.Equal("Ok", resultado.Text)

        ' The same fields under their English names.
        Dim documento = CType(motor, ntnIdentityDocument)
        Assert.Equal(EnumDocumentType.Passport, documento.DocumentType)
        Assert.Equal({"PAA123456", "JUAN", "GARCIA", "LOPEZ", "ESP", "ESPAÑA", "12345678Z"},
                     {documento.DocumentNumber, documento.Name, documento.FirstSurname, documento.SecondSurname, documento.NationTrigram, documento.Nation, documento.SupportNumber})
        Assert.Equal(EnumGender.Male, documento.Gender)
        Assert.Equal({motor.NumeroDocumento, motor.NombrePropio, motor.NombreApellidoPrimero, motor.NombreApellidoSegundo, motor.FechaNacimiento, motor.FechaCaducidad, motor.CodigoPaisEmisor, motor.NacionEmisora, motor.LetrasTipoDocumentoMRZ, anverso},
                     {documento.DocumentNumber, documento.Name, documento.FirstSurname, documento.SecondSurname, documento.Birthday, documento.CaducityDate, documento.IssuingCountryCode, documento.IssuingNation, documento.MRZDocumentTypeLetters, documento.ObserveImagePath})
        Assert.Equal({CInt(motor.TipoDeDocumentoAnverso), motor.NumeroDocumentoConfianza, motor.NombrePropioConfianza, motor.NombreApellidoSegundoConfianza, motor.FechaCaducidadConfianza, CInt(motor.Sexo), motor.SexoConfianza},
                     {CInt(documento.ObserveDocumentType), documento.DocumentNumberconfidence, documento.NameConfidence, documento.SecondSurnameConfidence, documento.CaducityDateConfidence, CInt(documento.Gender), documento.GenderConfidence})
    End Sub

    <Fact>
    Public Sub SavingTheImagesPassesFormatAndCompressionAcrossToTheEngine()
        ' The engine moves the images: each source file is deleted once saved.
        Dim documento As New ntnIdentityDocument With {.ObserveImagePath = DibujarPasaporte(Path.Combine(Entorno.Carpeta, "anverso.jpg")),
                                                       .ReverseImagePath = DibujarPasaporte(Path.Combine(Entorno.Carpeta, "reverso.jpg"))}
        Dim destino = Path.Combine(Entorno.Carpeta, "guardado")
        Assert.Equal(EnumResult.Ok, documento.SaveImagesAs(destino, EnumImageFormats.PNG).Code)
        Assert.Equal({&H89, &H50, &H4E, &H47}, File.ReadAllBytes(destino & ".anv.PNG").Take(4).Select(Function(b) CInt(b)))
        Assert.Equal(destino & ".rev.PNG", documento.ReverseImagePath)

        ' High compression gives a smaller JPEG than low compression.
        Dim tamano = Function(nombre As String, compresion As EnumCompression)
                         Dim otro As New ntnIdentityDocument With {.ObserveImagePath = DibujarPasaporte(Path.Combine(Entorno.Carpeta, nombre & ".jpg"))}
                         Assert.Equal(EnumResult.Ok, otro.SaveImagesAs(Path.Combine(Entorno.Carpeta, nombre), EnumImageFormats.JPEG, compresion).Code)
                         Return New FileInfo(otro.ObserveImagePath).Length
                     End Function
        Assert.True(tamano("alta", EnumCompression.Hight) < tamano("baja", EnumCompression.Low))
    End Sub

    <Fact>
    Public Sub ALicenceTextWithNoEnglishEntryComesBackUnchanged()
        ' The factory switches the engine to English; a licence refusal's text has no English entry.
        Dim fabrica As New ntnFactory()
        Dim motor As New Resultado With {.Codigo = EResultado.LicenseProblem, .Texto = "El Usuario ha cancelado el proceso de Registro"}

        Assert.Equal("El Usuario ha cancelado el proceso de Registro", New Result(motor).Text)
    End Sub

    <Fact>
    Public Sub TheLicenceCheckerReportsTheRefusal()
        Dim registro = Entorno.RegistroAgente(Entorno.Carpeta)
        Dim preguntas = Function() If(File.Exists(registro), File.ReadAllLines(registro).Count(Function(l) l.Contains("HaveIRight")), 0)
        Dim checker As New ntnLicenseStatusChecker()

        ' JustCheck reads the stored state and asks nobody.
        Dim antes = preguntas()
        Dim estado = checker.JustCheck()
        Assert.Equal(antes, preguntas())
        Assert.False(estado.CanExecute)
        Assert.Equal(Date.MinValue, estado.CaducityDate)

        ' CheckAndAskForLicenseIfNeeded asks the licence agent, which finds no licence.
        estado = checker.CheckAndAskForLicenseIfNeeded()
        Assert.True(preguntas() > antes)
        Assert.False(estado.CanExecute)
        Assert.False(estado.IsDemoVersion)
        Assert.False(String.IsNullOrEmpty(estado.IntegratorMessage))
    End Sub

    <Fact>
    Public Sub TheDictionaryWrappersReadAndSaveTheEnginesDictionaries()
        Assert.NotNull(Entorno.Carpeta)
        Dictionaries.ReloadDictionaries()

        Assert.Equal("MADRID", Dictionaries.States.GetCorrection("MADRIZ"))
        Assert.Equal({"MADRID"}, Dictionaries.States.GetPosibleCorrectionsArray("MADRIZ"))
        Assert.Equal("GARCIA", Dictionaries.Surnames.GetCorrection("GARC1A"))
        Assert.Equal("FRANCIA", Dictionaries.CapitalCities.ObtainNation("PARIS"))
        Assert.Equal("MADRID", Dictionaries.CapitalStates.GetState("ALCALA DE HENARES"))
        Assert.Equal({"TOLEDO/TOLEDO", "ALCALA DE HENARES/MADRID"}, Dictionaries.CapitalStates.GetCapitalStatesArray().Select(Function(c) c.Name & "/" & c.State))
        Assert.Equal("ESPAÑOLA", Dictionaries.NationsInfo.GetNationalityFromTrigram("ESP"))

        ' The wrappers stand over the engine's own dictionaries: an edit here is the engine's.
        Dictionaries.States.AddNewCorrection("TOLEDO", "T0LEDO")
        Dictionaries.CapitalStates.CreateCaptitalState("GETAFE", "MADRID")
        Assert.Equal("TOLEDO", Diccionarios.Provincias.ObtenerCorreccion("T0LEDO"))
        Assert.Equal("MADRID", Diccionarios.CiudadesProvincias.ObtenerProvincia("GETAFE"))

        ' SaveDictionaries writes every file; a new dictionary over the file reads the edits.
        Dictionaries.SaveDictionaries()
        Assert.Equal("TOLEDO", New GenericDictionary(Path.Combine(Entorno.Carpeta, "Provincias.xml")).GetCorrection("T0LEDO"))
        Assert.Equal("MADRID", New DictionaryCaptitalStates(Path.Combine(Entorno.Carpeta, "CiudadesProvincias.xml")).GetState("GETAFE"))

        ' ReloadDictionaries reads the files again and drops what was not saved.
        Dictionaries.States.AddNewCorrection("MADRID", "MADR1D")
        Dictionaries.ReloadDictionaries()
        Assert.False(Dictionaries.States.ExisteCorrection("MADRID", "MADR1D"))
        Assert.True(Dictionaries.States.ExisteCorrection("TOLEDO", "T0LEDO"))
    End Sub

End Class
