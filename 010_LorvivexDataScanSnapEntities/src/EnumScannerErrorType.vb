''' <summary>
''' Reserve is 0, Release is 1 and Scan is 2, by declared order.
''' </summary>
Public Enum EnumScannerErrorType
 Reserve
 Release
 Scan
End Enum
