Imports System.Drawing
Imports AForge

Namespace DataItems
''' <summary>
''' Four corners stored as AForge IntPoint values, with conversions to and from lists and
''' System.Drawing.Point arrays.
''' </summary>
Public Interface IEsquinas
    Property Esquina11 As IntPoint
    Property Esquina12 As IntPoint
    Property Esquina21 As IntPoint
    Property Esquina22 As IntPoint

    ''' <summary>
    ''' Unlike ToListClockOrder, this signature promises no corner order.
    ''' </summary>
    Function ToList() As List(Of IntPoint)
    ''' <summary>
    ''' NewPoligono passes this list to the Poligono constructor.
    ''' </summary>
    Function ToListClockOrder() As List(Of IntPoint)
    Sub FromList(ByVal listaPuntos As List(Of IntPoint))

    Function ToPointArray() As Drawing.Point()
    Sub FromPointArray(ByVal puntos As Drawing.Point())

    ''' <summary>
    ''' Takes separate X and Y offsets and returns an IEsquinas.
    ''' </summary>
    Function Shift(offsetX As Integer, offsetY As Integer) As IEsquinas

End Interface
End Namespace
