' Sex values for a document; 0, the type's default, is Masculino, and Mujer is another name for
' Femenino.
Imports System.ComponentModel

<System.Runtime.InteropServices.Guid("FC6C799B-CCF0-4C18-808E-2535327B91CF")>
Public Enum ntnSexo

    <Description("Masculino")> Masculino
    <Description("Femenino")> Femenino
    <Description("Femenino")> Mujer = Femenino

End Enum
