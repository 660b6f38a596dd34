' Holds two colors and a LinearGradientMode for each of three row kinds (selected, unselected and
' header), which is enough to describe a gradient brush for each kind; it stores these values but
' paints nothing.
Imports System.Drawing.Drawing2D

Namespace DigiIdentidad.EditorDeDiccionarios
Friend Class GridConfig

    Public Property SelectedRowsBrushColor1() As Color

    Public Property SelectedRowsBrushColor2() As Color

    Public Property SelectedRowsBrushGradientMode() As LinearGradientMode

    Public Property UnSelectedRowsBrushColor1() As Color

    Public Property UnSelectedRowsBrushColor2() As Color

    Public Property UnSelectedRowsBrushGradientMode() As LinearGradientMode

    Public Property HeaderRowsBrushColor1() As Color

    Public Property HeaderRowsBrushColor2() As Color

    Public Property HeaderRowsBrushGradientMode() As LinearGradientMode

End Class
End Namespace
