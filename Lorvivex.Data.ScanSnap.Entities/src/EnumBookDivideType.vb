''' <summary>
''' Three page-splitting choices, valued 0, 1 and 2 in declaration order.
''' </summary>
Public Enum EnumBookDivideType
 SaveAsSinglePageImage
 SaveAsDoublePageSpreadImage_leftToRight
 SaveAsDoublePageSpreadImage_rightToLeft
End Enum
