''' <summary>
''' PDF/A choice in which DoNotConform is 0 and Conform is 1.
''' </summary>
Public Enum EnumPDFA
 DoNotConform
 Conform
End Enum
