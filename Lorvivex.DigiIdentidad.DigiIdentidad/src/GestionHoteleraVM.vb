' Holds the hotel-management settings as bindable properties. Each setter stores its value and
' then raises PropertyChanged, with the name taken from a lambda over the property, through
' NotifyPropertyChanged. The event is raised on every assignment, even when the value is
' unchanged, so listeners must tolerate repeated notifications. Contador is the one property whose
' setter raises nothing.
Imports System.ComponentModel
Imports System.Linq.Expressions

Public Class GestionHoteleraVM
    Implements INotifyPropertyChanged

#Region "properties"

    'HOTELES--------------------------------------------------------------------------
    Private _GestionHoteleraActivada As Boolean
    ''' <summary>
    ''' Raises PropertyChanged whenever it is set, whether or not the value differs.
    ''' </summary>
    Public Property GestionHoteleraActivada() As Boolean
        Get
            Return _GestionHoteleraActivada
        End Get
        Set(ByVal value As Boolean)
            _GestionHoteleraActivada = value
            NotifyPropertyChanged(Function() GestionHoteleraActivada)
        End Set
    End Property

    Private _Ruta As String
    Public Property Ruta() As String
        Get
            Return _Ruta
        End Get
        Set(ByVal value As String)
            _Ruta = value
            NotifyPropertyChanged(Function() Ruta)
        End Set
    End Property

    Private _Nombre As String
    Public Property Nombre() As String
        Get
            Return _Nombre
        End Get
        Set(ByVal value As String)
            _Nombre = value
            NotifyPropertyChanged(Function() Nombre)
        End Set
    End Property

    Private _Codigo As String
    Public Property Codigo() As String
        Get
            Return _Codigo
        End Get
        Set(ByVal value As String)
            _Codigo = value
            NotifyPropertyChanged(Function() Codigo)
        End Set
    End Property

    Private _Contador As Integer
    Public Property Contador() As Integer
        Get
            Return _Contador
        End Get
        Set(ByVal value As Integer)
            ' Raises no PropertyChanged, so bound views are not told when Contador changes.
            _Contador = value
        End Set
    End Property

    Private _ImprimirParteViajeros As Boolean
    Public Property ImprimirParteViajeros() As Boolean
        Get
            Return _ImprimirParteViajeros
        End Get
        Set(ByVal value As Boolean)
            _ImprimirParteViajeros = value
            NotifyPropertyChanged(Function() ImprimirParteViajeros)
        End Set
    End Property

    Private _MostrarPrevisualizacionParteViajeros As Boolean
    Public Property MostrarPrevisualizacionParteViajeros() As Boolean
        Get
            Return _MostrarPrevisualizacionParteViajeros
        End Get
        Set(ByVal value As Boolean)
            _MostrarPrevisualizacionParteViajeros = value
            NotifyPropertyChanged(Function() MostrarPrevisualizacionParteViajeros)
        End Set
    End Property

    Private _Municipio As String
    Public Property Municipio() As String
        Get
            Return _Municipio
        End Get
        Set(ByVal value As String)
            _Municipio = value
            NotifyPropertyChanged(Function() Municipio)
        End Set
    End Property

    Private _Provincia As String
    Public Property Provincia() As String
        Get
            Return _Provincia
        End Get
        Set(ByVal value As String)
            _Provincia = value
            NotifyPropertyChanged(Function() Provincia)
        End Set
    End Property

    Private _cifEstablecimiento As String
    Public Property CifEstablecimiento() As String
        Get
            Return _cifEstablecimiento
        End Get
        Set(ByVal value As String)
            _cifEstablecimiento = value
            NotifyPropertyChanged(Function() CifEstablecimiento)
        End Set
    End Property

    Private _imprimirDocumentoPersonalizado As Boolean
    Public Property ImprimirDocumentoPersonalizado() As Boolean
        Get
            Return _imprimirDocumentoPersonalizado
        End Get
        Set(ByVal value As Boolean)
            _imprimirDocumentoPersonalizado = value
            NotifyPropertyChanged(Function() ImprimirDocumentoPersonalizado)
        End Set
    End Property

#End Region

#Region "NotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises the event with arguments the caller supplies, so any property name can be announced
    ''' without a lambda.
    ''' </summary>
    Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, e)
    End Sub
    ''' <summary>
    ''' Gets the property name from the expression tree and not from a string literal, so renaming a
    ''' property changes the notified name with it. For Function() Ruta the body is a
    ''' MemberExpression whose Member.Name is "Ruta". When the lambda's type forces a conversion,
    ''' for example a value-type property returned as Object, the body is a UnaryExpression Convert
    ''' wrapping the member access, so its Operand is unwrapped. Any lambda that is not a plain
    ''' member access makes DirectCast throw InvalidCastException.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(Of TProperty)(property_expression As Expression(Of Func(Of TProperty)))
        ' Obtenemos la expresión lambda
        Dim lambda As LambdaExpression = property_expression

        ' Convertimos el body de la expresión lambda a un MemberExpression
        Dim memberExpression As MemberExpression

        ' Verificamos si el body de la expresión lambda es un UnaryExpression
        If TypeOf lambda.Body Is UnaryExpression Then
            ' Obtenemos el operando del UnaryExpression
            Dim unary = DirectCast(lambda.Body, UnaryExpression)

            ' Convertimos el operando a MemberExpression
            memberExpression = DirectCast(unary.Operand, MemberExpression)
        Else
            ' Si no es un UnaryExpression, lo casteamos directamente a MemberExpression
            memberExpression = DirectCast(lambda.Body, MemberExpression)
        End If

        ' Lanzamos el evento PropertyChanged con el nombre de la propiedad
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(memberExpression.Member.Name))
    End Sub
#End Region

End Class
