''' <summary>
''' Three error kinds valued 0 to 2, each with a *_Result alias of equal value.
''' </summary>
Public Enum EnumScannerErrorType
 Reserve
 Release
 Scan
 Reserve_Result = Reserve
 Release_Result = Release
 SendScan_Result = Scan
End Enum
