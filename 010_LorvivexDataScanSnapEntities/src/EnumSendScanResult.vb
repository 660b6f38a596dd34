''' <summary>
''' Only codes 0, 1, 5 and 6 are named, and others cast to unnamed values.
''' </summary>
Public Enum EnumSendScanResult
 Success = 0
 error1 = 1
 error5 = 5
 error6 = 6
End Enum
