' Offers two functions that take no arguments and each return an IntnLicenseStatus.
Imports System.Runtime.InteropServices

<Guid("005CF233-F6A5-48EC-8E65-FA3FBB36DAB2")> _
Public Interface IntnLicenseStatusChecker
        Function CheckAndAskForLicenseIfNeeded() As IntnLicenseStatus
        Function JustCheck() As IntnLicenseStatus

    End Interface
