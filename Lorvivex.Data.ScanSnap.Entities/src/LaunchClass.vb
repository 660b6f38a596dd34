''' <summary>
''' Holds the five Launch-section settings, named like their INIKeys; each starts as Nothing until
''' set.
''' </summary>
Public Class LaunchClass

    Public Sub New()


    End Sub

    ' Informacion
    Public Property WithoutLaunch As EnumWithoutLaunch? = Nothing


    Public Property Label As String

    Public Property ProfileDescription As String

    Public Property ProfileIcon As Integer?

    Public Property ProfileName As String

End Class
