''' <summary>
''' No is 0 and Yes is 1, and Off is another name for 0.
''' </summary>
Public Enum EnumReduceBleedThrough
 No
 Yes
 Off = No
End Enum
