' A root COM object that exposes the processing interface and the configuration interface as two
' properties.
Imports System.Runtime.InteropServices

<Guid("EB7D9851-1F81-43D3-8987-72C6C2FF5E4F")>
Public Interface IntnIdentity
        Property Process() As IntnProcess
        Property Configuration() As IntnConfig


    End Interface
