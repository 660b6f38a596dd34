' Holds one shared WPF SplashScreen reference that code in this assembly can set and read.
Imports System.Windows

Module ModSplashScreen

    Private _Splash As SplashScreen
    Public Property Splash() As SplashScreen
        Get
            Return _Splash
        End Get
        Set(ByVal value As SplashScreen)
            _Splash = value
        End Set
    End Property
End Module
