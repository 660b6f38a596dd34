' Declares four settable IntPoint lists, plus ToList, which returns them nested as a List(Of
' List(Of IntPoint)).
Imports AForge
Namespace DataItems

Public Interface IPuntosAgrupadosPorBordes
    Function ToList() As List(Of List(Of IntPoint))
    Property PuntosSuperiores As List(Of IntPoint)
    Property PuntosInferiores As List(Of IntPoint)
    Property PuntosIzqda As List(Of IntPoint)
    Property PuntosDcha As List(Of IntPoint)
End Interface
End Namespace
