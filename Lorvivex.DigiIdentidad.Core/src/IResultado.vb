Imports System.Runtime.InteropServices

''' <summary>
''' Outcome of an engine call: a code and its text. Resultado is the class behind it.
''' </summary>
<Guid("AE9A6E89-B2D9-4D7C-A425-D420FD2F8F95")>
Public Interface IResultado

    Property Codigo As EResultado
    Property Texto As String

End Interface
