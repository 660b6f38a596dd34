' Groups integer points into four lists by side: top, bottom, left and right. The constructor
' creates every list empty so callers can add points at once. ToList returns those same four list
' instances in a fixed order (top, bottom, left, right), so changes made through it show in the
' properties.
Imports AForge
Imports Lorvivex.ImageUtilities.Interfaces.DataItems

Public Class PuntosAgrupadosPorBordes
    Implements IPuntosAgrupadosPorBordes

#Region " Constructor "

    Public Sub New()
        Me.PuntosSuperiores = New List(Of IntPoint)
        Me.PuntosInferiores = New List(Of IntPoint)
        Me.PuntosIzqda = New List(Of IntPoint)
        Me.PuntosDcha = New List(Of IntPoint)
    End Sub

#End Region '/Constructor


    Public Property PuntosSuperiores As List(Of IntPoint) Implements IPuntosAgrupadosPorBordes.PuntosSuperiores
    Public Property PuntosInferiores As List(Of IntPoint) Implements IPuntosAgrupadosPorBordes.PuntosInferiores
    Public Property PuntosIzqda As List(Of IntPoint) Implements IPuntosAgrupadosPorBordes.PuntosIzqda
    Public Property PuntosDcha As List(Of IntPoint) Implements IPuntosAgrupadosPorBordes.PuntosDcha

    Public Function ToList() As List(Of List(Of IntPoint)) Implements IPuntosAgrupadosPorBordes.ToList
        Return New List(Of List(Of IntPoint)) From {Me.PuntosSuperiores, Me.PuntosInferiores, Me.PuntosIzqda, Me.PuntosDcha}
    End Function


End Class
