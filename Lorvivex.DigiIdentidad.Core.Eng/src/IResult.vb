' Pairs an EnumResult code with text, and the operations across these interfaces return it.
Imports System.Runtime.InteropServices

<Guid("1EACEFFC-807E-47BE-8B97-3B5DD543C623")>
Public Interface IResult

        Property Code() As EnumResult
        Property Text() As String

    End Interface
