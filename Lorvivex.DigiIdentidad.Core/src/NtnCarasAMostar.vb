''' <summary>
''' Which faces of a document the viewer shows; 1 and 2 are the numbers the main program's setting
''' stores for the front only and the back only.
''' </summary>
<System.Runtime.InteropServices.Guid("59DA6BC1-E356-45B7-A0A2-03438EDB5B72")>
Public Enum NtnCarasAMostar As Integer
    AmbasCaras = 0
    SoloAnverso = 1
    SoloReverso = 2
End Enum
