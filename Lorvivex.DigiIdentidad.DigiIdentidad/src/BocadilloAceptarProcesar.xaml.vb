''' <summary>
''' A movable dialog that shows a title and a body text and reports the user's choice through
''' DialogResult. The close handler sets False and the other button sets True, and each then closes
''' the window. Titulo and Texto read and write the text blocks directly, so InitializeComponent
''' must run before they are used.
''' </summary>
Public Class BocadilloAceptarProcesar
#Region "Propiedades"
    Public Property Titulo() As String
        Get
            Return Me.txtB_Titulo.Text
        End Get
        Set(value As String)
            Me.txtB_Titulo.Text = Value
        End Set
    End Property
    Public Property Texto() As String
        Get
            Return Me.txtB_Texto.Text
        End Get
        Set(value As String)
            Me.txtB_Texto.Text = Value
        End Set
    End Property
#End Region
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal Titulo As String, ByVal Texto As String)
        InitializeComponent()
        Me.txtB_Texto.Text = Texto
        Me.txtB_Titulo.Text = Titulo
    End Sub

#Region "Para poder mover el cartel por la pantalla"
    ''' <summary>
    ''' DragMove only works while the left mouse button is held down, which is why it runs from this
    ''' handler.
    ''' </summary>
    Private Sub window_MouseLeftButtonDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        Me.DragMove()
    End Sub
#End Region

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.DialogResult = False
        Me.Close()
    End Sub
    Private Sub Button_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.DialogResult = True
        Me.Close()
    End Sub
End Class
