''' <summary>
''' Preview choice in which DoNotPreview is 0 and Preview is 1.
''' </summary>
Public Enum EnumBookPreCorrection
 DoNotPreview
 Preview
End Enum
