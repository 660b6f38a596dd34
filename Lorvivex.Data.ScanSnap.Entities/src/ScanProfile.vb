''' <summary>
''' Bundles the Info, Launch and Scanning settings, and each gets a new instance at construction, so
''' none starts as Nothing.
''' </summary>
Public Class ScanProfile

 Public Property Info As InfoClass = New InfoClass
 Public Property Launch As LaunchClass = New LaunchClass
 Public Property Scanning As ScanningClass = New ScanningClass

End Class
