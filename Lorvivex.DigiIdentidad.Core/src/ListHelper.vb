''' <summary>
''' Finds repeated strings in ListaStringEntrada by sorting it in place and counting runs of equal
''' adjacent values. Results go to ListaMasRepetida and ElementoMasRepetido. Both methods clear the
''' list first, but they return without touching anything when the input is empty. The list passed
''' to the second constructor is kept by reference, so the caller sees it sorted.
''' </summary>
Public Class ListHelper

    Public Property ListaStringEntrada As List(Of String)
    Public Property ListaStringSalida As List(Of String)

    Public Property ListaMasRepetida As List(Of String)
    Public Property ElementoMasRepetido As String

    Public Sub New()
        _ListaStringEntrada = New List(Of String)
        _ElementoMasRepetido = String.Empty
        _ListaStringSalida = New List(Of String)
        _ListaMasRepetida = New List(Of String)
    End Sub

    Public Sub New(ListaEntrada As List(Of String))
        _ListaStringEntrada = ListaEntrada
        _ElementoMasRepetido = String.Empty
        _ListaStringSalida = New List(Of String)
        _ListaMasRepetida = New List(Of String)
    End Sub

    ''' <summary>
    ''' Keeps only the values whose run length ties the highest count above one. Ties stay in sorted
    ''' order, and ElementoMasRepetido ends as the last of them: x,y,x,z,y sorts to x,x,y,y,z,
    ''' giving the list [x, y] and ElementoMasRepetido y. With no repeats the list stays empty and
    ''' ElementoMasRepetido is the first sorted value.
    ''' </summary>
    Public Sub ObtenerListaMasRepetidos()
        If _ListaStringEntrada.Count = 0 Then Return
        _ListaStringEntrada.Sort()
        _ListaMasRepetida.Clear()
        Dim ElementoRepetido As String = String.Empty
        Dim Contador As Integer = 1
        Dim ContadorGanador As Integer = 1
        Dim ElementoActual As String = String.Empty
        For Each elemento As String In _ListaStringEntrada
            ' An empty ElementoRepetido marks the first element, which starts the first run with
            ' Contador at 1.
            If String.IsNullOrEmpty(ElementoRepetido) Then
                ElementoRepetido = elemento
                ElementoActual = elemento
                Continue For
            End If
            If elemento = ElementoActual Then
                Contador += 1
            Else
                If Contador > ContadorGanador Then
                    ContadorGanador = Contador
                    ElementoRepetido = ElementoActual
                    _ListaMasRepetida.Clear()
                    _ListaMasRepetida.Add(ElementoRepetido)
                ElseIf Contador > 1 AndAlso Contador = ContadorGanador Then
                    _ListaMasRepetida.Add(ElementoActual)
                    ElementoRepetido = ElementoActual
                End If
                ElementoActual = elemento
                Contador = 1
            End If
        Next
        ' The final run has no following element to close it, so it is checked here after the
        ' loop.
        If Contador > ContadorGanador Then
            ElementoRepetido = ElementoActual
            _ListaMasRepetida.Clear()
            _ListaMasRepetida.Add(ElementoRepetido)
        ElseIf Contador > 1 AndAlso Contador = ContadorGanador Then
            _ListaMasRepetida.Add(ElementoActual)
        End If
        _ElementoMasRepetido = ElementoRepetido
    End Sub

    ''' <summary>
    ''' Adds every value that occurs more than once, in sorted order, and does not clear the list on
    ''' a new maximum. ElementoMasRepetido is then the last repeated value rather than the most
    ''' frequent: a,a,a,b,b,c gives [a, b] and b.
    ''' </summary>
    Public Sub ObtenerListaRepetidas()
        If _ListaStringEntrada.Count = 0 Then Return
        _ListaStringEntrada.Sort()
        _ListaMasRepetida.Clear()
        Dim ElementoRepetido As String = String.Empty
        Dim Contador As Integer = 1
        Dim ContadorGanador As Integer = 1
        Dim ElementoActual As String = String.Empty
        For Each elemento As String In _ListaStringEntrada
            If String.IsNullOrEmpty(ElementoRepetido) Then
                ElementoRepetido = elemento
                ElementoActual = elemento
                Continue For
            End If
            If elemento = ElementoActual Then
                Contador += 1
            Else
                If Contador > ContadorGanador Then
                    ContadorGanador = Contador
                    ElementoRepetido = ElementoActual
                    _ListaMasRepetida.Add(ElementoRepetido)
                ElseIf Contador > 1 Then
                    _ListaMasRepetida.Add(ElementoActual)
                    ElementoRepetido = ElementoActual
                End If
                ElementoActual = elemento
                Contador = 1
            End If
        Next
        If Contador > ContadorGanador Then
            ElementoRepetido = ElementoActual
            _ListaMasRepetida.Add(ElementoRepetido)
        ElseIf Contador > 1 Then
            _ListaMasRepetida.Add(ElementoActual)
        End If
        _ElementoMasRepetido = ElementoRepetido
    End Sub
End Class
