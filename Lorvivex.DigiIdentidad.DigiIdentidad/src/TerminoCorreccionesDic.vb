''' <summary>
''' Holds one term, named by Termino, alongside the Diccionario string it belongs to, plus up to two
''' correction strings, each with its own Boolean selection flag. The constructors chain from
''' longest to shortest: the four-argument overload calls the three-argument one, which calls the
''' two-argument one. The two-argument overload clears every member first, so the three selection
''' flags start False on every construction path.
''' </summary>
Public Class TerminoCorreccionesDic
    Public Sub New()
        ' Sets explicitly the same values the fields already hold by default: all strings Nothing
        ' and all flags False.
        Diccionario = Nothing
        Termino = Nothing
        TerminoSeleccionado = False
        Correccion1 = Nothing
        Correccion1Seleccionada = False
        Correccion2 = Nothing
        Correccion2Seleccionada = False
    End Sub
    ''' <summary>
    ''' Resets all seven members before assigning, so overloads chaining here inherit cleared flags;
    ''' Diccionario and Termino are then overwritten with the arguments.
    ''' </summary>
    Public Sub New(ByVal strDiccionario As String, ByVal strTermino As String)
        Diccionario = Nothing
        Termino = Nothing
        TerminoSeleccionado = False
        Correccion1 = Nothing
        Correccion1Seleccionada = False
        Correccion2 = Nothing
        Correccion2Seleccionada = False
        Diccionario = strDiccionario
        Termino = strTermino
    End Sub
    Public Sub New(ByVal strDiccionario As String, ByVal strTermino As String, ByVal strCorreccion1 As String)
        ' In VB a Me.New call must be the first statement, so the base values are set before
        ' Correccion1; Correccion2 stays Nothing.
        Me.New(strDiccionario, strTermino)
        Correccion1 = strCorreccion1

    End Sub
    Public Sub New(ByVal strDiccionario As String, ByVal strTermino As String, ByVal strCorreccion1 As String, ByVal strCorreccion2 As String)
        ' Reuses the three-argument overload so only Correccion2 remains to assign here.
        Me.New(strDiccionario, strTermino, strCorreccion1)
        Correccion2 = strCorreccion2

    End Sub

    Private _Diccionario As String
    Public Property Diccionario() As String
        Get
            Return _Diccionario
        End Get
        Set(ByVal value As String)
            _Diccionario = value
        End Set
    End Property

    Private _Termino As String
    Public Property Termino() As String
        Get
            Return _Termino
        End Get
        Set(ByVal value As String)
            _Termino = value
        End Set
    End Property

    ''' <summary>
    ''' Nothing in this class links the three flags; any combination, including all True, can be
    ''' set.
    ''' </summary>
    Private _TerminoSeleccionado As Boolean
    Public Property TerminoSeleccionado() As Boolean
        Get
            Return _TerminoSeleccionado
        End Get
        Set(ByVal value As Boolean)
            _TerminoSeleccionado = value
        End Set
    End Property

    Private _Correccion1 As String
    Public Property Correccion1() As String
        Get
            Return _Correccion1
        End Get
        Set(ByVal value As String)
            _Correccion1 = value
        End Set
    End Property


    Private _Correccion1Seleccionada As Boolean
    Public Property Correccion1Seleccionada() As Boolean
        Get
            Return _Correccion1Seleccionada
        End Get
        Set(ByVal value As Boolean)
            _Correccion1Seleccionada = value
        End Set
    End Property

    Private _Correccion2 As String
    Public Property Correccion2() As String
        Get
            Return _Correccion2
        End Get
        Set(ByVal value As String)
            _Correccion2 = value
        End Set
    End Property


    Private _Correccion2Seleccionada As Boolean
    Public Property Correccion2Seleccionada() As Boolean
        Get
            Return _Correccion2Seleccionada
        End Get
        Set(ByVal value As Boolean)
            _Correccion2Seleccionada = value
        End Set
    End Property
End Class
