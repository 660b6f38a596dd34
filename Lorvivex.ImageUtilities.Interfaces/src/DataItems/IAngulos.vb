Namespace DataItems
''' <summary>
''' Four angles named like the IEsquinas corners; the factory builds them from corners, edges,
''' points or segments.
''' </summary>
Public Interface IAngulos

    Property Angulo11 As Single
    Property Angulo12 As Single
    Property Angulo21 As Single
    Property Angulo22 As Single

    Function ToList() As List(Of Single)
    Function ToListClockOrder() As List(Of Single)

    Function TodosRectos(ByVal maxError As Single) As Boolean

End Interface

End Namespace
