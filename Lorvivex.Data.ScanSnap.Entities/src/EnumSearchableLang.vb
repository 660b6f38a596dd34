''' <summary>
''' Eleven language choices, numbered 0 to 10 in declaration order.
''' </summary>
Public Enum EnumSearchableLang
 Japanense
 English
 French
 German
 Italian
 Spanish
 ChineseSimplified
 ChineseTraditional
 Korean
 Russian
 Portuguese
End Enum
