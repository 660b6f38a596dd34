Imports System.ComponentModel
Imports System.Linq.Expressions

''' <summary>
''' Receipt settings. Each setter raises PropertyChanged on every assignment, even when the value is
''' unchanged.
''' </summary>
<Serializable>
Public Class AcuseReciboConfigVM
    Implements INotifyPropertyChanged

#Region "properties"
    Private _AcuseReciboActivado As Boolean
    Public Property AcuseReciboActivado() As Boolean
        Get
            Return _AcuseReciboActivado
        End Get
        Set(ByVal value As Boolean)
            _AcuseReciboActivado = value
            ' The property is passed as a lambda, so the name comes from the expression and
            ' follows a rename of the property.
            NotifyPropertyChanged(Function() AcuseReciboActivado)
        End Set
    End Property

    Private _TipoAcusePorDefecto As String
    Public Property TipoAcusePorDefecto() As String
        Get
            Return _TipoAcusePorDefecto
        End Get
        Set(ByVal value As String)
            _TipoAcusePorDefecto = value
            NotifyPropertyChanged(Function() TipoAcusePorDefecto)
        End Set
    End Property

    Private _Sede As String
    Public Property Sede() As String
        Get
            Return _Sede
        End Get
        Set(ByVal value As String)
            _Sede = value
            NotifyPropertyChanged(Function() Sede)
        End Set
    End Property
#End Region

#Region "NotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises the event with caller-built arguments. The setters use NotifyPropertyChanged instead.
    ''' </summary>
    Protected Sub OnPropertyChanged(e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(Me, e)
    End Sub
    ''' <summary>
    ''' The lambda body must be a member access, optionally wrapped in a conversion. A conversion
    ''' appears when the lambda returns Object. Any other body makes DirectCast throw
    ''' InvalidCastException.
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
