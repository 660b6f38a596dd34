''' <summary>
''' Preview toggle in which Off and DoNotPreview are 0, and On and Preview are 1.
''' </summary>
Public Enum EnumMultiPreCorrection
 DoNotPreview
 Preview
 Off = DoNotPreview
 [On] = Preview
End Enum
