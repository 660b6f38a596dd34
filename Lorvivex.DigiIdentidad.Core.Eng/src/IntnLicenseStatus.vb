' Holds a CanExecute flag, an integrator message, a CaducityDate of type Date and a demo flag.
Imports System.Runtime.InteropServices

<Guid("CDEA4C8F-FED0-4483-991F-04F49A152E2D")> _
Public Interface IntnLicenseStatus
        Property CanExecute() As Boolean
        Property IntegratorMessage() As String
        Property CaducityDate() As Date
        Property IsDemoVersion() As Boolean


    End Interface
