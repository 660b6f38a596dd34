Imports System.Xml.Serialization

Namespace DigiIdentidad.OMR.Acuses
''' <summary>
''' Only TipoCasilla and Etiqueta are written to XML; the scan state is ignored by XmlSerializer.
''' </summary>
<Serializable()>
Public Class Casilla
    Property TipoCasilla As CasillaTypeEnum
    Property Etiqueta As String

    <XmlIgnoreAttribute()>
    Property EstadoMarca As EstadoMarcaEnum

    <XmlIgnoreAttribute()>
    Property PorcentajePintados As Double

    '''<summary>Rectangulo donde reside la casilla.</summary>
    <XmlIgnoreAttribute()>
    Public Property Rectangulo As System.Drawing.Rectangle

    '''<summary>Indica que el PDF tiene los bordes de casilla muy bien visibles</summary>
    <XmlIgnoreAttribute()>
    Property BordesDetectados As Boolean

    <XmlIgnoreAttribute()>
    Public Property Calculada As Boolean


    ''' <summary>
    ''' XmlSerializer needs a parameterless constructor.
    ''' </summary>
    Sub New()
    End Sub

    Sub New(tipoCasilla As CasillaTypeEnum, etiqueta As String)
        Me.TipoCasilla = tipoCasilla
        Me.Etiqueta = etiqueta
    End Sub
End Class
End Namespace
