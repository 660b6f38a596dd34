''' <summary>
''' Three detection settings valued 0 to 2, where Off shares the disabled value 0.
''' </summary>
Public Enum EnumMultiFeedControl
 DisableMultiFeedDetection
 EnableCheckLenghtMultiFeedDetection
 EnableUltrasonicMultiFeedDetection
 Off = DisableMultiFeedDetection
End Enum
