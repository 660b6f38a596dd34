''' <summary>
''' Compression levels run from 1 to 5, and CompressedHigh reuses the top level, 5.
''' </summary>
Public Enum EnumCompression
 CompressionRate1 = 1
 CompressionRate2
 CompressionRate3
 CompressionRate4
 CompressionRate5
 CompressedHigh = CompressionRate5
End Enum
