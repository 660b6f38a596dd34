''' <summary>
''' Codes 0 to 6 are named; the lower-case names are the ones the scanning service reads.
''' </summary>
Public Enum EnumSendScanResult
 Success = 0
 error1 = 1
 error5 = 5
 error6 = 6
 complete = Success
 assigned_continue = error1
 manager_busy = 2
 not_running = 3
 failed = 4
 cancel = error5
 AnotherScanRunni = error6
End Enum
