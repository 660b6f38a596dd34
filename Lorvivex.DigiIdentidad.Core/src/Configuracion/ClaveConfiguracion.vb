Imports System.ComponentModel
Imports System.Windows.Data

Namespace Configuracion

    ''' <summary>
    ''' A two-way binding of a screen property to a key of Config.xml, in XAML
    ''' {ClaveConfiguracion Seccion,Clave}. The value is read and written as text through
    ''' LeerClavePersonalizada and CambiarClavePersonalizada; saving the file is left to the screen.
    ''' </summary>
    Public Class ClaveConfiguracion
        Inherits Binding

        Private ReadOnly _Valor As New ValorDeClaveConfiguracion()

        Public Sub New()
            MyBase.New("Valor")
            Source = _Valor
            Mode = BindingMode.TwoWay
            UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged
        End Sub

        Public Sub New(ByVal CodigoSeccion As String, ByVal Clave As String)
            Me.New()
            Me.CodigoSeccion = CodigoSeccion
            Me.Clave = Clave
        End Sub

        Public Property CodigoSeccion As String
            Get
                Return _Valor.Seccion
            End Get
            Set(value As String)
                _Valor.Seccion = value
            End Set
        End Property

        Public Property Clave As String
            Get
                Return _Valor.Clave
            End Get
            Set(value As String)
                _Valor.Clave = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The same binding written as an element with named CodigoSeccion and Clave (and any setting
    ''' of a binding, such as Delay).
    ''' </summary>
    Public Class ClaveConfiguracionPersonalizada
        Inherits ClaveConfiguracion
    End Class

    ''' <summary>
    ''' The key a binding reads and writes.
    ''' </summary>
    Public Class ValorDeClaveConfiguracion
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property Seccion As String
        Public Property Clave As String

        Public Property Valor As String
            Get
                Return Configuracion.LeerClavePersonalizada(Seccion, Clave)
            End Get
            Set(value As String)
                Configuracion.CambiarClavePersonalizada(Seccion, Clave, value)
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Valor"))
            End Set
        End Property

    End Class

End Namespace
