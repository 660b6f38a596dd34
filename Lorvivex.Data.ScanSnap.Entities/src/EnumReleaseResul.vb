''' <summary>
''' Release result codes are 0, 1, 2, 4 and 5, and complete shares Succes's value 0.
''' </summary>
Public Enum EnumReleaseResul
 Succes = 0
 Error1 = 1
 Error2 = 2
 Error4 = 4
 Error5 = 5
 complete = Succes
End Enum
