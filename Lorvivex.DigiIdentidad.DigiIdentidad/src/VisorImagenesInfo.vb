' Holds display data for two file paths, RutaAnverso and RutaReverso, and turns raw values into
' strings for binding: shortened paths, combined weight, extensions, pixel and centimeter
' dimensions, and resolution. Raw values sit in private fields, and each derived string is
' recomputed on every read rather than cached. Setters that notify also announce the derived
' string built from them, so a bound view re-reads both. Numbers are formatted with the current
' culture, since every conversion calls ToString() without a format provider.
Imports System.ComponentModel

Friend Class VisorImagenesInfo
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Takes a lambda such as Function() Alto and raises PropertyChanged with the name of the
    ''' member it reads, so renaming a property keeps its notification in step. A lambda body that
    ''' is not a plain member access makes the DirectCast throw InvalidCastException.
    ''' </summary>
    Private Sub NotifyPropertyChanged(Of T)(ByVal _property As System.Linq.Expressions.Expression(Of Func(Of T)))
        Dim MemberExpression = DirectCast(_property.Body, System.Linq.Expressions.MemberExpression)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(MemberExpression.Member.Name))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Shared length limit: both *Truncada properties shorten a path only above it, and
    ''' GetEllipsesPath caps its result at it.
    ''' </summary>
    Private Property MaxEllipsedLenght As Integer = 65
    Private _RutaAnverso As String
    Public Property RutaAnverso As String
        Get
            Return _RutaAnverso
        End Get
        Set(value As String)
            ' Announces RutaAnverso and Formato only. RutaAnversoTruncada also reads this value,
            ' but a binding to it re-reads only when it refreshes on its own.
            _RutaAnverso = value
            NotifyPropertyChanged(Function() RutaAnverso)
            NotifyPropertyChanged(Function() Formato)
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty string for Nothing or empty, the path unchanged up to 65 characters, and
    ''' GetEllipsesPath's output above that.
    ''' </summary>
    Public ReadOnly Property RutaAnversoTruncada As String
        Get
            If String.IsNullOrEmpty(RutaAnverso) Then
                Return String.Empty
            Else
                If RutaAnverso.Length > MaxEllipsedLenght Then
                    Return GetEllipsesPath(RutaAnverso)
                Else
                    Return RutaAnverso
                End If
            End If
        End Get
    End Property

    Private _RutaReverso As String
    Public Property RutaReverso As String
        Get
            Return _RutaReverso
        End Get
        Set(value As String)
            _RutaReverso = value
            NotifyPropertyChanged(Function() RutaReverso)
            NotifyPropertyChanged(Function() Formato)
        End Set
    End Property

    Public ReadOnly Property RutaReversoTruncada As String
        Get
            If String.IsNullOrEmpty(RutaReverso) Then
                Return String.Empty
            Else
                If RutaReverso.Length > MaxEllipsedLenght Then
                    Return GetEllipsesPath(RutaReverso)
                Else
                    Return RutaReverso
                End If
            End If
        End Get
    End Property

    Private _pesoAnverso As Double
    ''' <summary>
    ''' Neither weight setter raises a notification, so bindings to Peso re-read only when they
    ''' refresh on their own.
    ''' </summary>
    Public Property PesoAnverso As Double
        Get
            Return _pesoAnverso
        End Get
        Set(ByVal value As Double)
            _pesoAnverso = value
        End Set
    End Property

    Private _pesoReverso As Double
    Public Property PesoReverso As Double
        Get
            Return _pesoReverso
        End Get
        Set(ByVal value As Double)
            _pesoReverso = value
        End Set
    End Property

    ''' <summary>
    ''' Weights are treated as KB, and zero means the weight is absent. In a comma culture,
    ''' PesoAnverso 512 and PesoReverso 1536 give "512 KB. - 1,5 MB.". With PesoAnverso 0, only "1,5
    ''' MB." is shown.
    ''' </summary>
    Public ReadOnly Property Peso As String
        Get
            If PesoAnverso = 0 AndAlso PesoReverso = 0 Then
                Return String.Empty
            End If
            If PesoAnverso = 0 Then
                Return PesoAmigableAlUsuario(_pesoReverso)
            ElseIf PesoReverso = 0 Then
                Return PesoAmigableAlUsuario(_pesoAnverso)
            Else
                Return PesoAmigableAlUsuario(_pesoAnverso) & " - " & PesoAmigableAlUsuario(_pesoReverso)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Below 1024 the value stays in KB, and the culture string keeps two digits after the first
    ''' comma: 12,3456 becomes "12,34 KB.", while 12,3 is left as is. A period separator is never
    ''' cut. From 1024 upward the value is shown in MB, so exactly 1024 gives "1 MB.".
    ''' </summary>
    Private Function PesoAmigableAlUsuario(ByVal peso As Double) As String
        If peso = 0 Then Return String.Empty
        Dim unidad As String = " MB."
        Dim resultado As String
        If peso < 1024 Then
            unidad = " KB."
            resultado = peso.ToString()
            Dim indice As Integer = resultado.IndexOf(",") 'No debería ser el separador que venga por defecto, pero como es el que parece usarse en la interfaz, lo uso.
            If indice > 0 Then
                If (resultado.Length >= (indice + 3)) Then
                    resultado = resultado.Substring(0, indice + 3)
                End If
            End If
        Else
            ' Truncates the MB value to one decimal, e.g. 1536 KB gives 1.5, shown
            ' as "1,5 MB." when the culture uses a comma.
            peso = peso / 1024 'Si llega aquí son 1024 KB o más, lo paso a Megabytes.
            resultado = (Math.Truncate(peso * 10) / 10).ToString()
        End If
        Return resultado & unidad
    End Function

    ''' <summary>
    ''' Compares the extensions as Path.GetExtension returns them, dot included. Equal extensions,
    ''' including both empty, give one value, and a lone present one is used by itself. ".jpg" with
    ''' ".png" gives ".jpg - .png".
    ''' </summary>
    Public ReadOnly Property Formato As String
        Get
            Dim ExtensionAnverso As String = String.Empty
            Dim ExtensionReverso As String = String.Empty
            If Not String.IsNullOrEmpty(RutaAnverso) Then
                ExtensionAnverso = IO.Path.GetExtension(RutaAnverso)
            End If
            If Not String.IsNullOrEmpty(RutaReverso) Then
                ExtensionReverso = IO.Path.GetExtension(RutaReverso)
            End If
            If ExtensionAnverso = ExtensionReverso Then
                Return ExtensionAnverso
            ElseIf String.IsNullOrEmpty(ExtensionAnverso) And Not String.IsNullOrEmpty(ExtensionReverso) Then  'No hay anverso, ponemos extensión de reverso
                Return ExtensionReverso
            ElseIf String.IsNullOrEmpty(ExtensionReverso) And Not String.IsNullOrEmpty(ExtensionAnverso) Then  'No hay reverso, ponemos extensión de anverso
                Return ExtensionAnverso
            Else
                Return ExtensionAnverso & " - " & ExtensionReverso
            End If
        End Get
    End Property

    Private _alto As Integer
    Public Property Alto As Integer
        Get
            Return _alto
        End Get
        Set(ByVal value As Integer)
            _alto = value
            NotifyPropertyChanged(Function() Alto)
            NotifyPropertyChanged(Function() Dimensiones)
        End Set
    End Property

    Private _ancho As Integer
    Public Property Ancho As Integer
        Get
            Return _ancho
        End Get
        Set(ByVal value As Integer)
            _ancho = value
            NotifyPropertyChanged(Function() Ancho)
            NotifyPropertyChanged(Function() Dimensiones)
        End Set
    End Property

    ''' <summary>
    ''' Only Ancho decides whether anything is shown: 800 and 600 give "800 x 600 px.", and Ancho
    ''' 800 with Alto 0 still gives "800 x 0 px.".
    ''' </summary>
    Public ReadOnly Property Dimensiones As String
        Get
            If Not Ancho = 0 Then
                Return Ancho.ToString() & " x " & Alto.ToString() & " px."
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Private _altocm As Double
    Public Property Altocm As Double
        Get
            Return _altocm
        End Get
        Set(ByVal value As Double)
            _altocm = value
            NotifyPropertyChanged(Function() Altocm)
            NotifyPropertyChanged(Function() Dimensionescm)
        End Set
    End Property

    Private _anchocm As Double
    Public Property Anchocm As Double
        Get
            Return _anchocm
        End Get
        Set(ByVal value As Double)
            _anchocm = value
            NotifyPropertyChanged(Function() Anchocm)
            NotifyPropertyChanged(Function() Dimensionescm)
        End Set
    End Property

    ''' <summary>
    ''' Unlike Dimensiones, this checks the height, so Anchocm 0 with a non-zero Altocm still
    ''' produces text.
    ''' </summary>
    Public ReadOnly Property Dimensionescm As String
        Get
            If Not Altocm = 0 Then
                Return Anchocm.ToString() & " x " & Altocm.ToString() & " cm."
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Private _ResolucionVertical As Single
    Public Property ResolucionVertical As Single
        Get
            Return _ResolucionVertical
        End Get
        Set(ByVal value As Single)
            _ResolucionVertical = value
        End Set
    End Property

    Private _ResolucionHorizontal As Single
    Public Property ResolucionHorizontal As Single
        Get
            Return _ResolucionHorizontal
        End Get
        Set(ByVal value As Single)
            _ResolucionHorizontal = value
        End Set
    End Property

    ''' <summary>
    ''' Shown only when ResolucionVertical is non-zero. Neither resolution setter raises a
    ''' notification.
    ''' </summary>
    Public ReadOnly Property Resolucion As String
        Get
            If Not ResolucionVertical = 0 Then
                Return ResolucionHorizontal.ToString() & " x " & ResolucionVertical.ToString() & " ppp."
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Private _compresion As String
    Public Property Compresion As String
        Get
            Return _compresion
        End Get
        Set(ByVal value As String)
            _compresion = value
            NotifyPropertyChanged(Function() Compresion)
        End Set
    End Property

    Private _Escala As String
    Public Property Escala As String
        Get
            Return _Escala
        End Get
        Set(ByVal value As String)
            _Escala = value
        End Set
    End Property

    ''' <summary>
    ''' Acorta el path del fichero, siempre que supere 65 caracteres
    ''' </summary>
    Private Function GetEllipsesPath(ByVal fullPath As String) As String
        Dim result As String = ""
        If Not String.IsNullOrEmpty(fullPath) Then
            ' Splits on backslash only; index 0 is the root part, such as "C:", and the last entry
            ' is the file name.
            Dim Pathparts() As String = fullPath.Split("\")
            ' A file name over 20 characters keeps its first 10 and last 5 characters, so
            ' "archivo_muy_largo_del_cliente.pdf" becomes "archivo_mu...e.pdf".
            Dim filename As String = System.IO.Path.GetFileName(fullPath)

            'Comprobamos si el nombre de fichero por si es muy largo también...
            If filename.Length > 20 Then filename = filename.Substring(0, 10) & "..." & filename.Substring(filename.Length - 5, 5)
            'También acortamos cada nombre de carpeta (ej.: 'Carpetón largo xxxxxx' --> 'Carpetón l...' )
            For i As Integer = 0 To Pathparts.GetUpperBound(0)
                If Pathparts(i).Length > 15 Then Pathparts(i) = Pathparts(i).Substring(0, 10) & "..."
            Next
            ' 2 es porque la primera posición (la 0) es la raíz del disco, y la segunda ya es el fichero
            If Pathparts.Length = 2 Then result = String.Empty
            ' Si hay más de tres partes, entonces acortamos
            If Pathparts.Length > 3 Then result = Pathparts(1) & "\" & Pathparts(2) & "\..\"

            'Pondremos pues, la raíz, las primeras carpetas debajo de ella y el archivo, todo unido
            result = System.IO.Path.GetPathRoot(fullPath) & result & filename

            ' Trace: "C:\Carpeta larga de datos\Sub\Otra\archivo_muy_largo_del_cliente.pdf" has
            ' five parts and becomes "C:\Carpeta la...\Sub\..\archivo_mu...e.pdf". A three-part
            ' path such as "C:\Fotos\a.jpg" keeps no folder and gives "C:\a.jpg". A result still
            ' over 65 characters is cut to 62 characters plus "...".
            If result.Length > MaxEllipsedLenght Then
                result = result.Substring(0, MaxEllipsedLenght - 3) & "..."
            End If

        End If

        ' Nothing or empty input gives an empty string.
        Return result
    End Function

End Class
