''' <summary>
''' Reserve codes are 0, 1, 2, 3 and 5, where ready aliases 0 and assigned_continue aliases 1.
''' </summary>
Public Enum EnumReserveCommandResul
 success = 0
 error1 = 1
 error2 = 2
 error3 = 3
 error5 = 5
 ready = success
 assigned_continue = error1
End Enum
