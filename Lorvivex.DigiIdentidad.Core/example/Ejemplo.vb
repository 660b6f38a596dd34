''' <summary>
''' Example of the engine's library: reads one document from a front image and an optional back
''' image given on the command line, through the factory as a COM or .NET caller does, and prints
''' the result code, its text and the document's fields. Creating the identity asks the licence
''' agent: on a machine without a licence its dialog comes first, and the processing then answers
''' with the licence refusal.
''' </summary>
Module Ejemplo

    Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.WriteLine("Uso: Lorvivex.DigiIdentidad.Core.Ejemplo.exe <imagen anverso> [<imagen reverso>]")
            Return 2
        End If

        Console.OutputEncoding = New System.Text.UTF8Encoding(False)
        Dim factoria As New ntnFactoria
        Dim identidad As IntnIdentidad = factoria.CrearIntnIdentidad()
        Dim documento As IntnDocumentoIdentidad = factoria.CrearIntnDocumentoIdentidad()
        documento.RutaImagenAnverso = args(0)
        If args.Length > 1 Then documento.RutaImagenReverso = args(1)
        identidad.Procesar.DocumentoProcesado = documento
        identidad.Procesar.ObtenerFoto = True
        identidad.Procesar.ObtenerFirma = True

        Dim resultado As IResultado = identidad.Procesar.ProcesarArchivo()
        Console.WriteLine("Resultado: {0} ({1}) {2}", CInt(resultado.Codigo), resultado.Codigo, resultado.Texto)

        ' The engine may hand back another document object than the one given to it.
        documento = identidad.Procesar.DocumentoProcesado
        Console.WriteLine("Tipo de documento: {0} ({1} / {2})", documento.TipoDeDocumento, documento.TipoDeDocumentoAnverso, documento.TipoDeDocumentoReverso)
        Console.WriteLine("Número: {0}", documento.NumeroDocumento)
        Console.WriteLine("Nombre: {0}", documento.NombrePropio)
        Console.WriteLine("Primer apellido: {0}", documento.NombreApellidoPrimero)
        Console.WriteLine("Segundo apellido: {0}", documento.NombreApellidoSegundo)
        Console.WriteLine("Sexo: {0}", documento.Sexo)
        Console.WriteLine("Nacionalidad: {0} ({1})", documento.Nacionalidad, documento.CodigoPais)
        Console.WriteLine("Fecha de nacimiento: {0}", documento.FechaNacimiento)
        Console.WriteLine("Fecha de expedición: {0}", documento.FechaExpedicion)
        Console.WriteLine("Fecha de caducidad: {0}", documento.FechaCaducidad)
        Console.WriteLine("Lugar de nacimiento: {0} ({1})", documento.LugarNacimiento, documento.ProvinciaNacimiento)
        Console.WriteLine("Domicilio: {0}, {1} ({2})", documento.Domicilio, documento.Localidad, documento.Provincia)
        Console.WriteLine("Número de soporte: {0}", documento.NumeroSoporte)
        Console.WriteLine("MRZ: {0}", documento.MRZ)
        Console.WriteLine("Foto: {0}", documento.RutaImagenFoto)
        Console.WriteLine("Firma: {0}", documento.RutaImagenFirma)
        Return If(resultado.Codigo = EResultado.Correcto, 0, 1)
    End Function

End Module
