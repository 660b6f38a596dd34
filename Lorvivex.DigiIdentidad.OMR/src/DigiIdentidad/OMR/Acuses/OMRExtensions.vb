' Extension helpers that give a Rectangle's center as an AForge point and its area.
Imports System.Drawing

Namespace DigiIdentidad.OMR.Acuses


    Module OMRExtensions

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetCenter(rec As Rectangle) As AForge.Point
            ' VB's / operator divides in floating point, so odd sizes keep the half. For example,
            ' Left 10 and Width 5 give an X of 12.5.
            Return New AForge.Point(rec.Left + rec.Width / 2, rec.Top + rec.Height / 2)
        End Function

        <System.Runtime.CompilerServices.Extension()>
        Public Function GetArea(rec As Rectangle) As Integer
            Return rec.Width * rec.Height
        End Function

    End Module

End Namespace
