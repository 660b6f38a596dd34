''' <summary>
''' Which of the viewer's image panes is shown (front, back or both); also names the pane whose
''' image failed to load.
''' </summary>
Public Enum Visor
    Izquierda
    Derecha
    LosDos
End Enum
