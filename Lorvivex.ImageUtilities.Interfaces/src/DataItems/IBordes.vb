' Declares four settable AForge LineSegment properties, BordeSuperior through BordeDerecho, and
' ToList, which returns them together as one List(Of LineSegment); ImageUtilitiesFactory.NewBordes
' creates the instances.
Imports AForge.Imaging
Imports Lorvivex.ImageUtilities.Configuracion
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports AForge

Namespace DataItems

Public Interface IBordes
    Property BordeSuperior As Math.Geometry.LineSegment
    Property BordeInferior As Math.Geometry.LineSegment
    Property BordeIzquierdo As Math.Geometry.LineSegment
    Property BordeDerecho As Math.Geometry.LineSegment
    Function ToList() As List(Of Math.Geometry.LineSegment)
End Interface
End Namespace
