Namespace Interfaces
    ''' <summary>
    ''' Modalidad del producto (ResponseStore.TransformStringToProductMode); el valor es el IdMode
    ''' que piden los llamantes (021 pide 2, standard).
    ''' </summary>
    Public Enum EnumProductMode
        disabled = 0
        lite = 1
        standard = 2
        pro = 3
        full = 4
        Ultimate = 5
    End Enum
End Namespace
