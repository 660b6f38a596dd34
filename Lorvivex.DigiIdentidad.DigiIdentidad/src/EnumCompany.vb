''' <summary>
''' Scanner maker whose logos and position hints the window shows. Unknown (0) means not yet
''' detected: DeteccionImagenCorporativa caches only a nonzero value.
''' </summary>
Public Enum EnumCompany
    Unknown = 0
    General
    Brother
    Fujitsu
    FujitsuScanSnap
End Enum
