''' <summary>
''' Layout of the editor and viewer stored in OpcionesGeneral.Skin.
''' </summary>
Public Enum EnumSkins
    Vertical
End Enum
