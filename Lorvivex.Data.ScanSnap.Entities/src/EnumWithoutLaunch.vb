''' <summary>
''' No is 0 and Yes is 1, and On is another name for Yes.
''' </summary>
Public Enum EnumWithoutLaunch
 No
 Yes
 [On] = Yes
End Enum
